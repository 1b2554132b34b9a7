using System;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;
using TorvoZo.Diagnostics;
using TorvoZo.Common;
using TorvoZo.Common.Identifications;
using TorvoZo.Communications;

namespace TorvoZo.Devices {
    // ==============================================================================================
    #region >>>>> class SerialNumberInputDevice <<<<<<

    /// <summary>
    /// Represents a serial number input mask for entering serial number data for data carriers.
    /// </summary>
    public class SerialNumberInputDevice : CoderSimulatorDevice {
        #region>>>>> private fields <<<<<<<

        /// <summary>
        /// Reference to the underlying serial number simulator input form.
        /// </summary>
        private Form _dataInputForm;

        #endregion

        #region >>>>>>> constructors / destructor <<<<<<<<<<<

        /// <summary>
        /// Instantiates the serial number simulator device.
        /// </summary>
        public SerialNumberInputDevice()
            : base()
        {
            // Every constructor switches both base options off. Keep the two constructors in step
            // when another setting is added.
            UseRandomizer = false;
            ReadRecentlyWrittenDataCarrier = false;
        }

        /// <summary>
        /// Creates a new instance of type <c>SerialNumberInputDevice</c>.
        /// </summary>
        /// <param name="config">A valid instance of type <c>ManualSerialNumberInputDeviceConfig</c> os derived type to configure the device.</param>
        public SerialNumberInputDevice(ManualSerialNumberInputDeviceConfig config)
            : base(config)
        {
            UseRandomizer = false;
            ReadRecentlyWrittenDataCarrier = false;
        }

        #endregion

        #region >>>>> public methods <<<<<<<<<<<<

        /// <summary>
        /// Create default configuration for an serial number simulator device.
        /// </summary>
        /// <returns>Default configuration instance.</returns>
        protected override DeviceConfig CreateDefaultConfig()
        {
            return new ManualSerialNumberInputDeviceConfig();
        }

        /// <summary>
        /// Instantiate service object, needed to initialize the underlying hardware.
        /// </summary>
        /// <param name="primaryComm">Communication object used to communicate with device hardware.</param>
        /// <param name="secondaryComm">Secondary communication object if any or null if not used.</param>
        /// <returns>Instance of created device service object.</returns>
        public override DeviceSO CreateServiceObject(Communication primaryComm, Communication secondaryComm)
        {
            // Only the primary communication is passed on. secondaryComm is ignored, and the coder
            // simulator service object serves this device unchanged.
            return new CoderSimulatorDeviceSO(primaryComm);
        }

        /// <summary>
        /// Asynchronous <c>Initialize</c> version, starts asynchronous initialization.
        /// </summary>
        /// <param name="deviceInitOptions">Submit options used to initialize the device/service object</param>
        /// <param name="finishedCallback">If not null will receive first.</param>
        /// <returns>Status of async operation.</returns>
        public override IAsyncResult BeginInitialize(DeviceInitializeOptions deviceInitOptions, AsyncCallback finishedCallback)
        {
            // The cast requires Configuration to be a ManualSerialNumberInputDeviceConfig or a
            // derived type; any other type throws InvalidCastException. A form supplied through
            // DialogForm is used first, and a default form is created only when DialogForm is
            // null. The form is only created here and is not shown until a read is made.
            _dataInputForm = ((ManualSerialNumberInputDeviceConfig)Configuration).DialogForm;
            if (_dataInputForm == null) {
                _dataInputForm = new SerialNumberInputDeviceForm(this);
                // see further ShowDialog() call in ReadDataCarrierImpl() helper, because showing dialog (modal) will stop flow here
            }

            // now notify base
            return base.BeginInitialize(deviceInitOptions, finishedCallback);
        }

        /// <summary>
        /// Initializes the device for use.
        /// </summary>
        public override void Initialize(DeviceInitializeOptions deviceInitOptions)
        {
            // This is the same form setup as in BeginInitialize. Both paths must leave
            // _dataInputForm set before the first read, because ReadDataCarrierImpl uses it
            // directly.
            _dataInputForm = ((ManualSerialNumberInputDeviceConfig)Configuration).DialogForm;
            if (_dataInputForm == null) {
                _dataInputForm = new SerialNumberInputDeviceForm(this);
                // see further ShowDialog() call in ReadDataCarrierImpl() helper, because showing dialog (modal) will stop flow here
            }
            base.Initialize(deviceInitOptions);
        }

        /// <summary>
        /// Shutdown the device.
        /// </summary>
        public override void Shutdown()
        {
            // The base device is shut down before the form goes away. The form is disposed even
            // when it came from the configuration's DialogForm. Setting the field to null makes a
            // repeated Shutdown skip this block.
            base.Shutdown();

            if (_dataInputForm != null) {
                _dataInputForm.Hide();
                _dataInputForm.Dispose();
                _dataInputForm = null;
            }
        }

        #endregion

        #region >>>>> private/protected methods <<<<<<

