using System;

namespace Torvozo.PresentationLayer
{
	/// <summary>
	/// Manager of a check box capture; its value is a bool.
	/// </summary>
	public class BooleanControlManager : BaseControlManager, IBooleanControlManager
	{
		public BooleanControlManager()
			: this(null, null, false, false, null)
		{
		}

		public BooleanControlManager(string text, object value, bool allowUpdate, bool useTouchScreenExtension, string sourceId)
			: base(text, value, allowUpdate, useTouchScreenExtension, sourceId)
		{
		}
	}
}
