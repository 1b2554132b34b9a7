/*
 * Event data for value-change notifications, carrying no values itself.
 */
using System;

namespace Torvozo.PresentationLayer
{
	public class ValueChangedEventArgs : EventArgs
	{
		public ValueChangedEventArgs()
		{
		}

		public static ValueChangedEventArgs Empty
		{
			get;
			private set;
		}
	}
}