        /// <summary>
        /// Reads a data carrier.
        /// </summary>
        /// <param name="readParams">User parameters to fine control read operation.</param>
        /// <returns>Data carrier instance depending on read params or null.</returns>
        /// <remarks>Works exactely as <see cref="IDataCarrierReader.ReadDataCarrier"/> but relies on the announce that parameters has
        /// already been checked.</remarks>
        /// <seealso cref="IDataCarrierReader"/>
        protected override TorvoZo.DataCarriers.DataCarrier ReadDataCarrierImpl(DataCarrierReadParams readParams) {
            DataCarriers.DataCarrier dataCarrier = null;
            // Cleared first so that a cancelled or rejected read never leaves the previous carrier
            // here.
            RecentlyReadDataCarrier = null;
            // now show dialog
            var krh = _dataInputForm as ISerialNumberInputUIProvider;
            // The form must implement ISerialNumberInputUIProvider. Input is cleared once per read
            // and not between retries in the loop below.
            krh.ClearInputData();
            var ski = SerialNumberInputError.None;
            do {
                // TopMost keeps the modal dialog above other windows while the operator types, and
                // it is reset once the dialog closes. ShowDialog hides the form rather than
                // disposing it, so the same instance can be shown again on every pass.
                _dataInputForm.TopMost = true;
                var result = _dataInputForm.ShowDialog();
                _dataInputForm.TopMost = false;

                // Any result other than OK or Cancel leaves ski unchanged. On the first pass that
                // ends the loop and null is returned; after a rejected entry the dialog is shown
                // again.
                if (result == DialogResult.OK) {
                    // valid serial number?
                    ski = VerifyAndSetData(krh.GetChipId(), krh.GetSerialNumber(), krh.GetLuhn());
                    if (ski == SerialNumberInputError.None) {
                        // alles ok, read successfull, this will end the loop
                        // now we have to build a valid data carrier instance
                        var newChipId = uint.Parse(krh.GetChipId());
                        var newSn = ulong.Parse(krh.GetSerialNumber());
                        var newLuhn = uint.Parse(krh.GetLuhn());
                        dataCarrier = new DataCarriers.DataCarrier(IdentificationHelper.CreateDataCarrierDescriptor(newChipId, newSn, newLuhn));
                        // store this one
                        RecentlyReadDataCarrier = dataCarrier;
                    }
                    else {
                        // something wrong, show an error messag
                        krh.ShowErrorMessage(ski);
                        // and enter data in dialog again -> while loop restarts
                    }
                }
                else if (result == DialogResult.Cancel) {
                    // Cancel leaves the loop by exception, so a cancelled read never returns a
                    // carrier.
                    throw new DeviceException(DeviceErrorCode.AbortedByUser);
                }
            } while (ski != SerialNumberInputError.None);

            // now return data carrier
            return dataCarrier;
        }

        /// <summary>
        /// Checks the input data against restrictions and sets the values if everything is ok.
        /// </summary>
        /// <param name="chipId"></param>
        /// <param name="serialNumber"></param>
        /// <param name="luhnNumber"></param>
        /// <returns><c>SerialNumberInputError.None</c> if all values are valid and have been set to the properties.</returns>
        private SerialNumberInputError VerifyAndSetData(string chipId, string serialNumber, string luhnNumber) {
            // first check for empty fields
            if (String.IsNullOrEmpty(chipId) || String.IsNullOrEmpty(serialNumber) || String.IsNullOrEmpty(luhnNumber)) {
                // An empty field is reported as MissingData before any parsing, so nothing is
                // stored.
                return SerialNumberInputError.MissingData;
            }

            // then check range limitations and Luhn
            uint newChipId;
            // A chip ID that does not parse as a uint, for example one above 4294967295, is
            // reported as SerialNumberRangeExceeded.
            if (UInt32.TryParse(chipId, out newChipId)) {
                FixChipId = newChipId;
            }
            else {
                return SerialNumberInputError.SerialNumberRangeExceeded;
            }

            ulong newSerialNumber;
            // The length test counts raw characters, so "0001234" passes even though its value is
            // 1234. Shorter input is InvalidSerialNumber. FixSerialNumber receives the text of the
            // parsed value, which is "1234" in that case.
            if (serialNumber.Length >= 7) {
                if (UInt64.TryParse(serialNumber, out newSerialNumber)) {
                    FixSerialNumber = newSerialNumber.ToString();
                }
                else {
                    return SerialNumberInputError.SerialNumberRangeExceeded;
                }
            }
            else {
                return SerialNumberInputError.InvalidSerialNumber;
            }

            uint newLuhn;
            // The check digit must equal the value CalculateLuhnNumber derives from the parsed
            // chip ID and serial number. A check digit that does not parse as a uint is reported
            // as SerialNumberRangeExceeded.
            if (UInt32.TryParse(luhnNumber, out newLuhn)) {
                // now check serial number and Luhn..
                var luhn = IdentificationHelper.CalculateLuhnNumber(newChipId, newSerialNumber);
                if (luhn != newLuhn) { return SerialNumberInputError.WrongLuhn; }
            }
            else {
                return SerialNumberInputError.SerialNumberRangeExceeded;
            }
            return SerialNumberInputError.None;
        }

        #endregion

        #region >>>>>>> dispose <<<<<<<<<<<<<<

        /// <summary>
        /// Called by <see cref="Dispose()"/> to release resources.
        /// </summary>
        /// <param name="disposing">false if no unmanaged and managed resou</param>
        protected override void Dispose(bool disposing)
        {
            try {
                if (!Disposed) {
                }
            }
            finally {
                base.Dispose(disposing);
            }
        }

        #endregion

    }

    #endregion

}
