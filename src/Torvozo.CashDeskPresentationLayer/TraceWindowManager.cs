namespace Torvozo.CashDeskPresentationLayer
{
	using System;
	using Torvozo.PresentationLayer;
	using TorvoZo.Windows.Forms;

	/// <summary>
	/// Provides the Trace window with its data.
	/// </summary>
	public class TraceWindowManager : SecondaryWindowManager, ITraceWindowManager
	{		
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="TraceWindowManager"/> class.
		/// </summary>
		public TraceWindowManager() : base()
		{
			Size = PresentationLayerHelper.cSecondaryWindowBigSize;
			// Uses ValidationLayoutEnum.None for this window.
			ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.None;
		}

		#endregion

		#region ITraceWindowManager Members

		/// <summary>
		/// Gets the file path.
		/// </summary>
		/// <value>The file path.</value>
		public virtual string FilePath
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				// An empty path makes FormTrace show nothing; overrides supply the real file.
				return string.Empty;
			}
		}

		/// <summary>
		/// Sends the trace by mail.
		/// </summary>
		public virtual void SendTraceByMail()
		{
			// Beyond the disposed check this does nothing; overrides supply the behavior.
			if (Disposed)
			{
				throw new ObjectDisposedException(GetType().Name);
			}
		}

		/// <summary>
		/// Clears the trace data.
		/// </summary>
		public virtual void ClearTraceData()
		{
			// Beyond the disposed check this does nothing; overrides supply the behavior.
			if (Disposed)
			{
				throw new ObjectDisposedException(GetType().Name);
			}
		}

		#endregion
	}
}
