/*
 * Serializable holder of three type strings for a device, whose property setters reject null so
 * values set through them stay non-null; each field starts as an empty string.
 */
using System;

namespace TorvoZo.Devices
{
    [Serializable]
    public class DeviceTypeInformation
    {        
        private string _type = string.Empty;

        public string Type
        {
            get { return _type; }
            set
            {
                // A null value throws; an empty string is accepted.
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                _type = value;
            }
        }

        private string _subType = string.Empty;

        public string SubType
        {
            get { return _subType; }
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                _subType = value;
            }
        }

        private string _ski370EquivalentType = string.Empty;

        public string Ski370EquivalentType
        {
            get { return _ski370EquivalentType; }
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                _ski370EquivalentType = value;
            }
        }

        public DeviceTypeInformation()
        {
        }

        /// <summary>
        /// Takes the three values in the same order that ToString prints them.
        /// </summary>
        public DeviceTypeInformation(string type, string subType, string ski370EquivalentType)
        {
            _type = type;
            _subType = subType;
            _ski370EquivalentType = ski370EquivalentType;
        }

        public override string ToString()
        {
            // Joins the three values with slashes: type "A", subtype "B" and equivalent "C" give
            // DeviceTypeInformation {A / B / C}, and an empty value leaves a gap between the
            // slashes.
            return "DeviceTypeInformation {" + _type + " / " + _subType + " / " + _ski370EquivalentType + "}";
        }
    }
}
