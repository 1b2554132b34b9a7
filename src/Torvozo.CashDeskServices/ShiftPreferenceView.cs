/*
 * Serializable shift setting holding one flag for whether turnover is displayed; the parameterless
 * constructor leaves it false.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	[Serializable]
    public class ShiftPreferenceView : BaseView
    {
        public ShiftPreferenceView() : this(false)
        {
        }

        public ShiftPreferenceView(bool displayTurnover)
        {
            DisplayTurnover = displayTurnover;
        }

        public bool DisplayTurnover
        {
            get; set;
        }
    }
}
