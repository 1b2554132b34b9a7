/*
 * Two serializable views for issuing media: one holds the feed positions, the other print and
 * erase intensities. Each defaults its id to a new GUID string and its string representation to
 * empty.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Summary description for IssuingMediaConfigurationView.
    /// </summary>
    [Serializable]
    public class IssuingMediaConfigurationView : BaseView
    {
        #region constructors

        public IssuingMediaConfigurationView()
            : this(Guid.NewGuid().ToString(), String.Empty)
        {
        }

        public IssuingMediaConfigurationView(string id, string stringRepresentation)
        {
            this.Id = id;
            this.StringRepresentation = stringRepresentation;

        }

        #endregion

        #region public properties

        public FeedPositionEnum FeedPositions { get; set; }

        #endregion
    }

    /// <summary>
    /// A separate type whose only base is BaseView, so print settings are carried independently of
    /// feed positions.
    /// </summary>
    [Serializable]
    public class IssuingMediaPrintConfigurationView : BaseView
    {
        #region constructors

        public IssuingMediaPrintConfigurationView()
            : this(Guid.NewGuid().ToString(), String.Empty)
        {
        }

        public IssuingMediaPrintConfigurationView(string id, string stringRepresentation)
        {
            this.Id = id;
            this.StringRepresentation = stringRepresentation;
        }

        #endregion

        #region public properties

        /// <summary>
        /// Both intensities start at zero because no constructor sets them, and no range is
        /// enforced here.
        /// </summary>
        public int PrintIntensity { get; set; }
        public int EraseIntensity { get; set; }

        #endregion
    }
}
