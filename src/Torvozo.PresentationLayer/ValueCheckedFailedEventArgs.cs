/*
 * Event data with no payload, raised with a control manager's ValueCheckedFailed event.
 */
using System;


namespace Torvozo.PresentationLayer
{
    public class ValueCheckedFailedEventArgs:EventArgs
    {
        static public new ValueCheckedFailedEventArgs Empty { get; private set; }

	    public ValueCheckedFailedEventArgs()
		{
		}
    }
}
