using System;
using System.Xml.Serialization;

namespace TorvoZo.Devices
{
  /// <summary>
  /// Ticket feed parameters
  /// </summary>
  /// 
  [Serializable]
  public class TicketFeedParams : ProductionParamsBase
  {
    private FeedOptions _feedOptions;

    #region Initialization / Disposal
    private TicketPosition _feedPosition = TicketPosition.Manual;
    /// <summary>
    /// Constructor
    /// </summary>
    public TicketFeedParams()
    { }

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="feedPosition">feed position of ticket</param>
    public TicketFeedParams(TicketPosition feedPosition)
    {
      _feedPosition = feedPosition;
    }

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="feedPosition">feed position of ticket</param>
    /// <param name="transportOptions">transport options</param>
    public TicketFeedParams(TicketPosition feedPosition, FeedOptions transportOptions)
    {
      _feedPosition = feedPosition;
      _feedOptions = transportOptions;
    }
    #endregion

    #region Properties

    /// <summary>
    /// Feed position to feed the ticket to
    /// </summary>
    public TicketPosition FeedPosition
    {
      get { return _feedPosition; }
      set { _feedPosition = value; }
    }

    /// <summary>
    /// Options for the transport moving the ticket
    /// </summary>
    [Obsolete("use property 'FeedOptions' instead!")]
    public FeedOptions TransportOptions
    {
      // Shares its field with FeedOptions; setting either one changes both.
      get { return _feedOptions; }
      set { _feedOptions = value; }
    }

    /// <summary>
    /// Options for the transport moving the ticket
    /// </summary>
    public FeedOptions FeedOptions
    {
      get { return _feedOptions; }
      set { _feedOptions = value; }
    }

    private int? _feedTimeout = null;
    /// <summary>
    /// Operation timeout in seconds. 
    /// </summary>
    /// <remarks>is used to override current timeout value in device.</remarks>
    public int? FeedTimeout
    {
      get { return _feedTimeout; }
      set
      {
        // For a null value the comparison is false, so null is accepted and means the device keeps
        // its current timeout.
        if ((value < 0) && (value.HasValue))
        { throw new ArgumentException("timeout value must not be less than null", "value"); }
        _feedTimeout = value;
      }
    }
    #endregion

    #region ToString implementation
    /// <summary>
    /// Return a string that represents the current object.
    /// </summary>
    /// <returns>
    /// A string that represents the current object.
    /// </returns>
    /// <filterpriority>2</filterpriority>
    public override string ToString()
    {
      System.Text.StringBuilder str = new System.Text.StringBuilder();
      str.Append("TicketFeedParams {");
      str.Append("FeedPosition=");
      str.Append(_feedPosition.ToString());
      str.Append(", FeedOptions=(");
      str.Append(_feedOptions.ToString());
      str.Append(")");
      // The timeout is shown only when it is set.
      if (_feedTimeout != null)
      {
        str.Append(", Timeout=");
        if (_feedTimeout != null)
        {
          str.Append(_feedTimeout.ToString());
        }
        else
        {
          str.Append("(as configured)");
        }
      }
      str.Append("} ");

      return str.ToString();
    }
    #endregion
  }

}
