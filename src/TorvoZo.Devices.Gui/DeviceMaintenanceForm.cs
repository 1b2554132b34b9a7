/*
 * Provides a Windows Forms dialog for choosing, connecting and servicing one device. The
 * constructor sets the UI culture and fills the device-type list; when given a type name and a
 * port on the command line, it connects at once. Picking a type rebuilds the port list, and
 * Connect tears down any current device before CreateAndConnectDevice builds a new one from a
 * DeviceConfig and subscribes to its events. All handlers share the _device field and the last
 * _deviceConfig; power-state events fill the read-only boxes and switch the cleaning and firmware
 * buttons, and closing the form releases the device.
 */
namespace TorvoZo.Devices.Gui
{
   using System;
   using System.Collections.Generic;
   using System.Diagnostics.CodeAnalysis;
   using System.Drawing;
   using System.IO;
   using System.IO.Ports;
   using System.Runtime.InteropServices;
   using System.Text;
   using System.Threading;
   using System.Windows.Forms;
   using PowerState = TorvoZo.Devices.PowerState;

   /// <summary>
   /// Form/dialog for testing device implementation.
   /// </summary>
   public class DeviceMaintenanceForm : Form
   {
	  private System.ComponentModel.IContainer components;
	  private System.Windows.Forms.Label labelVersion;
	  private System.Windows.Forms.Label labelVersionString;
	  private System.Windows.Forms.Label labelSerialNumber;
	  private System.Windows.Forms.TextBox textBoxVersion;
	  private System.Windows.Forms.TextBox textBoxVersionString;
	  private System.Windows.Forms.TextBox textBoxSerialNr;
	  private System.Windows.Forms.Button buttonDownload;
	  private System.Windows.Forms.Label labelName;
	  private System.Windows.Forms.TextBox textBoxName;
	  private System.Windows.Forms.Label labelDevice;
	  private System.Windows.Forms.Label labelState;
	  private System.Windows.Forms.Button buttonClose;
	  private System.Windows.Forms.Button buttonStartCleaningCycle;
	  private System.Windows.Forms.Button buttonConnect;
	  private System.Windows.Forms.TextBox textBoxPowerState;
	  private System.Windows.Forms.ComboBox cmbDeviceType;
	  private System.Windows.Forms.ComboBox cmbDevicePort;
	  private System.Windows.Forms.Label labelType;
	  private System.Windows.Forms.Label labelPort;
	  private System.Windows.Forms.Button buttonReset;
	  /// <summary>
	  /// Current device, or null when none is connected. Only CreateAndConnectDevice sets it and
	  /// only DisconnectAndDestroyDevice clears it, so every handler that dereferences it depends
	  /// on an earlier connect.
	  /// </summary>
	  private Device _device;
	  /// <summary>
	  /// Configuration last passed to Connect. The firmware download reads it to rebuild the device
	  /// after tearing it down.
	  /// </summary>
	  private DeviceConfig _deviceConfig;

	  /// <summary>
	  /// Releases the unmanaged resources used by the DeviceMaintenanceForm and optionally releases the managed resources.
	  /// </summary>
	  /// <param name="disposing"><see langword="true"/> to release both managed and unmanaged resources; otherwise <see langword="false"/>.</param>
	  protected override void Dispose(bool disposing)
	  {
		 // Only the designer container is disposed here; the device is released in
		 // DeviceMaintenanceForm_FormClosed.
		 if (disposing && (this.components != null))
		 {
			this.components.Dispose();
		 }

		 base.Dispose(disposing);
	  }

