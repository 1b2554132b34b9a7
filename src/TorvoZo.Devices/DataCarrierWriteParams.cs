namespace TorvoZo.Devices
{
    using System;
    using System.Text;

    /// <summary>
    /// write parameters for data carriers.
    /// if a property has no value, then the as configured value is used.
    /// </summary>
    [Serializable]
    public class DataCarrierWriteParams : ProductionParamsBase
    {
        private Boolean _eject = false;
        /// <summary>
        /// Null means the configured value applies, and ToString prints "(as configured)" for it.
        /// Eject is not nullable and defaults to false.
        /// </summary>
        private MagneticOption? _magneticWriteOption = default(MagneticOption?); // nullable!
        private Boolean? _verify = default(Boolean?); // nullable!

        public DataCarrierWriteParams()
        {}

        /// <summary>
        /// magnetic write option
        /// </summary>
        public MagneticOption? MagneticWriteOption
        {
            get { return _magneticWriteOption; }
            set { _magneticWriteOption = value; }
        }

        /// <summary>
        /// verifies the carrier after writing.
        /// </summary>
        public Boolean? Verify
        {
            get { return _verify; }
            set { _verify = value; }
        }

        /// <summary>
        /// ejects the ticket after "Produce"
        /// </summary>
        public Boolean Eject
        {
            get { return _eject; }
            set { _eject = value; }
        }

        /// <summary>
        /// Produces a single line ending in "} ", for example "DataCarrierWriteParams
        /// {MagneticOption=(as configured), Verify=True, Eject=False} ".
        /// </summary>
        public override string ToString()
        {
            StringBuilder result = new StringBuilder();
            result.Append("DataCarrierWriteParams {");
            result.Append("MagneticOption=");
            if (_magneticWriteOption.HasValue)
                result.Append(_magneticWriteOption.ToString());
            else
                result.Append("(as configured)");

            result.Append(", Verify=");
            if (_verify.HasValue)
                result.Append(_verify.ToString());
            else
                result.Append("(as configured)");

            result.Append(", Eject=");
            result.Append(_eject.ToString());
            result.Append("} ");
            return result.ToString();
        }
    }
}
