using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Torvozo.PresentationLayer
{
		partial class FormGeneric
		{
			private IContainer components = null;
            private FlowLayoutPanel panelFlowLayout;
        private Panel panelSecondOneToOne;
        private Label secondOneToOneLabel;
        private Panel panelFirstOneToOne;
        private Label firstOneToOneLabel;
			private TorvoZo.Windows.Forms.OneToOneRelation secondOneToOneObject;
			private TorvoZo.Windows.Forms.OneToOneRelation firstOneToOneObject;
        private Panel panelFirstTextBox;
        private TextBox firstTextBoxValue;
        private Label firstTextBoxLabel;
        private Panel panelFirstPeriod;
        private DateTimePicker firstPeriodStartDatePicker;
        private Label firstPeriodStartDateLabel;
        private DateTimePicker firstPeriodEndDatePicker;
        private Label firstPeriodEndDateLabel;
        private Panel panelSecondPeriod;
        private DateTimePicker secondPeriodEndDatePicker;
        private Label secondPeriodEndDateLabel;
        private DateTimePicker secondPeriodStartDatePicker;
        private Label secondPeriodStartDateLabel;
        private GroupBox groupBoxSecondPeriod;
        private GroupBox groupBoxFirstPeriod;
        private CheckBox firstPeriodCheckBox;
        private CheckBox secondPeriodCheckBox;
        private Panel panelThirdOneToOne;
        private TorvoZo.Windows.Forms.OneToOneRelation thirdOneToOneObject;
        private Label thirdOneToOneLabel;
        private Panel panelSecondTextBox;
        private TextBox secondTextBoxValue;
        private Label secondTextBoxLabel;
        private Panel panelThirdTextBox;
        private TextBox thirdTextBoxValue;
        private Label thirdTextBoxLabel;
        private DateTimePicker firstPeriodEndTimePicker;
        private DateTimePicker firstPeriodStartTimePicker;
        private DateTimePicker secondPeriodEndTimePicker;
        private DateTimePicker secondPeriodStartTimePicker;
        
        /// <summary>
        /// Initializes the component.
        /// </summary>
		private void InitializeComponent()
		{
            ComponentResourceManager resources = new ComponentResourceManager(typeof(FormGeneric));
            this.panelFlowLayout = new System.Windows.Forms.FlowLayoutPanel();
            this.panelFirstTextBox = new System.Windows.Forms.Panel();
            this.firstTextBoxValue = new System.Windows.Forms.TextBox();
            this.firstTextBoxLabel = new System.Windows.Forms.Label();
            this.panelFirstOneToOne = new System.Windows.Forms.Panel();
            this.firstOneToOneObject = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.firstOneToOneLabel = new System.Windows.Forms.Label();
            this.panelFirstPeriod = new System.Windows.Forms.Panel();
            this.groupBoxFirstPeriod = new System.Windows.Forms.GroupBox();
            this.firstPeriodEndTimePicker = new System.Windows.Forms.DateTimePicker();
            this.firstPeriodStartTimePicker = new System.Windows.Forms.DateTimePicker();
            this.firstPeriodCheckBox = new System.Windows.Forms.CheckBox();
            this.firstPeriodStartDateLabel = new System.Windows.Forms.Label();
            this.firstPeriodEndDatePicker = new System.Windows.Forms.DateTimePicker();
            this.firstPeriodStartDatePicker = new System.Windows.Forms.DateTimePicker();
            this.firstPeriodEndDateLabel = new System.Windows.Forms.Label();
            this.panelSecondTextBox = new System.Windows.Forms.Panel();
            this.secondTextBoxValue = new System.Windows.Forms.TextBox();
            this.secondTextBoxLabel = new System.Windows.Forms.Label();
            this.panelSecondOneToOne = new System.Windows.Forms.Panel();
            this.secondOneToOneObject = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.secondOneToOneLabel = new System.Windows.Forms.Label();
            this.panelThirdTextBox = new System.Windows.Forms.Panel();
            this.thirdTextBoxValue = new System.Windows.Forms.TextBox();
            this.thirdTextBoxLabel = new System.Windows.Forms.Label();
            this.panelThirdOneToOne = new System.Windows.Forms.Panel();
            this.thirdOneToOneObject = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.thirdOneToOneLabel = new System.Windows.Forms.Label();
            this.panelSecondPeriod = new System.Windows.Forms.Panel();
            this.groupBoxSecondPeriod = new System.Windows.Forms.GroupBox();
            this.secondPeriodEndTimePicker = new System.Windows.Forms.DateTimePicker();
            this.secondPeriodStartTimePicker = new System.Windows.Forms.DateTimePicker();
            this.secondPeriodCheckBox = new System.Windows.Forms.CheckBox();
            this.secondPeriodStartDateLabel = new System.Windows.Forms.Label();
            this.secondPeriodEndDateLabel = new System.Windows.Forms.Label();
            this.secondPeriodEndDatePicker = new System.Windows.Forms.DateTimePicker();
            this.secondPeriodStartDatePicker = new System.Windows.Forms.DateTimePicker();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.panelFlowLayout.SuspendLayout();
            this.panelFirstTextBox.SuspendLayout();
            this.panelFirstOneToOne.SuspendLayout();
            this.panelFirstPeriod.SuspendLayout();
            this.groupBoxFirstPeriod.SuspendLayout();
            this.panelSecondTextBox.SuspendLayout();
            this.panelSecondOneToOne.SuspendLayout();
            this.panelThirdTextBox.SuspendLayout();
            this.panelThirdOneToOne.SuspendLayout();
            this.panelSecondPeriod.SuspendLayout();
            this.groupBoxSecondPeriod.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 320);
            // 
            // pictureBoxObjectImage
            // 
            this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 327);
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(592, 320);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.panelFlowLayout);
            this.panelUserControl.Size = new System.Drawing.Size(592, 294);
            // 
            // panelFlowLayout
            // 
            this.panelFlowLayout.Anchor = ((AnchorStyles.Top | AnchorStyles.Bottom)
                        | AnchorStyles.Left)
                        | AnchorStyles.Right;
            this.panelFlowLayout.Controls.Add(this.panelFirstTextBox);
            this.panelFlowLayout.Controls.Add(this.panelFirstOneToOne);
            this.panelFlowLayout.Controls.Add(this.panelFirstPeriod);
            this.panelFlowLayout.Controls.Add(this.panelSecondTextBox);
            this.panelFlowLayout.Controls.Add(this.panelSecondOneToOne);
            this.panelFlowLayout.Controls.Add(this.panelThirdTextBox);
            this.panelFlowLayout.Controls.Add(this.panelThirdOneToOne);
            this.panelFlowLayout.Controls.Add(this.panelSecondPeriod);
            this.panelFlowLayout.Location = new Point(0, 0);
            this.panelFlowLayout.Name = "panelFlowLayout";
            this.panelFlowLayout.Size = new Size(592, 278);
            this.panelFlowLayout.TabIndex = 16;
            this.panelFlowLayout.Resize += new System.EventHandler(this.panelFlowLayout_Resize);
            // 
            // panelFirstTextBox
            // 
            this.panelFirstTextBox.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.panelFirstTextBox.Controls.Add(this.firstTextBoxValue);
            this.panelFirstTextBox.Controls.Add(this.firstTextBoxLabel);
            this.panelFirstTextBox.Location = new Point(3, 3);
            this.panelFirstTextBox.Name = "panelFirstTextBox";
            this.panelFirstTextBox.Size = new Size(586, 31);
            this.panelFirstTextBox.TabIndex = 0;
            // 
            // firstTextBoxValue
            // 
            this.firstTextBoxValue.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.firstTextBoxValue.Location = new Point(142, 5);
            this.firstTextBoxValue.Name = "firstTextBoxValue";
            this.firstTextBoxValue.Size = new Size(441, 21);
            this.firstTextBoxValue.TabIndex = 1;
            this.firstTextBoxValue.TextChanged += new System.EventHandler(this.firstTextBoxValue_TextChanged);
            // 
            // firstTextBoxLabel
            // 
            this.firstTextBoxLabel.AutoSize = true;
            this.firstTextBoxLabel.Location = new Point(4, 9);
            this.firstTextBoxLabel.Name = "firstTextBoxLabel";
            this.firstTextBoxLabel.Size = new Size(99, 13);
            this.firstTextBoxLabel.TabIndex = 0;
            this.firstTextBoxLabel.Text = "first text box label:";
            // 
            // panelFirstOneToOne
            // 
            this.panelFirstOneToOne.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.panelFirstOneToOne.Controls.Add(this.firstOneToOneObject);
            this.panelFirstOneToOne.Controls.Add(this.firstOneToOneLabel);
            this.panelFirstOneToOne.Location = new Point(3, 40);
            this.panelFirstOneToOne.Name = "panelFirstOneToOne";
            this.panelFirstOneToOne.Size = new Size(586, 30);
            this.panelFirstOneToOne.TabIndex = 1;
            // 
            // firstOneToOneObject
            // 
            this.firstOneToOneObject.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.firstOneToOneObject.ButtonBrowseImage = ((Image)(resources.GetObject("firstOneToOneObject.ButtonBrowseImage")));
            this.firstOneToOneObject.ButtonBrowseVisible = false;
            this.firstOneToOneObject.ButtonEditImage = ((Image)(resources.GetObject("firstOneToOneObject.ButtonEditImage")));
            this.firstOneToOneObject.ButtonEditVisible = false;
            this.firstOneToOneObject.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.firstOneToOneObject.Location = new Point(142, 5);
            this.firstOneToOneObject.Name = "firstOneToOneObject";
            this.firstOneToOneObject.SelectedObject = null;
            this.firstOneToOneObject.Size = new Size(441, 21);
            this.firstOneToOneObject.Sorted = false;
            this.firstOneToOneObject.TabIndex = 1;
            this.firstOneToOneObject.WithNullObject = false;
            this.firstOneToOneObject.SelectedObjectChanged += new System.EventHandler(this.firstOneToOneObject_SelectedObjectChanged);
            // 
            // firstOneToOneLabel
            // 
            this.firstOneToOneLabel.AutoSize = true;
            this.firstOneToOneLabel.Location = new Point(4, 9);
            this.firstOneToOneLabel.Name = "firstOneToOneLabel";
            this.firstOneToOneLabel.Size = new Size(112, 13);
            this.firstOneToOneLabel.TabIndex = 0;
            this.firstOneToOneLabel.Text = "first one-to-one label:";
            // 
            // panelFirstPeriod
            // 
            this.panelFirstPeriod.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.panelFirstPeriod.Controls.Add(this.groupBoxFirstPeriod);
            this.panelFirstPeriod.Location = new Point(3, 76);
            this.panelFirstPeriod.Name = "panelFirstPeriod";
            this.panelFirstPeriod.Size = new Size(586, 72);
            this.panelFirstPeriod.TabIndex = 2;
            // 
            // groupBoxFirstPeriod
            // 
            this.groupBoxFirstPeriod.Anchor = ((AnchorStyles.Left | AnchorStyles.Right)
            | AnchorStyles.Top | AnchorStyles.Bottom);
            this.groupBoxFirstPeriod.Controls.Add(this.firstPeriodEndTimePicker);
            this.groupBoxFirstPeriod.Controls.Add(this.firstPeriodStartTimePicker);
            this.groupBoxFirstPeriod.Controls.Add(this.firstPeriodCheckBox);
            this.groupBoxFirstPeriod.Controls.Add(this.firstPeriodStartDateLabel);
            this.groupBoxFirstPeriod.Controls.Add(this.firstPeriodEndDatePicker);
            this.groupBoxFirstPeriod.Controls.Add(this.firstPeriodStartDatePicker);
            this.groupBoxFirstPeriod.Controls.Add(this.firstPeriodEndDateLabel);
            this.groupBoxFirstPeriod.Location = new Point(0, 3);
            this.groupBoxFirstPeriod.Name = "groupBoxFirstPeriod";
            this.groupBoxFirstPeriod.Size = new Size(586, 66);
            this.groupBoxFirstPeriod.TabIndex = 0;
            this.groupBoxFirstPeriod.TabStop = false;
            this.groupBoxFirstPeriod.Text = "first period label";
            // 
            // firstPeriodEndTimePicker
            // 
            this.firstPeriodEndTimePicker.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Right));
            this.firstPeriodEndTimePicker.Format = DateTimePickerFormat.Time;
            this.firstPeriodEndTimePicker.Location = new Point(493, 39);
            this.firstPeriodEndTimePicker.Name = "firstPeriodEndTimePicker";
            this.firstPeriodEndTimePicker.ShowUpDown = true;
            this.firstPeriodEndTimePicker.Size = new Size(84, 21);
            this.firstPeriodEndTimePicker.TabIndex = 5;
            this.firstPeriodEndTimePicker.ValueChanged += new System.EventHandler(this.firstPeriodEndTimePicker_ValueChanged);
            // 
            // firstPeriodStartTimePicker
            // 
            this.firstPeriodStartTimePicker.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left));
            this.firstPeriodStartTimePicker.Format = DateTimePickerFormat.Time;
            this.firstPeriodStartTimePicker.Location = new Point(232, 39);
            this.firstPeriodStartTimePicker.Name = "firstPeriodStartTimePicker";
            this.firstPeriodStartTimePicker.ShowUpDown = true;
            this.firstPeriodStartTimePicker.Size = new Size(84, 21);
            this.firstPeriodStartTimePicker.TabIndex = 2;
            this.firstPeriodStartTimePicker.ValueChanged += new System.EventHandler(this.firstPeriodStartTimePicker_ValueChanged);
            // 
            // firstPeriodCheckBox
            // 
            this.firstPeriodCheckBox.AutoSize = true;
            this.firstPeriodCheckBox.Checked = true;
            this.firstPeriodCheckBox.CheckState = CheckState.Checked;
            this.firstPeriodCheckBox.Location = new Point(9, 20);
            this.firstPeriodCheckBox.Name = "firstPeriodCheckBox";
            this.firstPeriodCheckBox.Size = new Size(74, 17);
            this.firstPeriodCheckBox.TabIndex = 5;
            this.firstPeriodCheckBox.Text = "undefined";
            this.firstPeriodCheckBox.UseVisualStyleBackColor = true;
            this.firstPeriodCheckBox.CheckedChanged += new System.EventHandler(this.firstPeriodCheckBox_CheckedChanged);
            // 
            // firstPeriodStartDateLabel
            // 
            this.firstPeriodStartDateLabel.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left));
            this.firstPeriodStartDateLabel.AutoSize = true;
            this.firstPeriodStartDateLabel.Location = new Point(6, 43);
            this.firstPeriodStartDateLabel.Name = "firstPeriodStartDateLabel";
            this.firstPeriodStartDateLabel.Size = new Size(33, 13);
            this.firstPeriodStartDateLabel.TabIndex = 0;
            this.firstPeriodStartDateLabel.Text = "from:";
            // 
            // firstPeriodEndDatePicker
            // 
            this.firstPeriodEndDatePicker.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Right));
            this.firstPeriodEndDatePicker.Format = DateTimePickerFormat.Short;
            this.firstPeriodEndDatePicker.Location = new Point(403, 39);
            this.firstPeriodEndDatePicker.Name = "firstPeriodEndDatePicker";
            this.firstPeriodEndDatePicker.Size = new Size(84, 21);
            this.firstPeriodEndDatePicker.TabIndex = 4;
            this.firstPeriodEndDatePicker.ValueChanged += new System.EventHandler(this.firstPeriodEndDatePicker_ValueChanged);
            // 
            // firstPeriodStartDatePicker
            // 
            this.firstPeriodStartDatePicker.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left));
            this.firstPeriodStartDatePicker.Format = DateTimePickerFormat.Short;
            this.firstPeriodStartDatePicker.Location = new Point(142, 39);
            this.firstPeriodStartDatePicker.Name = "firstPeriodStartDatePicker";
            this.firstPeriodStartDatePicker.Size = new Size(84, 21);
            this.firstPeriodStartDatePicker.TabIndex = 1;
            this.firstPeriodStartDatePicker.ValueChanged += new System.EventHandler(this.firstPeriodStartDatePicker_ValueChanged);
            // 
            // firstPeriodEndDateLabel
            // 
            this.firstPeriodEndDateLabel.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Right));
            this.firstPeriodEndDateLabel.AutoSize = true;
            this.firstPeriodEndDateLabel.Location = new Point(358, 43);
            this.firstPeriodEndDateLabel.Name = "firstPeriodEndDateLabel";
            this.firstPeriodEndDateLabel.RightToLeft = RightToLeft.Yes;
            this.firstPeriodEndDateLabel.Size = new Size(21, 13);
            this.firstPeriodEndDateLabel.TabIndex = 3;
            this.firstPeriodEndDateLabel.Text = "to:";
            this.firstPeriodEndDateLabel.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // panelSecondTextBox
            // 
            this.panelSecondTextBox.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.panelSecondTextBox.Controls.Add(this.secondTextBoxValue);
            this.panelSecondTextBox.Controls.Add(this.secondTextBoxLabel);
            this.panelSecondTextBox.Location = new Point(3, 154);
            this.panelSecondTextBox.Name = "panelSecondTextBox";
            this.panelSecondTextBox.Size = new Size(586, 31);
            this.panelSecondTextBox.TabIndex = 3;
            // 
            // secondTextBoxValue
            // 
            this.secondTextBoxValue.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.secondTextBoxValue.Location = new Point(142, 5);
            this.secondTextBoxValue.Name = "secondTextBoxValue";
            this.secondTextBoxValue.Size = new Size(441, 21);
            this.secondTextBoxValue.TabIndex = 1;
            this.secondTextBoxValue.TextChanged += new System.EventHandler(this.secondTextBoxValue_TextChanged);
            // 
            // secondTextBoxLabel
            // 
            this.secondTextBoxLabel.AutoSize = true;
            this.secondTextBoxLabel.Location = new Point(4, 9);
            this.secondTextBoxLabel.Name = "secondTextBoxLabel";
            this.secondTextBoxLabel.Size = new Size(114, 13);
            this.secondTextBoxLabel.TabIndex = 0;
            this.secondTextBoxLabel.Text = "second text box label:";
            // 
            // panelSecondOneToOne
            // 
            this.panelSecondOneToOne.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.panelSecondOneToOne.Controls.Add(this.secondOneToOneObject);
            this.panelSecondOneToOne.Controls.Add(this.secondOneToOneLabel);
            this.panelSecondOneToOne.Location = new Point(3, 191);
            this.panelSecondOneToOne.Name = "panelSecondOneToOne";
            this.panelSecondOneToOne.Size = new Size(586, 31);
            this.panelSecondOneToOne.TabIndex = 4;
            // 
            // secondOneToOneObject
            // 
            this.secondOneToOneObject.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.secondOneToOneObject.ButtonBrowseImage = ((Image)(resources.GetObject("secondOneToOneObject.ButtonBrowseImage")));
            this.secondOneToOneObject.ButtonBrowseVisible = false;
            this.secondOneToOneObject.ButtonEditImage = ((Image)(resources.GetObject("secondOneToOneObject.ButtonEditImage")));
            this.secondOneToOneObject.ButtonEditVisible = false;
            this.secondOneToOneObject.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.secondOneToOneObject.Location = new Point(142, 5);
            this.secondOneToOneObject.Name = "secondOneToOneObject";
            this.secondOneToOneObject.SelectedObject = null;
            this.secondOneToOneObject.Size = new Size(441, 21);
            this.secondOneToOneObject.Sorted = false;
            this.secondOneToOneObject.TabIndex = 2;
            this.secondOneToOneObject.WithNullObject = false;
            this.secondOneToOneObject.SelectedObjectChanged += new System.EventHandler(this.secondOneToOneObject_SelectedObjectChanged);
            // 
            // secondOneToOneLabel
            // 
            this.secondOneToOneLabel.AutoSize = true;
            this.secondOneToOneLabel.Location = new Point(4, 9);
            this.secondOneToOneLabel.Name = "secondOneToOneLabel";
            this.secondOneToOneLabel.Size = new Size(127, 13);
            this.secondOneToOneLabel.TabIndex = 0;
            this.secondOneToOneLabel.Text = "second one-to-one label:";
            // 
            // panelThirdTextBox
            // 
            this.panelThirdTextBox.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.panelThirdTextBox.Controls.Add(this.thirdTextBoxValue);
            this.panelThirdTextBox.Controls.Add(this.thirdTextBoxLabel);
            this.panelThirdTextBox.Location = new Point(3, 228);
            this.panelThirdTextBox.Name = "panelThirdTextBox";
            this.panelThirdTextBox.Size = new Size(586, 31);
            this.panelThirdTextBox.TabIndex = 5;
            // 
            // thirdTextBoxValue
            // 
            this.thirdTextBoxValue.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.thirdTextBoxValue.Location = new Point(142, 5);
            this.thirdTextBoxValue.Name = "thirdTextBoxValue";
            this.thirdTextBoxValue.Size = new Size(441, 21);
            this.thirdTextBoxValue.TabIndex = 1;
            this.thirdTextBoxValue.TextChanged += new System.EventHandler(this.thirdTextBoxValue_TextChanged);
            // 
            // thirdTextBoxLabel
            // 
            this.thirdTextBoxLabel.AutoSize = true;
            this.thirdTextBoxLabel.Location = new Point(4, 9);
            this.thirdTextBoxLabel.Name = "thirdTextBoxLabel";
            this.thirdTextBoxLabel.Size = new Size(102, 13);
            this.thirdTextBoxLabel.TabIndex = 0;
            this.thirdTextBoxLabel.Text = "third text box label:";
            // 
            // panelThirdOneToOne
            // 
            this.panelThirdOneToOne.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.panelThirdOneToOne.Controls.Add(this.thirdOneToOneObject);
            this.panelThirdOneToOne.Controls.Add(this.thirdOneToOneLabel);
            this.panelThirdOneToOne.Location = new Point(3, 265);
            this.panelThirdOneToOne.Name = "panelThirdOneToOne";
            this.panelThirdOneToOne.Size = new Size(586, 31);
            this.panelThirdOneToOne.TabIndex = 6;
            // 
            // thirdOneToOneObject
            // 
            this.thirdOneToOneObject.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.thirdOneToOneObject.ButtonBrowseImage = ((Image)(resources.GetObject("thirdOneToOneObject.ButtonBrowseImage")));
            this.thirdOneToOneObject.ButtonBrowseVisible = false;
            this.thirdOneToOneObject.ButtonEditImage = ((Image)(resources.GetObject("thirdOneToOneObject.ButtonEditImage")));
            this.thirdOneToOneObject.ButtonEditVisible = false;
            this.thirdOneToOneObject.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.thirdOneToOneObject.Location = new Point(142, 5);
            this.thirdOneToOneObject.Name = "thirdOneToOneObject";
            this.thirdOneToOneObject.SelectedObject = null;
            this.thirdOneToOneObject.Size = new Size(441, 21);
            this.thirdOneToOneObject.Sorted = false;
            this.thirdOneToOneObject.TabIndex = 2;
            this.thirdOneToOneObject.WithNullObject = false;
            this.thirdOneToOneObject.SelectedObjectChanged += new System.EventHandler(this.thirdOneToOneObject_SelectedObjectChanged);
            // 
            // thirdOneToOneLabel
            // 
            this.thirdOneToOneLabel.AutoSize = true;
            this.thirdOneToOneLabel.Location = new Point(4, 9);
            this.thirdOneToOneLabel.Name = "thirdOneToOneLabel";
            this.thirdOneToOneLabel.Size = new Size(110, 13);
            this.thirdOneToOneLabel.TabIndex = 0;
            this.thirdOneToOneLabel.Text = "thirdOneToOneLabel:";
            // 
            // panelSecondPeriod
            // 
            this.panelSecondPeriod.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
            | AnchorStyles.Right);
            this.panelSecondPeriod.Controls.Add(this.groupBoxSecondPeriod);
            this.panelSecondPeriod.Location = new Point(3, 302);
            this.panelSecondPeriod.Name = "panelSecondPeriod";
            this.panelSecondPeriod.Size = new Size(586, 73);
            this.panelSecondPeriod.TabIndex = 7;
            // 
            // groupBoxSecondPeriod
            // 
            this.groupBoxSecondPeriod.Anchor = ((AnchorStyles.Left | AnchorStyles.Right)
            | AnchorStyles.Top | AnchorStyles.Bottom);
            this.groupBoxSecondPeriod.Controls.Add(this.secondPeriodEndTimePicker);
            this.groupBoxSecondPeriod.Controls.Add(this.secondPeriodStartTimePicker);
            this.groupBoxSecondPeriod.Controls.Add(this.secondPeriodCheckBox);
            this.groupBoxSecondPeriod.Controls.Add(this.secondPeriodStartDateLabel);
            this.groupBoxSecondPeriod.Controls.Add(this.secondPeriodEndDateLabel);
            this.groupBoxSecondPeriod.Controls.Add(this.secondPeriodEndDatePicker);
            this.groupBoxSecondPeriod.Controls.Add(this.secondPeriodStartDatePicker);
            this.groupBoxSecondPeriod.Location = new Point(0, 3);
            this.groupBoxSecondPeriod.Name = "groupBoxSecondPeriod";
            this.groupBoxSecondPeriod.Size = new Size(586, 67);
            this.groupBoxSecondPeriod.TabIndex = 4;
            this.groupBoxSecondPeriod.TabStop = false;
            this.groupBoxSecondPeriod.Text = "second period label";
            // 
            // secondPeriodEndTimePicker
            // 
            this.secondPeriodEndTimePicker.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Right));
            this.secondPeriodEndTimePicker.Format = DateTimePickerFormat.Time;
            this.secondPeriodEndTimePicker.Location = new Point(493, 40);
            this.secondPeriodEndTimePicker.Name = "secondPeriodEndTimePicker";
            this.secondPeriodEndTimePicker.ShowUpDown = true;
            this.secondPeriodEndTimePicker.Size = new Size(84, 21);
            this.secondPeriodEndTimePicker.TabIndex = 5;
            this.secondPeriodEndTimePicker.ValueChanged += new System.EventHandler(this.secondPeriodEndTimePicker_ValueChanged);
            // 
            // secondPeriodStartTimePicker
            // 
            this.secondPeriodStartTimePicker.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left));
            this.secondPeriodStartTimePicker.Format = DateTimePickerFormat.Time;
            this.secondPeriodStartTimePicker.Location = new Point(232, 40);
            this.secondPeriodStartTimePicker.Name = "secondPeriodStartTimePicker";
            this.secondPeriodStartTimePicker.ShowUpDown = true;
            this.secondPeriodStartTimePicker.Size = new Size(84, 21);
            this.secondPeriodStartTimePicker.TabIndex = 2;
            this.secondPeriodStartTimePicker.ValueChanged += new System.EventHandler(this.secondPeriodStartTimePicker_ValueChanged);
            // 
            // secondPeriodCheckBox
            // 
            this.secondPeriodCheckBox.AutoSize = true;
            this.secondPeriodCheckBox.Checked = true;
            this.secondPeriodCheckBox.CheckState = CheckState.Checked;
            this.secondPeriodCheckBox.Location = new Point(9, 20);
            this.secondPeriodCheckBox.Name = "secondPeriodCheckBox";
            this.secondPeriodCheckBox.Size = new Size(74, 17);
            this.secondPeriodCheckBox.TabIndex = 4;
            this.secondPeriodCheckBox.Text = "undefined";
            this.secondPeriodCheckBox.UseVisualStyleBackColor = true;
            this.secondPeriodCheckBox.CheckedChanged += new System.EventHandler(this.secondPeriodCheckBox_CheckedChanged);
            // 
            // secondPeriodStartDateLabel
            // 
            this.secondPeriodStartDateLabel.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left));
            this.secondPeriodStartDateLabel.AutoSize = true;
            this.secondPeriodStartDateLabel.Location = new Point(6, 44);
            this.secondPeriodStartDateLabel.Name = "secondPeriodStartDateLabel";
            this.secondPeriodStartDateLabel.Size = new Size(33, 13);
            this.secondPeriodStartDateLabel.TabIndex = 0;
            this.secondPeriodStartDateLabel.Text = "from:";

            // 
            // secondPeriodEndDateLabel
            // 
            this.secondPeriodEndDateLabel.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Right));
            this.secondPeriodEndDateLabel.AutoSize = true;
            this.secondPeriodEndDateLabel.Location = new Point(358, 44);
            this.secondPeriodEndDateLabel.Name = "secondPeriodEndDateLabel";
            this.secondPeriodEndDateLabel.RightToLeft = RightToLeft.Yes;
            this.secondPeriodEndDateLabel.Size = new Size(21, 13);
            this.secondPeriodEndDateLabel.TabIndex = 3;
            this.secondPeriodEndDateLabel.Text = "to:";
            this.secondPeriodEndDateLabel.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // secondPeriodEndDatePicker
            // 
            this.secondPeriodEndDatePicker.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Right));
            this.secondPeriodEndDatePicker.Format = DateTimePickerFormat.Short;
            this.secondPeriodEndDatePicker.Location = new Point(403, 40);
            this.secondPeriodEndDatePicker.Name = "secondPeriodEndDatePicker";
            this.secondPeriodEndDatePicker.Size = new Size(84, 21);
            this.secondPeriodEndDatePicker.TabIndex = 4;
            this.secondPeriodEndDatePicker.ValueChanged += new System.EventHandler(this.secondPeriodEndDatePicker_ValueChanged);
            // 
            // secondPeriodStartDatePicker
            // 
            this.secondPeriodStartDatePicker.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left));
            this.secondPeriodStartDatePicker.Format = DateTimePickerFormat.Short;
            this.secondPeriodStartDatePicker.Location = new Point(142, 40);
            this.secondPeriodStartDatePicker.Name = "secondPeriodStartDatePicker";
            this.secondPeriodStartDatePicker.Size = new Size(84, 21);
            this.secondPeriodStartDatePicker.TabIndex = 1;
            this.secondPeriodStartDatePicker.ValueChanged += new System.EventHandler(this.secondPeriodStartDatePicker_ValueChanged);
            // 
            // FormGeneric
            // 
            this.AutoScaleDimensions = new SizeF(96F, 96F);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.ClientSize = new Size(592, 373);
            this.Name = "FormGeneric";
            this.Text = "FormGeneric";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelFlowLayout.ResumeLayout(false);
            this.panelFirstTextBox.ResumeLayout(false);
            this.panelFirstTextBox.PerformLayout();
            this.panelFirstOneToOne.ResumeLayout(false);
            this.panelFirstOneToOne.PerformLayout();
            this.panelFirstPeriod.ResumeLayout(false);
            this.groupBoxFirstPeriod.ResumeLayout(false);
            this.groupBoxFirstPeriod.PerformLayout();
            this.panelSecondTextBox.ResumeLayout(false);
            this.panelSecondTextBox.PerformLayout();
            this.panelSecondOneToOne.ResumeLayout(false);
            this.panelSecondOneToOne.PerformLayout();
            this.panelThirdTextBox.ResumeLayout(false);
            this.panelThirdTextBox.PerformLayout();
            this.panelThirdOneToOne.ResumeLayout(false);
            this.panelThirdOneToOne.PerformLayout();
            this.panelSecondPeriod.ResumeLayout(false);
            this.groupBoxSecondPeriod.ResumeLayout(false);
            this.groupBoxSecondPeriod.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