	  /// <summary>
	  /// Required method for Designer support - do not modify
	  /// the contents of this method with the code editor.
	  /// </summary>
	  private void InitializeComponent()
	  {
		 System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DeviceMaintenanceForm));
		 this.labelVersion = new System.Windows.Forms.Label();
		 this.labelVersionString = new System.Windows.Forms.Label();
		 this.labelSerialNumber = new System.Windows.Forms.Label();
		 this.textBoxVersion = new System.Windows.Forms.TextBox();
		 this.textBoxVersionString = new System.Windows.Forms.TextBox();
		 this.textBoxSerialNr = new System.Windows.Forms.TextBox();
		 this.buttonDownload = new System.Windows.Forms.Button();
		 this.labelName = new System.Windows.Forms.Label();
		 this.textBoxName = new System.Windows.Forms.TextBox();
		 this.labelDevice = new System.Windows.Forms.Label();
		 this.labelState = new System.Windows.Forms.Label();
		 this.buttonClose = new System.Windows.Forms.Button();
		 this.buttonStartCleaningCycle = new System.Windows.Forms.Button();
		 this.buttonConnect = new System.Windows.Forms.Button();
		 this.textBoxPowerState = new System.Windows.Forms.TextBox();
		 this.cmbDeviceType = new System.Windows.Forms.ComboBox();
		 this.cmbDevicePort = new System.Windows.Forms.ComboBox();
		 this.labelType = new System.Windows.Forms.Label();
		 this.labelPort = new System.Windows.Forms.Label();
		 this.buttonReset = new System.Windows.Forms.Button();
		 this.SuspendLayout();
		 // 
		 // labelVersion
		 // 
		 resources.ApplyResources(this.labelVersion, "labelVersion");
		 this.labelVersion.Name = "labelVersion";
		 // 
		 // labelVersionString
		 // 
		 resources.ApplyResources(this.labelVersionString, "labelVersionString");
		 this.labelVersionString.Name = "labelVersionString";
		 // 
		 // labelSerialNumber
		 // 
		 resources.ApplyResources(this.labelSerialNumber, "labelSerialNumber");
		 this.labelSerialNumber.Name = "labelSerialNumber";
		 // 
		 // textBoxVersion
		 // 
		 resources.ApplyResources(this.textBoxVersion, "textBoxVersion");
		 this.textBoxVersion.Name = "textBoxVersion";
		 this.textBoxVersion.ReadOnly = true;
		 this.textBoxVersion.TabStop = false;
		 // 
		 // textBoxVersionString
		 // 
		 resources.ApplyResources(this.textBoxVersionString, "textBoxVersionString");
		 this.textBoxVersionString.Name = "textBoxVersionString";
		 this.textBoxVersionString.ReadOnly = true;
		 this.textBoxVersionString.TabStop = false;
		 // 
		 // textBoxSerialNr
		 // 
		 resources.ApplyResources(this.textBoxSerialNr, "textBoxSerialNr");
		 this.textBoxSerialNr.Name = "textBoxSerialNr";
		 this.textBoxSerialNr.ReadOnly = true;
		 this.textBoxSerialNr.TabStop = false;
		 // 
		 // buttonDownload
		 // 
		 resources.ApplyResources(this.buttonDownload, "buttonDownload");
		 this.buttonDownload.Name = "buttonDownload";
		 this.buttonDownload.Click += new System.EventHandler(this.buttonDownload_Click);
		 // 
		 // labelName
		 // 
		 resources.ApplyResources(this.labelName, "labelName");
		 this.labelName.Name = "labelName";
		 // 
		 // textBoxName
		 // 
		 resources.ApplyResources(this.textBoxName, "textBoxName");
		 this.textBoxName.Name = "textBoxName";
		 this.textBoxName.ReadOnly = true;
		 this.textBoxName.TabStop = false;
		 // 
		 // labelDevice
		 // 
		 resources.ApplyResources(this.labelDevice, "labelDevice");
		 this.labelDevice.Name = "labelDevice";
		 // 
		 // labelState
		 // 
		 resources.ApplyResources(this.labelState, "labelState");
		 this.labelState.Name = "labelState";
		 // 
		 // buttonClose
		 // 
		 resources.ApplyResources(this.buttonClose, "buttonClose");
		 this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
		 this.buttonClose.Name = "buttonClose";
		 this.buttonClose.UseVisualStyleBackColor = true;
		 this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
		 // 
		 // buttonStartCleaningCycle
		 // 
		 resources.ApplyResources(this.buttonStartCleaningCycle, "buttonStartCleaningCycle");
		 this.buttonStartCleaningCycle.Name = "buttonStartCleaningCycle";
		 this.buttonStartCleaningCycle.Click += new System.EventHandler(this.buttonStartCleaningCycle_Click);
		 // 
		 // buttonConnect
		 // 
		 resources.ApplyResources(this.buttonConnect, "buttonConnect");
		 this.buttonConnect.Name = "buttonConnect";
		 this.buttonConnect.Click += new System.EventHandler(this.buttonConnect_Click);
		 // 
		 // textBoxPowerState
		 // 
		 resources.ApplyResources(this.textBoxPowerState, "textBoxPowerState");
		 this.textBoxPowerState.Name = "textBoxPowerState";
		 this.textBoxPowerState.ReadOnly = true;
		 this.textBoxPowerState.TabStop = false;
		 // 
		 // cmbDeviceType
		 // 
		 this.cmbDeviceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		 resources.ApplyResources(this.cmbDeviceType, "cmbDeviceType");
		 this.cmbDeviceType.Name = "cmbDeviceType";
		 this.cmbDeviceType.SelectedIndexChanged += new System.EventHandler(this.comboBoxDevice_SelectedIndexChanged);
		 // 
		 // cmbDevicePort
		 // 
		 this.cmbDevicePort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		 resources.ApplyResources(this.cmbDevicePort, "cmbDevicePort");
		 this.cmbDevicePort.Name = "cmbDevicePort";
		 // 
		 // labelType
		 // 
		 resources.ApplyResources(this.labelType, "labelType");
		 this.labelType.Name = "labelType";
		 // 
		 // labelPort
		 // 
		 resources.ApplyResources(this.labelPort, "labelPort");
		 this.labelPort.Name = "labelPort";
		 // 
		 // buttonReset
		 // 
		 resources.ApplyResources(this.buttonReset, "buttonReset");
		 this.buttonReset.Name = "buttonReset";
		 this.buttonReset.Click += new System.EventHandler(this.buttonReset_Click);
		 // 
		 // DeviceMaintenanceForm
		 // 
		 this.AcceptButton = this.buttonClose;
		 resources.ApplyResources(this, "$this");
		 this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		 this.CancelButton = this.buttonClose;
		 this.Controls.Add(this.buttonReset);
		 this.Controls.Add(this.labelType);
		 this.Controls.Add(this.labelPort);
		 this.Controls.Add(this.labelDevice);
		 this.Controls.Add(this.cmbDeviceType);
		 this.Controls.Add(this.cmbDevicePort);
		 this.Controls.Add(this.buttonConnect);
		 this.Controls.Add(this.textBoxPowerState);
		 this.Controls.Add(this.buttonStartCleaningCycle);
		 this.Controls.Add(this.buttonClose);
		 this.Controls.Add(this.labelState);
		 this.Controls.Add(this.textBoxName);
		 this.Controls.Add(this.labelName);
		 this.Controls.Add(this.buttonDownload);
		 this.Controls.Add(this.textBoxSerialNr);
		 this.Controls.Add(this.textBoxVersionString);
		 this.Controls.Add(this.textBoxVersion);
		 this.Controls.Add(this.labelSerialNumber);
		 this.Controls.Add(this.labelVersionString);
		 this.Controls.Add(this.labelVersion);
		 this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
		 this.MaximizeBox = false;
		 this.MinimizeBox = false;
		 this.Name = "DeviceMaintenanceForm";
		 this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.DeviceMaintenanceForm_FormClosed);
		 this.ResumeLayout(false);
		 this.PerformLayout();
	  }

	  /// <summary>
	  /// Initializes a new instance of the <see cref="DeviceMaintenanceForm"/> class.
	  /// </summary>
	  /// <param name="cmdParams">
	  /// Command line parameters.
	  /// First parameter: device name, e.g. COX70TX or KeyDetector or CoderBasic or CoderUnlimited or CoderLight.
	  /// Second parameter: port name, e.g. LPT1, COM1
	  /// Optional third parameter: culture name e.g. en-US, de-DE, ...
	  /// </param>
	  /// <param name="cultureName">Culture name</param>
	  /// <param name="allowReset">
	  /// Allow reset of coding device, true if coding device reset button is enabled,
	  /// otherwise false.
	  /// </param>
	  public DeviceMaintenanceForm(string[] cmdParams, string cultureName, bool allowReset)
	  {
		 // An explicit cultureName takes precedence; the third command-line argument is used only
		 // when cultureName is null or empty.
		 string strCulture = cultureName;
		 if (string.IsNullOrEmpty(strCulture) && (cmdParams.Length > 2))
		 {
			strCulture = cmdParams[2];
		 }

		 if (!string.IsNullOrEmpty(strCulture))
		 {
			// The culture is set before InitializeComponent because ApplyResources picks localized
			// texts and layout by the current UI culture.
			try
			{
			   Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(strCulture);
			}
			catch
			{
			   // An unknown culture name makes the CultureInfo constructor throw; the UI then
			   // falls back to the formatting culture instead of failing the form.
			   Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture;
			}
		 }
		 else
		 {
			Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture;
		 }

		 this.InitializeComponent();
		 // The device's events reach the controls on the form's thread: the device hands StateChanged
		 // there, and Device_ErrorDetected invokes itself there. This turns off the check that throws
		 // when a control is used on a thread other than its own.
		 DeviceMaintenanceForm.CheckForIllegalCrossThreadCalls = false;

		 // Each entry pairs a DeviceType value, stored as an int, with its display text. The
		 // handlers cast val back to DeviceType, so the value must stay a valid enum member.
		 this.cmbDeviceType.Items.Add(new ListBoxItem((int)DeviceType.Cox70Tx, "Cox70TX"));
		 this.cmbDeviceType.Items.Add(new ListBoxItem((int)DeviceType.CoderUnlimited, "Coder Unlimited"));
		 this.cmbDeviceType.Items.Add(new ListBoxItem((int)DeviceType.CoderBasic, "Coder Basic"));
		 this.cmbDeviceType.Items.Add(new ListBoxItem((int)DeviceType.Cox70TDM, "Cox70TDM"));
		 this.cmbDeviceType.Items.Add(new ListBoxItem((int)DeviceType.CoderLight, "Coder Light"));
		 this.cmbDeviceType.Items.Add(new ListBoxItem((int)DeviceType.KeyDetectorDuo, "KeyDetector DUO"));
		 this.cmbDeviceType.Items.Add(new ListBoxItem((int)DeviceType.KeyDetectorGate, "KeyDetector.Gate"));
		 this.cmbDeviceType.Items.Add(new ListBoxItem((int)DeviceType.MobileReaderGate, "MobileReader.Gate"));
		 this.cmbDeviceType.Items.Add(new ListBoxItem((int)DeviceType.CoderSimulatorGui, "Coder Simulator"));

		 // Setting the index raises SelectedIndexChanged, which fills the port list for the first
		 // type, so a port list exists before any command-line port is looked up.
		 this.cmbDeviceType.SelectedIndex = 0;

		 DeviceConfig deviceConfig = null;
		 // With fewer than two arguments nothing connects automatically, and the dialog waits for
		 // the Connect button.
		 if (cmdParams.Length >= 2)
		 {
			// core device names
			string deviceName = cmdParams[0];
			string portName = cmdParams[1];

			// determine device type
			DeviceType deviceType = this.GetDeviceType(deviceName);
			// An unrecognised device name yields Undefined and leaves deviceConfig null, so both
			// device buttons stay disabled.
			if (deviceType != DeviceType.Undefined)
			{
			   if (portName.Length >= 4)
			   {
				  // Throws FormatException out of the constructor when the text after the first
				  // three characters is not an integer. For example, "COM3" parses to 3 while
				  // "COMX" fails; names shorter than four characters skip the check.
				  Convert.ToInt32(portName.Substring(3));
			   }

			   // create configuration
			   deviceConfig = DeviceConfigFactory.CreateDeviceConfig(deviceType, portName);
			   // A changed type index refills the port list for that type before the port is
			   // searched.
			   this.cmbDeviceType.SelectedIndex = this.DetermineCmbDeviceTypeIndex(deviceType);
			   // A port name missing from the refilled list selects the first port, while
			   // deviceConfig still uses the command-line name.
			   this.cmbDevicePort.SelectedIndex = this.DetermineCmbDevicePortIndex(portName);
			}
		 }

		 if (deviceConfig != null)
		 {
			// After Connect returns, _device is set, so its power state right after claiming
			// decides the controls.
			this.Connect(deviceConfig);

			bool poweredOn = this._device.PowerState == PowerState.Online;
			// An online device locks type, port and Connect; nothing else in this form enables
			// them again.
			this.cmbDeviceType.Enabled = !poweredOn;
			this.cmbDevicePort.Enabled = !poweredOn;
			this.buttonConnect.Enabled = !poweredOn;

			// Each feature button needs both an online device and the matching capability
			// interface.
			this.buttonStartCleaningCycle.Enabled = poweredOn && (this._device is ICleanable);
			this.buttonDownload.Enabled = poweredOn && (this._device is IUpdatable);
		 }
		 else
		 {
			this.buttonStartCleaningCycle.Enabled = false;
			this.buttonDownload.Enabled = false;
		 }

		 // Reset depends only on the caller's flag, independent of any connection.
		 this.buttonReset.Enabled = allowReset;
	  }

	  /// <summary>
	  /// Initializes a new instance of the <see cref="DeviceMaintenanceForm"/> class.
	  /// </summary>
	  /// <param name="cmdParams">
	  /// Command line parameters.
	  /// First parameter: device name, e.g. COX70TX or KeyDetector or CoderBasic or CoderUnlimited or CoderLight.
	  /// Second parameter: port name, e.g. LPT1, COM1
	  /// Optional third parameter: culture name e.g. en-US, de-DE, ...
	  /// </param>
	  public DeviceMaintenanceForm(string[] cmdParams)
		 : this(cmdParams, null, false)
	  {
	  }

	  /// <summary>
	  /// Rebuilds the port list for the chosen type. Cox70Tx gets LPT1 to LPT4, the USB coders and
	  /// the simulator get one fixed entry, serial devices get the present COM ports, and any other
	  /// type gets "None". Every branch selects the first entry.
	  /// </summary>
	  private void comboBoxDevice_SelectedIndexChanged(object sender, EventArgs e)
	  {
		 this.cmbDevicePort.Items.Clear();

		 DeviceType deviceType = (DeviceType)((ListBoxItem)this.cmbDeviceType.SelectedItem).val;
		 switch (deviceType)
		 {
			case DeviceType.Cox70Tx:
			   this.cmbDevicePort.Items.Add(new ListBoxItem(1, "LPT1"));
			   this.cmbDevicePort.Items.Add(new ListBoxItem(2, "LPT2"));
			   this.cmbDevicePort.Items.Add(new ListBoxItem(3, "LPT3"));
			   this.cmbDevicePort.Items.Add(new ListBoxItem(4, "LPT4"));
			   this.cmbDevicePort.SelectedIndex = 0;
			   break;

			case DeviceType.CoderBasic:
			case DeviceType.CoderUnlimited:
			   this.cmbDevicePort.Items.Add(new ListBoxItem(0, "USB"));
			   this.cmbDevicePort.SelectedIndex = 0;
			   break;

			case DeviceType.CoderSimulatorGui:
			   this.cmbDevicePort.Items.Add(new ListBoxItem(0, "None"));
			   this.cmbDevicePort.SelectedIndex = 0;
			   break;

			case DeviceType.CoderLight:
			case DeviceType.KeyDetectorDuo:
			case DeviceType.Cox70TDM:
			case DeviceType.KeyDetectorGate:
			case DeviceType.MobileReaderGate:
			case DeviceType.SD805:
			case DeviceType.SD705:
			{
			   // Serial ports are read from the system at each type change and ordered by
			   // DeviceHelper.ComPortNameSorter; item values count from 1 in that sorted order.
			   List<string> ports = new List<string>(SerialPort.GetPortNames());
			   ports.Sort(DeviceHelper.ComPortNameSorter);
			   // With no serial ports present, COM1 is offered so the list is never empty and
			   // SelectedIndex 0 stays valid.
			   if (ports.Count == 0)
			   {
				  ports.Add("COM1");
			   }

			   for (int index = 0; index < ports.Count; index++)
			   {
				  this.cmbDevicePort.Items.Add(new ListBoxItem(index + 1, ports[index]));
			   }

			   this.cmbDevicePort.SelectedIndex = 0;
			   break;
			}

			default:
			   this.cmbDevicePort.Items.Add(new ListBoxItem(0, "None"));
			   this.cmbDevicePort.SelectedIndex = 0;
			   break;
		 }
	  }

	  /// <summary>
	  /// Linear search by enum value; a type missing from the list yields 0, selecting the first
	  /// entry rather than failing.
	  /// </summary>
	  private int DetermineCmbDeviceTypeIndex(DeviceType deviceType)
	  {
		 int selectedIndex = 0;
		 for (int i = 0; i < this.cmbDeviceType.Items.Count; i++)
		 {
			ListBoxItem li = (ListBoxItem)this.cmbDeviceType.Items[i];
			if ((int)deviceType == li.val)
			{
			   selectedIndex = i;
			   break;
			}
		 }

		 return selectedIndex;
	  }

	  /// <summary>
	  /// Matches the display name ignoring case, e.g. "com3" finds "COM3"; no match falls back to
	  /// index 0.
	  /// </summary>
	  private int DetermineCmbDevicePortIndex(string portName)
	  {
		 int selectedIndex = 0;
		 for (int i = 0; i < this.cmbDevicePort.Items.Count; i++)
		 {
			ListBoxItem li = (ListBoxItem)this.cmbDevicePort.Items[i];
			if (li.name.Equals(portName, StringComparison.InvariantCultureIgnoreCase))
			{
			   selectedIndex = i;
			   break;
			}
		 }

		 return selectedIndex;
	  }

	  /// <summary>
	  /// Refuses to replace an existing device: while _device is set it only shows a message, which
	  /// is why Connect disconnects first.
	  /// </summary>
	  private void CreateAndConnectDevice(DeviceConfig deviceConfig)
	  {
		 if (this._device != null)
		 {
			MessageBox.Show(Properties.Resources.DeviceExisting, Properties.Resources.DeviceErrorDlgCaption, MessageBoxButtons.OK, MessageBoxIcon.Hand);
			return;
		 }

		 if (deviceConfig != null)
		 {
			this._device = DeviceFactory.CreateDevice(deviceConfig);
			// Handlers are attached before BeginInitialize, so power-state changes raised during
			// initialization already update the form.
			this._device.StateChanged += this.Device_StateChanged;
			this._device.ErrorDetected += this.Device_ErrorDetected;

			// Initialization is started and waited for with a limit of 7000, then the device is
			// claimed with a limit of 2000.
			this._device.BeginInitialize();
			this._device.WaitUntilInitialized(7000);
			this._device.Claim(2000);
		 }
	  }

	  /// <summary>
	  /// Tears down in reverse order of creation: release the claim, shut down, detach the
	  /// handlers, dispose, then clear the field so a new device can be created.
	  /// </summary>
	  private void DisconnectAndDestroyDevice()
	  {
		 if (this._device != null)
		 {
			this._device.Release();
			this._device.Shutdown();
			this._device.StateChanged -= this.Device_StateChanged;
			this._device.ErrorDetected -= this.Device_ErrorDetected;
			this._device.Dispose();
			this._device = null;
		 }
	  }

	  /// <summary>
	  /// Disables the whole form and shows a wait cursor for the blocking connect, clearing the old
	  /// device details first.
	  /// </summary>
	  private void buttonConnect_Click(object sender, EventArgs e)
	  {
		 this.Enabled = false;
		 Cursor oldCursor = this.Cursor;
		 this.Cursor = Cursors.WaitCursor;

		 this.textBoxName.Text = string.Empty;
		 this.textBoxSerialNr.Text = string.Empty;
		 this.textBoxVersion.Text = string.Empty;
		 this.textBoxVersionString.Text = string.Empty;

		 this.buttonDownload.Enabled = false;
		 this.buttonStartCleaningCycle.Enabled = false;

		 // Lets the cleared boxes and the cursor repaint before Connect blocks the message loop.
		 Application.DoEvents();

		 try
		 {
			// Builds a fresh configuration from the current type and port selections.
			DeviceType deviceType = (DeviceType)((ListBoxItem)this.cmbDeviceType.SelectedItem).val;
			string portName = ((ListBoxItem)this.cmbDevicePort.SelectedItem).name;
			DeviceConfig deviceConfig = DeviceConfigFactory.CreateDeviceConfig(deviceType, portName);
			this.Connect(deviceConfig);
		 }
		 finally
		 {
			// Cursor and form are restored even when Connect throws; the exception itself still
			// leaves the handler.
			this.Cursor = oldCursor;
			this.Enabled = true;
		 }
	  }

	  [SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic")]
	  private DeviceType GetDeviceType(string deviceName)
	  {
		 // Maps command-line names to device types, ignoring case. Several aliases lead to one
		 // type, e.g. "COx70" and "COx70TX" both give Cox70Tx, and anything unmatched stays
		 // Undefined.
		 DeviceType deviceType = DeviceType.Undefined;
		 if (deviceName.Equals("COx70TDM", StringComparison.OrdinalIgnoreCase))
		 {
			deviceType = DeviceType.Cox70TDM;
		 }
		 else if (deviceName.Equals("COx70", StringComparison.OrdinalIgnoreCase) ||
				  deviceName.Equals("COx70TX", StringComparison.OrdinalIgnoreCase))
		 {
			deviceType = DeviceType.Cox70Tx;
		 }
		 else if (deviceName.Equals("KeyDetector", StringComparison.OrdinalIgnoreCase) ||
				  deviceName.Equals("KeyDetectorDuo", StringComparison.OrdinalIgnoreCase) ||
				  deviceName.Equals("KeyDetector DUO", StringComparison.OrdinalIgnoreCase))
		 {
			deviceType = DeviceType.KeyDetectorDuo;
		 }
		 else if (deviceName.Equals("CoderBasic", StringComparison.OrdinalIgnoreCase))
		 {
			deviceType = DeviceType.CoderBasic;
		 }
		 else if (deviceName.Equals("CoderLight", StringComparison.OrdinalIgnoreCase))
		 {
			deviceType = DeviceType.CoderLight;
		 }
		 else if (deviceName.Equals("CoderUnlimited", StringComparison.OrdinalIgnoreCase))
		 {
			deviceType = DeviceType.CoderUnlimited;
		 }
		 else if (deviceName.Equals("KeyDetector.Gate", StringComparison.OrdinalIgnoreCase))
		 {
			deviceType = DeviceType.KeyDetectorGate;
		 }
		 else if (deviceName.Equals("MobileReader.Gate", StringComparison.OrdinalIgnoreCase))
		 {
			deviceType = DeviceType.MobileReaderGate;
		 }
		 
		 return deviceType;
	  }

	  private void Connect(DeviceConfig deviceConfig)
	  {
		 // Disconnecting comes before the null check, so a null config still tears down any
		 // current device before the exception.
		 this.DisconnectAndDestroyDevice();

		 if (deviceConfig == null)
		 {
			throw new ArgumentNullException("deviceConfig", "Device configuration must be defined!");
		 }
		 else
		 {
			// The config is remembered so the firmware update can rebuild the same device later.
			this._deviceConfig = deviceConfig;
		 }

		 this.CreateAndConnectDevice(deviceConfig);
	  }

	  /// <summary>
	  /// Arguments of any type other than PowerStateChangedEventArgs fall through without effect.
	  /// </summary>
	  private void Device_StateChanged(object sender, StateChangedEventArgs args)
	  {
		 // activity state changes are ignored
		 if (args is ActivityStateChangedEventArgs)
		 {
			return;
		 }

		 // power state changed
		 // -> enable or disable controls
		 // -> update UI with power state
		 // -> read name, serial number and version if device has reported power state ON
		 // -> deactivate download firmware button if device doesn't support firmware update
		 if (args is PowerStateChangedEventArgs)
		 {
			PowerStateChangedEventArgs eventArgs = (PowerStateChangedEventArgs)args;
			PowerState newPowerState = eventArgs.PowerState;

			// The bare power state is shown first. When the device is online it is replaced by a
			// combined text such as "<device state> / Online / <busy state>".
			this.textBoxPowerState.Text = newPowerState.ToString();
			if (newPowerState == PowerState.Online)
			{
			   // Name, versions and serial number are read from the device only when it reports
			   // Online.
			   this.textBoxName.Text = this._device.Name;
			   this.textBoxVersionString.Text = this._device.VersionString;
			   this.textBoxVersion.Text = this._device.Version.ToString();
			   this.textBoxSerialNr.Text = this._device.SerialNumber.ToString();

			   this.textBoxPowerState.Text = this._device.DeviceState.ToString() + " / " +
											 this._device.PowerState.ToString() + " / " +
											 this._device.DeviceBusyState.ToString();

			   this.buttonStartCleaningCycle.Enabled = this._device is ICleanable;
			   this.buttonDownload.Enabled = this._device is IUpdatable;
			}
			else
			{
			   // Leaving Online disables both feature buttons, whatever the device supports.
			   this.buttonStartCleaningCycle.Enabled = false;
			   this.buttonDownload.Enabled = false;
			}
		 }
	  }

	  private void Device_ErrorDetected(object sender, ErrorDetectedEventArgs args)
	  {
		 // The device raises the event on its own threads: the answer is asked on the form's thread.
		 if (this.InvokeRequired)
		 {
			this.Invoke(new EventHandler<ErrorDetectedEventArgs>(this.Device_ErrorDetected), sender, args);
			return;
		 }

		 // The text combines the device's message with the exception's type and message, so
		 // args.Exception must not be null here.
		 string errorDetails = string.Format(Properties.Resources.ShowDeviceErrorDetails, args.Message, args.Exception.GetType(), args.Exception.Message);
		 DialogResult dr = MessageBox.Show(this, errorDetails, Properties.Resources.DeviceErrorDlgCaption, MessageBoxButtons.OK, MessageBoxIcon.Hand);
		 // Invoke waits for this call to finish, so the chosen button is stored on args before the
		 // device's thread continues.
		 args.DialogResult = dr;
	  }

	  /// <summary>
	  /// Lets the user pick a firmware file from a per-device folder. The update then runs either
	  /// through the Cox70Tx script path or through FirmwareUpdateForm, and ShowException reports
	  /// any exception.
	  /// </summary>
	  private void buttonDownload_Click(object sender, EventArgs e)
	  {
		 try
		 {
			using (OpenFileDialog ofd = new System.Windows.Forms.OpenFileDialog())
			{
			   ofd.Title = "Open firmware files for " + this._device.Name;
			   // Starts in the Firmware subfolder of the program folder for the device type, e.g.
			   // "Firmware\COx70" for a Cox70Tx device.
			   ofd.InitialDirectory = Application.StartupPath + "\\" + this.GetFirmwareSubDirectory();
			   // The filter comes from the device when it is updatable, otherwise all files;
			   // FilterIndex 1 selects its first entry.
			   ofd.Filter = this.CreateFirmwareFileNameFilter();
			   ofd.FilterIndex = 1;
			   ofd.RestoreDirectory = false;

			   DialogResult dr = ofd.ShowDialog();
			   if (dr == System.Windows.Forms.DialogResult.OK)
			   {
				  // With no device, one is created from the current selections before the
				  // capability checks.
				  if (this._device == null)
				  {
				     DeviceType deviceType = (DeviceType)((ListBoxItem)this.cmbDeviceType.SelectedItem).val;
				     string portName = ((ListBoxItem)this.cmbDevicePort.SelectedItem).name;
				     DeviceConfig deviceConfig = DeviceConfigFactory.CreateDeviceConfig(deviceType, portName);
				     this.Connect(deviceConfig);
				  }

				  if (this._device is IUpdatable)
				  {
					 // Firmware is refused over a wireless connection, and the handler returns
					 // after the warning.
					 if (((IUpdatable)this._device).IsWirelessConnection())
					 {
						MessageBox.Show(Properties.Resources.FirmwareUpdateWirelessConnection, 
										Properties.Resources.FirmwareUpdateDlgCaption, 
										MessageBoxButtons.OK, 
										MessageBoxIcon.Warning);
						return;
					 }

					 // Cox70Tx devices take the script-based update when the major version is
					 // below 2 or when state or version cannot be read. For example, version 1.5
					 // goes this way, while 2.0 continues to the generic path below.
					 Cox70TxDevice cox70TxDevice = this._device as Cox70TxDevice;
					 if (cox70TxDevice != null)
					 {
						bool updateFirmware = false;
						try
						{
						   PowerState featurePowerState = cox70TxDevice.PowerState;
						   if (cox70TxDevice.Version.Major < 2)
						   {
							  updateFirmware = true;
						   }
						}
						catch
						{
						   updateFirmware = true;
						}

						if (updateFirmware)
						{
						   // The device is torn down first; the stored config is used to rebuild
						   // it after the script.
						   this.DisconnectAndDestroyDevice();

						   Cox70TxConfig cox70TxConfig = this._deviceConfig as Cox70TxConfig;
						   if (cox70TxConfig == null)
						   {
							  MessageBox.Show(Properties.Resources.NoValidPortConfig + " " + this._device.Name + ".", 
											  Properties.Resources.FirmwareUpdateErrorDlgCaption, 
											  MessageBoxButtons.OK, 
											  MessageBoxIcon.Error);
							  return;
						   }

						   // Only the file name is kept here; it is parsed later for the expected
						   // version.
						   string tempFileName = System.IO.Path.GetFileName(ofd.FileName);
						   string newPortName = cox70TxConfig.PortName;
						   string scriptFileName = System.IO.Path.GetTempPath() + "\\\\" + "TorvoZo.COx70Download.bat";

						   // Any previous script is deleted and rewritten with one copy command
						   // that sends the chosen file to the configured port name, followed by
						   // an exit line.
						   if (System.IO.File.Exists(scriptFileName))
						   {
							  System.IO.File.Delete(scriptFileName);
						   }

						   using (System.IO.StreamWriter sw = new System.IO.StreamWriter(scriptFileName))
						   {
							  sw.Write("copy ");
							  sw.Write("\"");
							  sw.Write(System.IO.Path.GetDirectoryName(ofd.FileName));
							  sw.Write("\\");
							  sw.Write(tempFileName);
							  sw.Write("\"");
							  sw.Write(" ");
							  sw.WriteLine(newPortName);
							  sw.WriteLine("exit 47110815");
						   }

						   // Asks the user to power-cycle the coding device; after OK the form's
						   // thread sleeps 3000 ms before the script dialog opens.
						   DialogResult coderNotConnectedResult = MessageBox.Show(Properties.Resources.CodingDevicePowerOffWaitOn, 
																				  Properties.Resources.ResetCodingDeviceDlgCaption, 
																				  MessageBoxButtons.OK, 
																				  MessageBoxIcon.Information);

						   Thread.Sleep(3000);

						   // SpecialFirmwareUpdateForm receives the script path. Whatever its
						   // result, the device is then rebuilt from the same config and its
						   // reported version checked.
						   using (SpecialFirmwareUpdateForm specialFirmwareUpdateForm = new SpecialFirmwareUpdateForm(scriptFileName))
						   {
							  DialogResult specialDialogResult = specialFirmwareUpdateForm.ShowDialog();
							  bool showMessage = false;
							  if (specialDialogResult != System.Windows.Forms.DialogResult.OK)
							  {
								 showMessage = false;
							  }

							  this.CreateAndConnectDevice(cox70TxConfig);
							  try
							  {
								 // Success means the device version equals the one in the file
								 // name. A name that GetVersionFromFileName cannot parse yields
								 // null, which never equals a non-null version, and a failed read
								 // also counts as failure.
								 System.Version version = this._device.Version; 
								 if (version != DeviceMaintenanceForm.GetVersionFromFileName(tempFileName))
								 {
									showMessage = true;
								 }
							  }
							  catch
							  {
							     showMessage = true;
							  }

							  // if firmware update error, it seems that the coder must be reinitialized first
							  if (showMessage)
							  {
							     // On failure the device is rebuilt a second time and the version
							     // boxes are cleared before the error is shown.
							     this.DisconnectAndDestroyDevice();
							     this.CreateAndConnectDevice(cox70TxConfig);
							     this.textBoxVersion.Text = string.Empty;
							     this.textBoxVersionString.Text = string.Empty;
							     MessageBox.Show(Properties.Resources.FirmwareUpdateFailed,
											     Properties.Resources.FirmwareUpdateErrorDlgCaption, 
											     MessageBoxButtons.OK, 
											     MessageBoxIcon.Error);
							  }

							  // The Cox70Tx script path ends here and skips the generic update
							  // below.
							  return;
						   }
						}
					 }
					 
					 // The device decides whether the chosen file suits it; a rejected name only
					 // shows an error.
					 if (!((IUpdatable)this._device).IsFirmwareFileNameCorrect(ofd.FileName))
					 {
						MessageBox.Show(Properties.Resources.InvalidFirmwareForDevice, 
										Properties.Resources.FirmwareUpdateErrorDlgCaption, 
										MessageBoxButtons.OK, 
										MessageBoxIcon.Error);
					 }
					 else
					 {
					    // The update dialog gets the live device and the file. Any result other
					    // than Yes rebuilds the device from the stored config and clears the
					    // version boxes, which the next Online event fills again.
					    using (FirmwareUpdateForm dlg = new FirmwareUpdateForm(this._device, ofd.FileName, null))
					    {
							DialogResult updateDialogResult = dlg.ShowDialog();
							if (updateDialogResult != System.Windows.Forms.DialogResult.Yes)
							{
								this.DisconnectAndDestroyDevice();
								this.textBoxVersion.Text = string.Empty;
								this.textBoxVersionString.Text = string.Empty;
								this.CreateAndConnectDevice(this._deviceConfig);
							}
						 }
					 }
				  }
				  else
				  {
					 MessageBox.Show(this._device.Name + " " + Properties.Resources.IUpdatableNotSupported, 
									 Properties.Resources.FirmwareUpdateErrorDlgCaption, 
									 MessageBoxButtons.OK, 
									 MessageBoxIcon.Information);
				  }
			   }
			}
		 }
		 catch (Exception exc)
		 {
			this.ShowException(exc);
		 }
	  }

	  /// <summary>
	  /// The button is disabled while StartCleaningCycle runs, and its earlier enabled state is
	  /// restored afterwards, even when the call throws.
	  /// </summary>
	  private void buttonStartCleaningCycle_Click(object sender, EventArgs e)
	  {
		 bool oldEnabled = this.buttonStartCleaningCycle.Enabled;
		 try
		 {
			ICleanable testDevice = this._device as ICleanable;
			if (testDevice != null)
			{
			   // The user must confirm feeding the cleaning card; Cancel leaves the device
			   // untouched.
			   DialogResult diaRes = MessageBox.Show(this, Properties.Resources.FeedCleaningCard, 
													 Properties.Resources.CleaningCycleDlgCaption, 
													 MessageBoxButtons.OKCancel, 
													 MessageBoxIcon.Information);
			   if (diaRes == System.Windows.Forms.DialogResult.OK)
			   {
				  this.buttonStartCleaningCycle.Enabled = false;
				  testDevice.StartCleaningCycle();
			   }
			}
			else
			{
			   MessageBox.Show(this._device.Name + " " + Properties.Resources.ICleanableNotSupported,
							   Properties.Resources.DeviceErrorDlgCaption,
							   MessageBoxButtons.OK,
							   MessageBoxIcon.Information);
			}
		 }
		 catch (Exception exc)
		 {
			this.ShowException(exc);
		 }
		 finally
		 {
			this.buttonStartCleaningCycle.Enabled = oldEnabled;
		 }
	  }

	  private void buttonReset_Click(object sender, EventArgs e)
	  {
		 try
		 {
			// After confirmation, resets the stored device user settings through DeviceHelper; no
			// connected device is involved.
			DialogResult dialogResult = MessageBox.Show(Properties.Resources.ResetCodingDeviceQuestion,
														Properties.Resources.ResetCodingDeviceDlgCaption,
														MessageBoxButtons.OKCancel,
														MessageBoxIcon.Information);
			if (dialogResult == System.Windows.Forms.DialogResult.OK)
			{
			   DeviceHelper.ResetDeviceUserSettings();
			}
		 }
		 catch (Exception exc)
		 {
			this.ShowException(exc);
		 }
	  }

	  [SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic")]
	  private void ShowException(Exception exc)
	  {
		 // Shows the exception's type, source and message; the click handlers use this as their
		 // catch-all report.
		 string exceptionDetails = string.Format(Properties.Resources.ShowExceptionDetails, exc.GetType(), exc.Source, exc.Message);
		 MessageBox.Show(exceptionDetails, Properties.Resources.ExceptionDlgCaption, MessageBoxButtons.OK, MessageBoxIcon.Hand);
	  }

	  /// <summary>
	  /// Builds "Firmware\&lt;name&gt;" from the exact runtime type of the device. A subclass of a
	  /// listed type falls to the "." case, giving "Firmware\.", which resolves to the Firmware
	  /// folder itself.
	  /// </summary>
	  private string GetFirmwareSubDirectory()
	  {
		 if (this._device == null)
		 {
			throw new InvalidOperationException("device must be defined");
		 }

		 System.Text.StringBuilder sb = new System.Text.StringBuilder();
		 sb.Append("Firmware");
		 sb.Append("\\");

		 Type t = this._device.GetType();
		 if (t == typeof(Cox70TxDevice))
		 {
			sb.Append("COx70");
		 }
		 else if (t == typeof(Co460Device))
		 {
			sb.Append("CO460");
		 }
		 else if (t == typeof(Cox70TDMDevice))
		 {
			sb.Append("Opos");
		 }
		 else if (t == typeof(KeyDetectorDuoDevice))
		 {
			sb.Append("KDDuo");
		 }
		 else if (t == typeof(CoderLightDevice))
		 {
			sb.Append("CoderLight");
		 }
		 else
		 {
			sb.Append(".");
		 }

		 return sb.ToString();
	  }

	  private string CreateFirmwareFileNameFilter()
	  {
		 if (this._device == null)
		 {
			throw new InvalidOperationException("device must be defined");
		 }

		 // Without an updatable device, the picker shows all files.
		 string fileNameFilter = "All files (*.*)|*.*";
		 IUpdatable updatableDevice = this._device as IUpdatable;
		 if (updatableDevice != null)
		 {
			FileFilterCollection ffc = updatableDevice.CreateFirmwareFileNameFilter();
			fileNameFilter = ffc.ToString();
		 }

		 return fileNameFilter;
	  }

	  /// <summary>
	  /// Parses names shaped TXmmnnpp.x70. For example, "TX020103.x70" has its dot at index 8,
	  /// prefix "TX" and extension "x70", and yields 2.1.3. A missing dot, a dot before index 7,
	  /// another prefix or another extension give null, and non-digits make int.Parse throw.
	  /// </summary>
	  private static Version GetVersionFromFileName(string fileName)
	  {
		 int startIndex = 2;
		 int dotIndex = fileName.IndexOf('.', startIndex);
		 if (dotIndex == -1)
		 {
		    return null;
		 }

		 if (dotIndex < 7)
		 {
		    return null;
		 }

		 string compareDeviceName = fileName.Substring(0, 2);
		 if (string.Compare(compareDeviceName, "TX", StringComparison.OrdinalIgnoreCase) != 0)
		 {
		    return null;
		 }

		 string compareFileYpe = fileName.Substring(dotIndex + 1);
		 if (string.Compare(compareFileYpe, "x70", StringComparison.OrdinalIgnoreCase) != 0)
		 {
		    return null;
		 }

		 string sMajor = fileName.Substring(startIndex, 2);
		 string sMinor = fileName.Substring(startIndex + 2, 2);
		 string sPatch = fileName.Substring(startIndex + 4, 2);

		 Version version = new Version(int.Parse(sMajor, System.Globalization.CultureInfo.InvariantCulture),
									   int.Parse(sMinor, System.Globalization.CultureInfo.InvariantCulture),
									   int.Parse(sPatch, System.Globalization.CultureInfo.InvariantCulture));
		 return version;
	  }

	  private void buttonClose_Click(object sender, EventArgs e)
	  {
		 // Close raises FormClosed, where the device is torn down.
		 this.Close();
	  }

	  private void DeviceMaintenanceForm_FormClosed(object sender, FormClosedEventArgs e)
	  {
		 // Closing by any route releases and disposes the device.
		 this.DisconnectAndDestroyDevice();
	  }
   }
}
