namespace GDrvCoUnlimited
{
    partial class frmConfigAndTest
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.SSTab1 = new System.Windows.Forms.TabControl();
            this._SSTab1_TabPage0 = new System.Windows.Forms.TabPage();
            this.chkHiSpeedEject = new System.Windows.Forms.CheckBox();
            this.chkReadInfraredBarCode = new System.Windows.Forms.CheckBox();
            this.fraAutoRecycle = new System.Windows.Forms.GroupBox();
            this.chkRecycleFront = new System.Windows.Forms.CheckBox();
            this.chkRecycleUp = new System.Windows.Forms.CheckBox();
            this.chkRecycleStack1 = new System.Windows.Forms.CheckBox();
            this.chkRecycleStack2 = new System.Windows.Forms.CheckBox();
            this.chkRecycleStack3 = new System.Windows.Forms.CheckBox();
            this.cmdSaveAs = new System.Windows.Forms.Button();
            this.cmdLoadFrom = new System.Windows.Forms.Button();
            this.cmdDefault = new System.Windows.Forms.Button();
            this.chkDeleteExpiredLevels = new System.Windows.Forms.CheckBox();
            this._SSTab1_TabPage1 = new System.Windows.Forms.TabPage();
            this.cmdSaveLogAs = new System.Windows.Forms.Button();
            this.cmdCleanHead = new System.Windows.Forms.Button();
            this.cmdScanHardware = new System.Windows.Forms.Button();
            this.cmdVersions = new System.Windows.Forms.Button();
            this.cmdLoadFirmware = new System.Windows.Forms.Button();
            this.cmdClear = new System.Windows.Forms.Button();
            this.fraTest = new System.Windows.Forms.GroupBox();
            this.updEraseLength = new System.Windows.Forms.NumericUpDown();
            this.lblEraseLength = new System.Windows.Forms.Label();
            this.updPressure = new System.Windows.Forms.NumericUpDown();
            this.updFastEraseStrobe = new System.Windows.Forms.NumericUpDown();
            this.updEraseStrobe = new System.Windows.Forms.NumericUpDown();
            this.updPrintStrobe = new System.Windows.Forms.NumericUpDown();
            this.lblPressure = new System.Windows.Forms.Label();
            this.lblFastEraseStrobe = new System.Windows.Forms.Label();
            this.lblEraseStrobe = new System.Windows.Forms.Label();
            this.lblPrintStrobe = new System.Windows.Forms.Label();
            this.chkMetamorphosis = new System.Windows.Forms.CheckBox();
            this.cmdReadBarCode = new System.Windows.Forms.Button();
            this.cmdReadAll = new System.Windows.Forms.Button();
            this.cmdRead = new System.Windows.Forms.Button();
            this.cmdPrintTest = new System.Windows.Forms.Button();
            this.cmdEject = new System.Windows.Forms.Button();
            this.cmbSource = new System.Windows.Forms.ComboBox();
            this.cmbPrintTest = new System.Windows.Forms.ComboBox();
            this.cmdErase = new System.Windows.Forms.Button();
            this.lblSource = new System.Windows.Forms.Label();
            this.txtDisplay = new System.Windows.Forms.TextBox();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.cmdOK = new System.Windows.Forms.Button();
            this.SSTab1.SuspendLayout();
            this._SSTab1_TabPage0.SuspendLayout();
            this.fraAutoRecycle.SuspendLayout();
            this._SSTab1_TabPage1.SuspendLayout();
            this.fraTest.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updEraseLength)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.updPressure)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.updFastEraseStrobe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.updEraseStrobe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.updPrintStrobe)).BeginInit();
            this.SuspendLayout();
            // 
            // SSTab1
            // 
            this.SSTab1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.SSTab1.Controls.Add(this._SSTab1_TabPage0);
            this.SSTab1.Controls.Add(this._SSTab1_TabPage1);
            this.SSTab1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.SSTab1.ItemSize = new System.Drawing.Size(42, 18);
            this.SSTab1.Location = new System.Drawing.Point(3, 12);
            this.SSTab1.Name = "SSTab1";
            this.SSTab1.SelectedIndex = 0;
            this.SSTab1.Size = new System.Drawing.Size(660, 491);
            this.SSTab1.TabIndex = 0;
            this.SSTab1.SelectedIndexChanged += new System.EventHandler(this.SSTab1_SelectedIndexChanged);
            // 
            // _SSTab1_TabPage0
            // 
            this._SSTab1_TabPage0.Controls.Add(this.chkHiSpeedEject);
            this._SSTab1_TabPage0.Controls.Add(this.chkReadInfraredBarCode);
            this._SSTab1_TabPage0.Controls.Add(this.fraAutoRecycle);
            this._SSTab1_TabPage0.Controls.Add(this.cmdSaveAs);
            this._SSTab1_TabPage0.Controls.Add(this.cmdLoadFrom);
            this._SSTab1_TabPage0.Controls.Add(this.cmdDefault);
            this._SSTab1_TabPage0.Controls.Add(this.chkDeleteExpiredLevels);
            this._SSTab1_TabPage0.Location = new System.Drawing.Point(4, 22);
            this._SSTab1_TabPage0.Name = "_SSTab1_TabPage0";
            this._SSTab1_TabPage0.Size = new System.Drawing.Size(652, 465);
            this._SSTab1_TabPage0.TabIndex = 0;
            this._SSTab1_TabPage0.Text = "Parameters";
            // 
            // chkHiSpeedEject
            // 
            this.chkHiSpeedEject.AutoSize = true;
            this.chkHiSpeedEject.BackColor = System.Drawing.SystemColors.Control;
            this.chkHiSpeedEject.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkHiSpeedEject.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkHiSpeedEject.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkHiSpeedEject.Location = new System.Drawing.Point(13, 56);
            this.chkHiSpeedEject.Name = "chkHiSpeedEject";
            this.chkHiSpeedEject.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkHiSpeedEject.Size = new System.Drawing.Size(97, 17);
            this.chkHiSpeedEject.TabIndex = 13;
            this.chkHiSpeedEject.Text = "Ejection rapide";
            this.chkHiSpeedEject.UseVisualStyleBackColor = false;
            // 
            // chkReadInfraredBarCode
            // 
            this.chkReadInfraredBarCode.AutoSize = true;
            this.chkReadInfraredBarCode.BackColor = System.Drawing.SystemColors.Control;
            this.chkReadInfraredBarCode.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkReadInfraredBarCode.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkReadInfraredBarCode.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkReadInfraredBarCode.Location = new System.Drawing.Point(13, 33);
            this.chkReadInfraredBarCode.Name = "chkReadInfraredBarCode";
            this.chkReadInfraredBarCode.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkReadInfraredBarCode.Size = new System.Drawing.Size(200, 17);
            this.chkReadInfraredBarCode.TabIndex = 1;
            this.chkReadInfraredBarCode.Text = "Lecture code barre dans l'infrarouge";
            this.chkReadInfraredBarCode.UseVisualStyleBackColor = false;
            // 
            // fraAutoRecycle
            // 
            this.fraAutoRecycle.BackColor = System.Drawing.SystemColors.Control;
            this.fraAutoRecycle.Controls.Add(this.chkRecycleFront);
            this.fraAutoRecycle.Controls.Add(this.chkRecycleUp);
            this.fraAutoRecycle.Controls.Add(this.chkRecycleStack1);
            this.fraAutoRecycle.Controls.Add(this.chkRecycleStack2);
            this.fraAutoRecycle.Controls.Add(this.chkRecycleStack3);
            this.fraAutoRecycle.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fraAutoRecycle.ForeColor = System.Drawing.SystemColors.ControlText;
            this.fraAutoRecycle.Location = new System.Drawing.Point(13, 96);
            this.fraAutoRecycle.Name = "fraAutoRecycle";
            this.fraAutoRecycle.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.fraAutoRecycle.Size = new System.Drawing.Size(145, 134);
            this.fraAutoRecycle.TabIndex = 3;
            this.fraAutoRecycle.TabStop = false;
            this.fraAutoRecycle.Text = "fraAutoRecycle";
            // 
            // chkRecycleFront
            // 
            this.chkRecycleFront.BackColor = System.Drawing.SystemColors.Control;
            this.chkRecycleFront.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkRecycleFront.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkRecycleFront.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkRecycleFront.Location = new System.Drawing.Point(8, 43);
            this.chkRecycleFront.Name = "chkRecycleFront";
            this.chkRecycleFront.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkRecycleFront.Size = new System.Drawing.Size(129, 17);
            this.chkRecycleFront.TabIndex = 1;
            this.chkRecycleFront.Text = "chkRecycleFront";
            this.chkRecycleFront.UseVisualStyleBackColor = false;
            // 
            // chkRecycleUp
            // 
            this.chkRecycleUp.BackColor = System.Drawing.SystemColors.Control;
            this.chkRecycleUp.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkRecycleUp.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkRecycleUp.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkRecycleUp.Location = new System.Drawing.Point(8, 22);
            this.chkRecycleUp.Name = "chkRecycleUp";
            this.chkRecycleUp.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkRecycleUp.Size = new System.Drawing.Size(129, 17);
            this.chkRecycleUp.TabIndex = 0;
            this.chkRecycleUp.Text = "chkRecycleUp";
            this.chkRecycleUp.UseVisualStyleBackColor = false;
            // 
            // chkRecycleStack1
            // 
            this.chkRecycleStack1.BackColor = System.Drawing.SystemColors.Control;
            this.chkRecycleStack1.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkRecycleStack1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkRecycleStack1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkRecycleStack1.Location = new System.Drawing.Point(8, 64);
            this.chkRecycleStack1.Name = "chkRecycleStack1";
            this.chkRecycleStack1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkRecycleStack1.Size = new System.Drawing.Size(129, 17);
            this.chkRecycleStack1.TabIndex = 2;
            this.chkRecycleStack1.Text = "chkRecycleStack1";
            this.chkRecycleStack1.UseVisualStyleBackColor = false;
            // 
            // chkRecycleStack2
            // 
            this.chkRecycleStack2.BackColor = System.Drawing.SystemColors.Control;
            this.chkRecycleStack2.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkRecycleStack2.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkRecycleStack2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkRecycleStack2.Location = new System.Drawing.Point(8, 85);
            this.chkRecycleStack2.Name = "chkRecycleStack2";
            this.chkRecycleStack2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkRecycleStack2.Size = new System.Drawing.Size(129, 17);
            this.chkRecycleStack2.TabIndex = 3;
            this.chkRecycleStack2.Text = "chkRecycleStack2";
            this.chkRecycleStack2.UseVisualStyleBackColor = false;
            // 
            // chkRecycleStack3
            // 
            this.chkRecycleStack3.BackColor = System.Drawing.SystemColors.Control;
            this.chkRecycleStack3.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkRecycleStack3.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkRecycleStack3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkRecycleStack3.Location = new System.Drawing.Point(8, 108);
            this.chkRecycleStack3.Name = "chkRecycleStack3";
            this.chkRecycleStack3.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkRecycleStack3.Size = new System.Drawing.Size(129, 17);
            this.chkRecycleStack3.TabIndex = 4;
            this.chkRecycleStack3.Text = "chkRecycleStack3";
            this.chkRecycleStack3.UseVisualStyleBackColor = false;
            // 
            // cmdSaveAs
            // 
            this.cmdSaveAs.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdSaveAs.BackColor = System.Drawing.SystemColors.Control;
            this.cmdSaveAs.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdSaveAs.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdSaveAs.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdSaveAs.Location = new System.Drawing.Point(449, 17);
            this.cmdSaveAs.Name = "cmdSaveAs";
            this.cmdSaveAs.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdSaveAs.Size = new System.Drawing.Size(177, 33);
            this.cmdSaveAs.TabIndex = 10;
            this.cmdSaveAs.Text = "cmdSaveAs";
            this.cmdSaveAs.UseVisualStyleBackColor = true;
            this.cmdSaveAs.Click += new System.EventHandler(this.cmdSaveAs_Click);
            // 
            // cmdLoadFrom
            // 
            this.cmdLoadFrom.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdLoadFrom.BackColor = System.Drawing.SystemColors.Control;
            this.cmdLoadFrom.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdLoadFrom.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdLoadFrom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdLoadFrom.Location = new System.Drawing.Point(449, 57);
            this.cmdLoadFrom.Name = "cmdLoadFrom";
            this.cmdLoadFrom.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdLoadFrom.Size = new System.Drawing.Size(177, 33);
            this.cmdLoadFrom.TabIndex = 11;
            this.cmdLoadFrom.Text = "cmdLoadFrom";
            this.cmdLoadFrom.UseVisualStyleBackColor = true;
            this.cmdLoadFrom.Click += new System.EventHandler(this.cmdLoadFrom_Click);
            // 
            // cmdDefault
            // 
            this.cmdDefault.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdDefault.BackColor = System.Drawing.SystemColors.Control;
            this.cmdDefault.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdDefault.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdDefault.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdDefault.Location = new System.Drawing.Point(449, 96);
            this.cmdDefault.Name = "cmdDefault";
            this.cmdDefault.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdDefault.Size = new System.Drawing.Size(177, 33);
            this.cmdDefault.TabIndex = 12;
            this.cmdDefault.Text = "cmdDefault";
            this.cmdDefault.UseVisualStyleBackColor = true;
            this.cmdDefault.Click += new System.EventHandler(this.cmdDefault_Click);
            // 
            // chkDeleteExpiredLevels
            // 
            this.chkDeleteExpiredLevels.AutoSize = true;
            this.chkDeleteExpiredLevels.BackColor = System.Drawing.SystemColors.Control;
            this.chkDeleteExpiredLevels.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkDeleteExpiredLevels.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkDeleteExpiredLevels.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkDeleteExpiredLevels.Location = new System.Drawing.Point(13, 10);
            this.chkDeleteExpiredLevels.Name = "chkDeleteExpiredLevels";
            this.chkDeleteExpiredLevels.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkDeleteExpiredLevels.Size = new System.Drawing.Size(139, 17);
            this.chkDeleteExpiredLevels.TabIndex = 0;
            this.chkDeleteExpiredLevels.Text = "chkDeleteExpiredLevels";
            this.chkDeleteExpiredLevels.UseVisualStyleBackColor = false;
            // 
            // _SSTab1_TabPage1
            // 
            this._SSTab1_TabPage1.Controls.Add(this.cmdSaveLogAs);
            this._SSTab1_TabPage1.Controls.Add(this.cmdCleanHead);
            this._SSTab1_TabPage1.Controls.Add(this.cmdScanHardware);
            this._SSTab1_TabPage1.Controls.Add(this.cmdVersions);
            this._SSTab1_TabPage1.Controls.Add(this.cmdLoadFirmware);
            this._SSTab1_TabPage1.Controls.Add(this.cmdClear);
            this._SSTab1_TabPage1.Controls.Add(this.fraTest);
            this._SSTab1_TabPage1.Controls.Add(this.txtDisplay);
            this._SSTab1_TabPage1.Location = new System.Drawing.Point(4, 22);
            this._SSTab1_TabPage1.Name = "_SSTab1_TabPage1";
            this._SSTab1_TabPage1.Size = new System.Drawing.Size(652, 465);
            this._SSTab1_TabPage1.TabIndex = 1;
            this._SSTab1_TabPage1.Text = "Tests-Clean";
            // 
            // cmdSaveLogAs
            // 
            this.cmdSaveLogAs.BackColor = System.Drawing.SystemColors.Control;
            this.cmdSaveLogAs.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdSaveLogAs.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdSaveLogAs.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdSaveLogAs.Location = new System.Drawing.Point(13, 306);
            this.cmdSaveLogAs.Name = "cmdSaveLogAs";
            this.cmdSaveLogAs.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdSaveLogAs.Size = new System.Drawing.Size(128, 27);
            this.cmdSaveLogAs.TabIndex = 9;
            this.cmdSaveLogAs.Text = "cmdSaveLogAs";
            this.cmdSaveLogAs.UseVisualStyleBackColor = true;
            this.cmdSaveLogAs.Click += new System.EventHandler(this.cmdSaveLogAs_Click);
            // 
            // cmdCleanHead
            // 
            this.cmdCleanHead.BackColor = System.Drawing.SystemColors.Control;
            this.cmdCleanHead.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdCleanHead.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdCleanHead.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdCleanHead.Location = new System.Drawing.Point(9, 111);
            this.cmdCleanHead.Name = "cmdCleanHead";
            this.cmdCleanHead.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdCleanHead.Size = new System.Drawing.Size(203, 27);
            this.cmdCleanHead.TabIndex = 8;
            this.cmdCleanHead.Text = "&Clean head";
            this.cmdCleanHead.UseVisualStyleBackColor = true;
            this.cmdCleanHead.Click += new System.EventHandler(this.cmdCleanHead_Click);
            // 
            // cmdScanHardware
            // 
            this.cmdScanHardware.BackColor = System.Drawing.SystemColors.Control;
            this.cmdScanHardware.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdScanHardware.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdScanHardware.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdScanHardware.Location = new System.Drawing.Point(9, 45);
            this.cmdScanHardware.Name = "cmdScanHardware";
            this.cmdScanHardware.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdScanHardware.Size = new System.Drawing.Size(203, 27);
            this.cmdScanHardware.TabIndex = 7;
            this.cmdScanHardware.Text = "Scan Hardware";
            this.cmdScanHardware.UseVisualStyleBackColor = true;
            this.cmdScanHardware.Click += new System.EventHandler(this.cmdScanHardware_Click);
            // 
            // cmdVersions
            // 
            this.cmdVersions.BackColor = System.Drawing.SystemColors.Control;
            this.cmdVersions.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdVersions.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdVersions.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdVersions.Location = new System.Drawing.Point(9, 12);
            this.cmdVersions.Name = "cmdVersions";
            this.cmdVersions.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdVersions.Size = new System.Drawing.Size(203, 27);
            this.cmdVersions.TabIndex = 0;
            this.cmdVersions.Text = "cmdVersions";
            this.cmdVersions.UseVisualStyleBackColor = true;
            this.cmdVersions.Click += new System.EventHandler(this.cmdVersions_Click);
            // 
            // cmdLoadFirmware
            // 
            this.cmdLoadFirmware.BackColor = System.Drawing.SystemColors.Control;
            this.cmdLoadFirmware.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdLoadFirmware.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdLoadFirmware.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdLoadFirmware.Location = new System.Drawing.Point(9, 78);
            this.cmdLoadFirmware.Name = "cmdLoadFirmware";
            this.cmdLoadFirmware.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdLoadFirmware.Size = new System.Drawing.Size(203, 27);
            this.cmdLoadFirmware.TabIndex = 1;
            this.cmdLoadFirmware.Text = "cmdLoadFirmware";
            this.cmdLoadFirmware.UseVisualStyleBackColor = true;
            this.cmdLoadFirmware.Click += new System.EventHandler(this.cmdLoadFirmware_Click);
            // 
            // cmdClear
            // 
            this.cmdClear.BackColor = System.Drawing.SystemColors.Control;
            this.cmdClear.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdClear.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdClear.Location = new System.Drawing.Point(13, 273);
            this.cmdClear.Name = "cmdClear";
            this.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdClear.Size = new System.Drawing.Size(128, 27);
            this.cmdClear.TabIndex = 6;
            this.cmdClear.Text = "cmdClear";
            this.cmdClear.UseVisualStyleBackColor = true;
            this.cmdClear.Click += new System.EventHandler(this.cmdClear_Click);
            // 
            // fraTest
            // 
            this.fraTest.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.fraTest.BackColor = System.Drawing.SystemColors.Control;
            this.fraTest.Controls.Add(this.updEraseLength);
            this.fraTest.Controls.Add(this.lblEraseLength);
            this.fraTest.Controls.Add(this.updPressure);
            this.fraTest.Controls.Add(this.updFastEraseStrobe);
            this.fraTest.Controls.Add(this.updEraseStrobe);
            this.fraTest.Controls.Add(this.updPrintStrobe);
            this.fraTest.Controls.Add(this.lblPressure);
            this.fraTest.Controls.Add(this.lblFastEraseStrobe);
            this.fraTest.Controls.Add(this.lblEraseStrobe);
            this.fraTest.Controls.Add(this.lblPrintStrobe);
            this.fraTest.Controls.Add(this.chkMetamorphosis);
            this.fraTest.Controls.Add(this.cmdReadBarCode);
            this.fraTest.Controls.Add(this.cmdReadAll);
            this.fraTest.Controls.Add(this.cmdRead);
            this.fraTest.Controls.Add(this.cmdPrintTest);
            this.fraTest.Controls.Add(this.cmdEject);
            this.fraTest.Controls.Add(this.cmbSource);
            this.fraTest.Controls.Add(this.cmbPrintTest);
            this.fraTest.Controls.Add(this.cmdErase);
            this.fraTest.Controls.Add(this.lblSource);
            this.fraTest.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fraTest.ForeColor = System.Drawing.SystemColors.ControlText;
            this.fraTest.Location = new System.Drawing.Point(231, 3);
            this.fraTest.Name = "fraTest";
            this.fraTest.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.fraTest.Size = new System.Drawing.Size(418, 330);
            this.fraTest.TabIndex = 4;
            this.fraTest.TabStop = false;
            this.fraTest.Text = "fraPrint";
            // 
            // updEraseLength
            // 
            this.updEraseLength.Location = new System.Drawing.Point(173, 298);
            this.updEraseLength.Maximum = new decimal(new int[] {
            86,
            0,
            0,
            0});
            this.updEraseLength.Name = "updEraseLength";
            this.updEraseLength.Size = new System.Drawing.Size(58, 21);
            this.updEraseLength.TabIndex = 20;
            // 
            // lblEraseLength
            // 
            this.lblEraseLength.AutoSize = true;
            this.lblEraseLength.Location = new System.Drawing.Point(6, 300);
            this.lblEraseLength.Name = "lblEraseLength";
            this.lblEraseLength.Size = new System.Drawing.Size(101, 13);
            this.lblEraseLength.TabIndex = 19;
            this.lblEraseLength.Text = "Erase Length (mm):";
            // 
            // updPressure
            // 
            this.updPressure.Location = new System.Drawing.Point(173, 271);
            this.updPressure.Name = "updPressure";
            this.updPressure.Size = new System.Drawing.Size(58, 21);
            this.updPressure.TabIndex = 18;
            // 
            // updFastEraseStrobe
            // 
            this.updFastEraseStrobe.Increment = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.updFastEraseStrobe.Location = new System.Drawing.Point(173, 242);
            this.updFastEraseStrobe.Name = "updFastEraseStrobe";
            this.updFastEraseStrobe.Size = new System.Drawing.Size(58, 21);
            this.updFastEraseStrobe.TabIndex = 16;
            // 
            // updEraseStrobe
            // 
            this.updEraseStrobe.Increment = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.updEraseStrobe.Location = new System.Drawing.Point(173, 213);
            this.updEraseStrobe.Name = "updEraseStrobe";
            this.updEraseStrobe.Size = new System.Drawing.Size(58, 21);
            this.updEraseStrobe.TabIndex = 14;
            // 
            // updPrintStrobe
            // 
            this.updPrintStrobe.Increment = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.updPrintStrobe.Location = new System.Drawing.Point(173, 184);
            this.updPrintStrobe.Name = "updPrintStrobe";
            this.updPrintStrobe.Size = new System.Drawing.Size(58, 21);
            this.updPrintStrobe.TabIndex = 12;
            // 
            // lblPressure
            // 
            this.lblPressure.AutoSize = true;
            this.lblPressure.Location = new System.Drawing.Point(6, 273);
            this.lblPressure.Name = "lblPressure";
            this.lblPressure.Size = new System.Drawing.Size(53, 13);
            this.lblPressure.TabIndex = 17;
            this.lblPressure.Text = "Pressure:";
            // 
            // lblFastEraseStrobe
            // 
            this.lblFastEraseStrobe.AutoSize = true;
            this.lblFastEraseStrobe.Location = new System.Drawing.Point(6, 244);
            this.lblFastEraseStrobe.Name = "lblFastEraseStrobe";
            this.lblFastEraseStrobe.Size = new System.Drawing.Size(97, 13);
            this.lblFastEraseStrobe.TabIndex = 15;
            this.lblFastEraseStrobe.Text = "Fast Erase Strobe:";
            // 
            // lblEraseStrobe
            // 
            this.lblEraseStrobe.AutoSize = true;
            this.lblEraseStrobe.Location = new System.Drawing.Point(6, 215);
            this.lblEraseStrobe.Name = "lblEraseStrobe";
            this.lblEraseStrobe.Size = new System.Drawing.Size(73, 13);
            this.lblEraseStrobe.TabIndex = 13;
            this.lblEraseStrobe.Text = "Erase Strobe:";
            // 
            // lblPrintStrobe
            // 
            this.lblPrintStrobe.AutoSize = true;
            this.lblPrintStrobe.Location = new System.Drawing.Point(6, 186);
            this.lblPrintStrobe.Name = "lblPrintStrobe";
            this.lblPrintStrobe.Size = new System.Drawing.Size(68, 13);
            this.lblPrintStrobe.TabIndex = 11;
            this.lblPrintStrobe.Text = "Print Strobe:";
            // 
            // chkMetamorphosis
            // 
            this.chkMetamorphosis.AutoSize = true;
            this.chkMetamorphosis.Location = new System.Drawing.Point(9, 158);
            this.chkMetamorphosis.Name = "chkMetamorphosis";
            this.chkMetamorphosis.Size = new System.Drawing.Size(177, 17);
            this.chkMetamorphosis.TabIndex = 10;
            this.chkMetamorphosis.Text = "Simultaneous Printing + Erasing";
            this.chkMetamorphosis.UseVisualStyleBackColor = true;
            this.chkMetamorphosis.CheckedChanged += new System.EventHandler(this.chkMetamorphosis_CheckedChanged);
            // 
            // cmdReadBarCode
            // 
            this.cmdReadBarCode.BackColor = System.Drawing.SystemColors.Control;
            this.cmdReadBarCode.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdReadBarCode.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdReadBarCode.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdReadBarCode.Location = new System.Drawing.Point(125, 86);
            this.cmdReadBarCode.Name = "cmdReadBarCode";
            this.cmdReadBarCode.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdReadBarCode.Size = new System.Drawing.Size(108, 27);
            this.cmdReadBarCode.TabIndex = 6;
            this.cmdReadBarCode.Text = "Lecture code barre";
            this.cmdReadBarCode.UseVisualStyleBackColor = true;
            this.cmdReadBarCode.Click += new System.EventHandler(this.cmdReadBarCode_Click);
            // 
            // cmdReadAll
            // 
            this.cmdReadAll.Location = new System.Drawing.Point(125, 49);
            this.cmdReadAll.Name = "cmdReadAll";
            this.cmdReadAll.Size = new System.Drawing.Size(108, 27);
            this.cmdReadAll.TabIndex = 3;
            this.cmdReadAll.Text = "cmdReadAll";
            this.cmdReadAll.UseVisualStyleBackColor = true;
            this.cmdReadAll.Click += new System.EventHandler(this.cmdReadAll_Click);
            // 
            // cmdRead
            // 
            this.cmdRead.BackColor = System.Drawing.SystemColors.Control;
            this.cmdRead.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdRead.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdRead.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdRead.Location = new System.Drawing.Point(6, 49);
            this.cmdRead.Name = "cmdRead";
            this.cmdRead.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdRead.Size = new System.Drawing.Size(108, 27);
            this.cmdRead.TabIndex = 2;
            this.cmdRead.Text = "cmdRead";
            this.cmdRead.UseVisualStyleBackColor = true;
            this.cmdRead.Click += new System.EventHandler(this.cmdRead_Click);
            // 
            // cmdPrintTest
            // 
            this.cmdPrintTest.BackColor = System.Drawing.SystemColors.Control;
            this.cmdPrintTest.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdPrintTest.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdPrintTest.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdPrintTest.Location = new System.Drawing.Point(6, 119);
            this.cmdPrintTest.Name = "cmdPrintTest";
            this.cmdPrintTest.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdPrintTest.Size = new System.Drawing.Size(108, 27);
            this.cmdPrintTest.TabIndex = 7;
            this.cmdPrintTest.Text = "cmdPrintTest";
            this.cmdPrintTest.UseVisualStyleBackColor = true;
            this.cmdPrintTest.Click += new System.EventHandler(this.cmdPrintTest_Click);
            // 
            // cmdEject
            // 
            this.cmdEject.BackColor = System.Drawing.SystemColors.Control;
            this.cmdEject.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdEject.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdEject.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdEject.Location = new System.Drawing.Point(6, 86);
            this.cmdEject.Name = "cmdEject";
            this.cmdEject.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdEject.Size = new System.Drawing.Size(108, 27);
            this.cmdEject.TabIndex = 5;
            this.cmdEject.Text = "cmdEject";
            this.cmdEject.UseVisualStyleBackColor = true;
            this.cmdEject.Click += new System.EventHandler(this.cmdEject_Click);
            // 
            // cmbSource
            // 
            this.cmbSource.BackColor = System.Drawing.SystemColors.Window;
            this.cmbSource.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmbSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSource.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbSource.ForeColor = System.Drawing.SystemColors.WindowText;
            this.cmbSource.Location = new System.Drawing.Point(77, 16);
            this.cmbSource.Name = "cmbSource";
            this.cmbSource.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmbSource.Size = new System.Drawing.Size(334, 21);
            this.cmbSource.TabIndex = 1;
            this.cmbSource.SelectedIndexChanged += new System.EventHandler(this.cmbSource_SelectedIndexChanged);
            // 
            // cmbPrintTest
            // 
            this.cmbPrintTest.BackColor = System.Drawing.SystemColors.Window;
            this.cmbPrintTest.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmbPrintTest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbPrintTest.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmbPrintTest.ForeColor = System.Drawing.SystemColors.WindowText;
            this.cmbPrintTest.Location = new System.Drawing.Point(126, 125);
            this.cmbPrintTest.Name = "cmbPrintTest";
            this.cmbPrintTest.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmbPrintTest.Size = new System.Drawing.Size(286, 21);
            this.cmbPrintTest.TabIndex = 8;
            // 
            // cmdErase
            // 
            this.cmdErase.BackColor = System.Drawing.SystemColors.Control;
            this.cmdErase.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdErase.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdErase.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdErase.Location = new System.Drawing.Point(244, 49);
            this.cmdErase.Name = "cmdErase";
            this.cmdErase.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdErase.Size = new System.Drawing.Size(108, 27);
            this.cmdErase.TabIndex = 4;
            this.cmdErase.Text = "cmdErase";
            this.cmdErase.UseVisualStyleBackColor = true;
            this.cmdErase.Click += new System.EventHandler(this.cmdErase_Click);
            // 
            // lblSource
            // 
            this.lblSource.BackColor = System.Drawing.SystemColors.Control;
            this.lblSource.Cursor = System.Windows.Forms.Cursors.Default;
            this.lblSource.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSource.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblSource.Location = new System.Drawing.Point(6, 19);
            this.lblSource.Name = "lblSource";
            this.lblSource.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblSource.Size = new System.Drawing.Size(68, 17);
            this.lblSource.TabIndex = 0;
            this.lblSource.Text = "lblSource";
            // 
            // txtDisplay
            // 
            this.txtDisplay.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtDisplay.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.txtDisplay.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDisplay.Location = new System.Drawing.Point(13, 339);
            this.txtDisplay.Multiline = true;
            this.txtDisplay.Name = "txtDisplay";
            this.txtDisplay.ReadOnly = true;
            this.txtDisplay.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtDisplay.Size = new System.Drawing.Size(629, 120);
            this.txtDisplay.TabIndex = 5;
            // 
            // cmdCancel
            // 
            this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdCancel.BackColor = System.Drawing.SystemColors.Control;
            this.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCancel.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdCancel.Location = new System.Drawing.Point(582, 509);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdCancel.Size = new System.Drawing.Size(80, 27);
            this.cmdCancel.TabIndex = 2;
            this.cmdCancel.Text = "cmdCancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            // 
            // cmdOK
            // 
            this.cmdOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdOK.BackColor = System.Drawing.SystemColors.Control;
            this.cmdOK.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdOK.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdOK.Location = new System.Drawing.Point(496, 509);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdOK.Size = new System.Drawing.Size(80, 27);
            this.cmdOK.TabIndex = 1;
            this.cmdOK.Text = "cmdOK";
            this.cmdOK.UseVisualStyleBackColor = true;
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // 
            // frmConfigAndTest
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(671, 544);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.SSTab1);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmConfigAndTest";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "frmConfigAndTest";
            this.Load += new System.EventHandler(this.frmConfigAndTest_Load);
            this.Shown += new System.EventHandler(this.frmConfigAndTest_Shown);
            this.SSTab1.ResumeLayout(false);
            this._SSTab1_TabPage0.ResumeLayout(false);
            this._SSTab1_TabPage0.PerformLayout();
            this.fraAutoRecycle.ResumeLayout(false);
            this._SSTab1_TabPage1.ResumeLayout(false);
            this._SSTab1_TabPage1.PerformLayout();
            this.fraTest.ResumeLayout(false);
            this.fraTest.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updEraseLength)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.updPressure)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.updFastEraseStrobe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.updEraseStrobe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.updPrintStrobe)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        public System.Windows.Forms.TabControl SSTab1;
        public System.Windows.Forms.TabPage _SSTab1_TabPage0;
        public System.Windows.Forms.GroupBox fraAutoRecycle;
        public System.Windows.Forms.CheckBox chkRecycleFront;
        public System.Windows.Forms.CheckBox chkRecycleUp;
        public System.Windows.Forms.CheckBox chkRecycleStack1;
        public System.Windows.Forms.CheckBox chkRecycleStack2;
        public System.Windows.Forms.CheckBox chkRecycleStack3;
        public System.Windows.Forms.Button cmdSaveAs;
        public System.Windows.Forms.Button cmdLoadFrom;
        public System.Windows.Forms.Button cmdDefault;
        public System.Windows.Forms.CheckBox chkDeleteExpiredLevels;
        public System.Windows.Forms.TabPage _SSTab1_TabPage1;
        public System.Windows.Forms.Button cmdClear;
        public System.Windows.Forms.GroupBox fraTest;
        internal System.Windows.Forms.Button cmdReadAll;
        public System.Windows.Forms.Button cmdRead;
        public System.Windows.Forms.Button cmdPrintTest;
        public System.Windows.Forms.Button cmdEject;
        public System.Windows.Forms.ComboBox cmbSource;
        public System.Windows.Forms.ComboBox cmbPrintTest;
        public System.Windows.Forms.Button cmdErase;
        public System.Windows.Forms.Label lblSource;
        internal System.Windows.Forms.TextBox txtDisplay;
        public System.Windows.Forms.Button cmdCancel;
        public System.Windows.Forms.Button cmdOK;
        public System.Windows.Forms.Button cmdVersions;
        public System.Windows.Forms.Button cmdLoadFirmware;
        public System.Windows.Forms.CheckBox chkReadInfraredBarCode;
        public System.Windows.Forms.Button cmdReadBarCode;
        public System.Windows.Forms.Button cmdScanHardware;
        internal System.Windows.Forms.NumericUpDown updPressure;
        internal System.Windows.Forms.NumericUpDown updFastEraseStrobe;
        internal System.Windows.Forms.NumericUpDown updEraseStrobe;
        internal System.Windows.Forms.NumericUpDown updPrintStrobe;
        internal System.Windows.Forms.Label lblPressure;
        internal System.Windows.Forms.Label lblFastEraseStrobe;
        internal System.Windows.Forms.Label lblEraseStrobe;
        internal System.Windows.Forms.Label lblPrintStrobe;
        internal System.Windows.Forms.CheckBox chkMetamorphosis;
        internal System.Windows.Forms.NumericUpDown updEraseLength;
        internal System.Windows.Forms.Label lblEraseLength;
        public System.Windows.Forms.Button cmdCleanHead;
        public System.Windows.Forms.Button cmdSaveLogAs;
        public System.Windows.Forms.CheckBox chkHiSpeedEject;
    }
}
