/*
 * Serializable holder for one IssuingAutomaticModeEnum setting, which is AutomaticEndOfOperation
 * when built with no argument and stays settable afterwards.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class IssuingPreferenceView : BaseView
    {
        public IssuingPreferenceView()
            : this(IssuingAutomaticModeEnum.AutomaticEndOfOperation)
        {
        }

        public IssuingPreferenceView(IssuingAutomaticModeEnum issuingAutomaticMode)
        {
            IssuingAutomaticMode = issuingAutomaticMode;
        }

        public IssuingAutomaticModeEnum IssuingAutomaticMode { get; set; }
    }
}
