using System;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Identifies the state when the objects passed to your event handler are valid. When a transaction finishes the event signals the state Finished.
	/// </summary>
	public class DataCarrierWriteEventArgs : EventArgs
	{
		public enum WriteState
			{
			Starting   = 0,
			Printing   = 1,
			Finished   = 2
			}

		/// <summary>
		/// The fields are readonly, so handlers cannot change the arguments seen by later handlers.
		/// </summary>
		private readonly DateTime    time;
		private readonly WriteState  state;
		private readonly IDataCarrierWriter writer;
		private readonly DataCarrier dataCarrier;

		#region class-management
		/// <summary>
		/// Writer and data carrier are not checked for null.
		/// </summary>
		public DataCarrierWriteEventArgs(IDataCarrierWriter writer, DataCarrier dataCarrier, WriteState state)
		{
			// This is local time at construction, not when handlers run; use the other constructor
			// to carry an earlier timestamp.
			time           = DateTime.Now;
			this.writer    = writer;
			this.dataCarrier   = dataCarrier;
			this.state     = state;
		}

		/// <summary>
		/// Use this constructor to create a DataCarrierWriteEventArgs object with an explicit time.
		/// </summary>
		/// <param name="writer">The writer which writes the data carrier.</param>
		/// <param name="dataCarrier">The data carrier being written.</param>
		/// <param name="state">The state of the write operation.</param>
		/// <param name="time">The time of the event.</param>
		public DataCarrierWriteEventArgs(IDataCarrierWriter writer, DataCarrier dataCarrier, WriteState state, DateTime time)
		{
			// The time is taken as given, with no conversion between local and UTC.
			this.time       = time;
			this.writer     = writer;
			this.dataCarrier    = dataCarrier;
			this.state      = state;
		}
		#endregion

		#region properties
		/// <summary>
		/// This is the time when event was raised.
		/// </summary>
		public DateTime Time
		{
			get { return time; }
		}
	
		/// <summary>
		/// This property indicates the transaction state of ticket.
		/// </summary>
		public WriteState State
		{
			get { return state; }
		}

		public IDataCarrierWriter Writer
		{
			get { return writer; }
		}

		public DataCarrier DataCarrier
		{
			get { return dataCarrier; }
		}

		#endregion
	}
}
