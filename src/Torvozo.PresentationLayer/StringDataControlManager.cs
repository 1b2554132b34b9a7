using System;

namespace Torvozo.PresentationLayer
{
	/// <summary>
	/// Data manager of a string; the length limit is fixed at construction (0: none).
	/// </summary>
	public class StringDataControlManager : DataControlManager, IStringDataControlManager
	{
		private int _maxLength;

		public StringDataControlManager()
			: this(string.Empty, null, false, false, 0)
		{
		}

		public StringDataControlManager(string name, object value, bool modified, bool useTouchScreenExtension, int maxLength)
			: base(name, value, modified, useTouchScreenExtension)
		{
			_maxLength = maxLength;
		}

		public virtual int MaxLength
		{
			get
			{
				if (Disposed) throw new ObjectDisposedException(GetType().Name);
				return _maxLength;
			}
		}

		private bool Disposed { get; set; }

		protected override void Dispose(bool disposing)
		{
			if (!Disposed)
			{
				Disposed = true;
			}
			base.Dispose(disposing);
		}
	}
}
