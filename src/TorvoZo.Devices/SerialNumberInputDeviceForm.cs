namespace TorvoZo.Devices
{
    using System;
    using System.Windows.Forms;
    using System.Reflection;
    using System.ComponentModel;
   
    /// <summary>
    /// This classs is used in order to a simple UI for Serial Number Input
    /// </summary>
    public class SerialNumberInputDeviceForm : Form, ISerialNumberInputUIProvider 
    {      
        
        #region Variables

        private System.ComponentModel.IContainer components;
        
        #region Windows Form Control variables

        private TextBox textBoxChipId;
        private Label labelSeperator1;
        private TextBox textBoxSerialNumber;
        private Label labelSeperator2;
        private TextBox textBoxLuhn;
        private Button buttonOK;
        private Button buttonCancel;
        private Label labelEnterSerialNumber;

        #endregion //Windows Form Control variables

        private SerialNumberInputDevice _inputDevice;

        #endregion //Variables
        

        #region Methods

        #region Dispose
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion //Dispose

        #region Windows Form Designer generated code

         /// <summary>
         /// ApplyResources takes layout, text and each box's MaxLength from the form's resource
         /// file, so the field length limits are not visible in this code.
         /// </summary>
         private void InitializeComponent()
         {
             ComponentResourceManager resources = new ComponentResourceManager(typeof(SerialNumberInputDeviceForm));
             this.textBoxChipId = new TextBox();
             this.labelSeperator1 = new Label();
             this.textBoxSerialNumber = new TextBox();
             this.labelSeperator2 = new Label();
             this.textBoxLuhn = new TextBox();
             this.buttonOK = new Button();
             this.buttonCancel = new Button();
             this.labelEnterSerialNumber = new Label();
             this.SuspendLayout();
            // 
            // textBoxChipId
            // 
             resources.ApplyResources(this.textBoxChipId, "textBoxChipId");
             this.textBoxChipId.Name = "textBoxChipId";
             this.textBoxChipId.TextChanged += new System.EventHandler(this.textBoxChipId_TextChanged);
             this.textBoxChipId.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBoxChipId_KeyPress);
            // 
            // labelSeperator1
            // 
             resources.ApplyResources(this.labelSeperator1, "labelSeperator1");
             this.labelSeperator1.Name = "labelSeperator1";
            // 
            // textBoxSerialNumber
            // 
             resources.ApplyResources(this.textBoxSerialNumber, "textBoxSerialNumber");
             this.textBoxSerialNumber.Name = "textBoxSerialNumber";
             this.textBoxSerialNumber.TextChanged += new System.EventHandler(this.textBoxSerialNumber_TextChanged);
             this.textBoxSerialNumber.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBoxSerialNumber_KeyPress);
            // 
            // labelSeperator2
            // 
             resources.ApplyResources(this.labelSeperator2, "labelSeperator2");
             this.labelSeperator2.Name = "labelSeperator2";
            // 
            // textBoxLuhn
            // 
             resources.ApplyResources(this.textBoxLuhn, "textBoxLuhn");
             this.textBoxLuhn.Name = "textBoxLuhn";
             this.textBoxLuhn.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBoxLuhn_KeyPress);
            // 
            // buttonOK
            // 
             this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
             resources.ApplyResources(this.buttonOK, "buttonOK");
             this.buttonOK.Name = "buttonOK";
             this.buttonOK.UseVisualStyleBackColor = true;
            // 
            // buttonCancel
            // 
             this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
             resources.ApplyResources(this.buttonCancel, "buttonCancel");
             this.buttonCancel.Name = "buttonCancel";
             this.buttonCancel.UseVisualStyleBackColor = true;
            // 
            // labelEnterSerialNumber
            // 
             resources.ApplyResources(this.labelEnterSerialNumber, "labelEnterSerialNumber");
             this.labelEnterSerialNumber.Name = "labelEnterSerialNumber";
            // 
            // SerialNumberInputDeviceForm
            // 
             this.AcceptButton = this.buttonOK;
             resources.ApplyResources(this, "$this");
             this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
             this.CancelButton = this.buttonCancel;
             this.Controls.Add(this.labelEnterSerialNumber);
             this.Controls.Add(this.buttonCancel);
             this.Controls.Add(this.buttonOK);
             this.Controls.Add(this.textBoxLuhn);
             this.Controls.Add(this.labelSeperator2);
             this.Controls.Add(this.textBoxSerialNumber);
             this.Controls.Add(this.labelSeperator1);
             this.Controls.Add(this.textBoxChipId);
             this.MaximizeBox = false;
             this.MinimizeBox = false;
             this.Name = "SerialNumberInputDeviceForm";
             this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
             this.VisibleChanged += new System.EventHandler(this.SerialNumberInputDeviceForm_VisibleChanged);
             this.ResumeLayout(false);
             this.PerformLayout();
         }
        #endregion //Windows Form Designer generated code

        #endregion //Methods

        #region Public Methods
        /// <summary>
        /// Initializes a new instance of the SerialNumberInputDeviceForm class.
        /// </summary>
        /// <param name="inputDevice">The instance of the SerialNumber Input Device which hosts the UI</param>
        public SerialNumberInputDeviceForm(SerialNumberInputDevice inputDevice) 
        {
            // Checked before InitializeComponent, so no controls are created for a form without a
            // device.
            if (inputDevice == null)
            {
                throw new ArgumentNullException("inputDevice"); 
            }
            InitializeComponent();
            _inputDevice = inputDevice;          
        }

        /// <summary>
        /// Invoked before the forms becomes visible
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">EventArgs</param>
        private void SerialNumberInputDeviceForm_VisibleChanged(object sender, EventArgs e)
        {
            //Set the focus to the Chip Id textbox
            textBoxChipId.Focus();
        }
       
        /// <summary>
        /// Retrieves the chip id from the UI
        /// </summary>
        /// <returns>returns chip Id</returns>
        public string GetChipId()
        {
            // Returns the raw text, which may be empty. Only the KeyPress filter limits it to
            // digits, so text set by code or pasted from the context menu is not checked here.
            return textBoxChipId.Text;
        }

        /// <summary>
        /// Retrieves the serial number from the UI
        /// </summary>
        /// <returns>returns serial number</returns>
        public string GetSerialNumber()
        {
            return textBoxSerialNumber.Text;
        }

        /// <summary>
        /// Retrieves the checksum from the UI
        /// </summary>
        /// <returns>returns checksum</returns>
        public string GetLuhn()
        {
            return textBoxLuhn.Text;
        }

        /// <summary>
        /// Shows the specified error message
        /// </summary>
        /// <param name="errorCode">The error code of the error state</param>
        public void ShowErrorMessage(SerialNumberInputError errorCode)
        {
            
            // Stays empty for any error code not listed below, so the message box then shows only
            // the title.
            string errorMessage = string.Empty;

            switch (errorCode)
            {
                case SerialNumberInputError.InvalidSerialNumber:
                    errorMessage = "Serial number not valid. The length must be at least 7 digits!";
                    break;
                case SerialNumberInputError.SerialNumberRangeExceeded:
                    errorMessage = "Invalid serial number entered!";
                    break;
                case SerialNumberInputError.MissingData:
                     errorMessage = "Missing data. Chip ID, serial number and check digit must be entered!";
                    break;
                case SerialNumberInputError.WrongLuhn:
                    errorMessage = "Check digit didn't match with entered data! Please verify your input.";
                    break;                   
            }
            // Modal: blocks the calling thread until the user presses OK.
            MessageBox.Show(errorMessage, "TORVOZO - Serial Number Input - Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// Clear the data which have been entered before
        /// </summary>
        public void ClearInputData()
        {
            //clear all input data fields
            textBoxChipId.Text = string.Empty;
            // Setting Text raises TextChanged. With empty text, the focus jump happens only if
            // MaxLength were 0.
            textBoxSerialNumber.Text = string.Empty;
            textBoxLuhn.Text = string.Empty;
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Invoked when Chip id has been changed. If the Chip id reaches
        /// the max number of character, set the focus to the next field.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">EventArgs</param>
        private void textBoxChipId_TextChanged(object sender, EventArgs e)
        {
            // if all characters have been entered, set the focus to the Serial Number.
            if (textBoxChipId.Text.Length == textBoxChipId.MaxLength)
            {
                // Runs after every change, including backspace. Focus moves only at exactly
                // MaxLength. Typing cannot go past it, but Text assigned from code is not capped,
                // so a longer value would not match.
                textBoxSerialNumber.Focus();
            }
        }

        /// <summary>
        /// Invoked when Serial number has been changed. If the Serial number reaches
        /// the max number of character, set the focus to the Luhn field.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">EventArgs</param>
        private void textBoxSerialNumber_TextChanged(object sender, EventArgs e)
        {
            //if all digits of the Serial number have been entered, Set the focus to the Luhn field.
            if (textBoxSerialNumber.Text.Length == textBoxSerialNumber.MaxLength)
            {
                // The Luhn box has no TextChanged handler, so it is the last stop. From there
                // Enter triggers the AcceptButton (OK).
                textBoxLuhn.Focus();
            }
        }
        
        /// <summary>
        /// Invoked when a key is pressed while the Chip ID is active.
        /// Allow key press events only for number-keys and backspace.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="args">KeyPressEventArgs</param>
        private void textBoxChipId_KeyPress(object sender, KeyPressEventArgs args)
        {
            AllowOnlyNumericInput(args);
        }

        /// <summary>
        /// Invoked when a key is pressed while the Serial number field is active.
        /// Allow key press events only for number-keys and backspace.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="args">KeyPressEventArgs</param>
        private void textBoxSerialNumber_KeyPress(object sender, KeyPressEventArgs args)
        {
            AllowOnlyNumericInput(args);
        }

        /// <summary>
        /// Invoked when a key is pressed while the Luhn field is active.
        /// Allow key press events only for number-keys and backspace.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="args">KeyPressEventArgs</param>
        private void textBoxLuhn_KeyPress(object sender, KeyPressEventArgs args)
        {
            AllowOnlyNumericInput(args);
        }

        /// <summary>
        /// Limits the input on the Forms input fields to Numbers
        /// </summary>
        /// <param name="args">EventArgs: key input</param>
        private void AllowOnlyNumericInput(KeyPressEventArgs args)
        {
            // If the entered key is a number (0-9), the key is fine.  
            bool isNumeric = ((args.KeyChar >= '0') && (args.KeyChar <= '9'));

            // If the key is NOT a number -->
            if (!isNumeric)
            {
                // If the entered key is not a backspace --> Handle the given event and Play a 'error-sound'
                if (args.KeyChar != (char)8)
                {
                    // Marking the event handled drops the character before it reaches the box.
                    // Backspace (char 8) is the only non-digit let through, so the beep sounds for
                    // letters, spaces and other control characters alike.
                    args.Handled = true;
                    System.Media.SystemSounds.Beep.Play();
                }
            }
        }
        #endregion
    }
}
