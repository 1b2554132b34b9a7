/*
 * Serializable holder for an issuing device's serial number and version string, exposed as public
 * fields that stay null until a caller sets them.
 */
using System;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Summary description for IssuingDeviceInformationView.
    /// </summary>
    [Serializable]
    public class IssuingDeviceInformationView
    {
        #region constructors
        public IssuingDeviceInformationView()
        {
        }
        #endregion

        #region public fields & properties

        public string SerialNumber;
        public string VersionString;

        #endregion

    }
}
