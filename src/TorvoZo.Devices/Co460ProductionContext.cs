/*
 * Holds the state of one Co460 production run. It keeps the parameter objects for production,
 * feed, write, print and erase, along with runtime flags for covered production, the start
 * command, print overwrite and the feed sensors. It also tracks the current and destination
 * transport positions. Every constructor that takes arguments rejects a null printParams, and the
 * PrintParams setter enforces the same rule. CurrentPosition and Destination return a value that
 * was set explicitly; while that value is Unknown, they derive one from the feed or production
 * parameters through Co460DeviceSO.
 */
namespace TorvoZo.Devices
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using TorvoZo.DataCarriers;

    using Trace = TorvoZo.Diagnostics.Trace;

    /// <summary>
    /// internal use only
    /// While the "CoveredProduction" is in the standard ProductionParams class, the Co460 needs more parameters.
    /// It is faster to give it to the ProductionContext.
    /// </summary>
    internal class Co460ProductionContext
    {
        /// <summary>
        /// Only the last constructor sets this. Otherwise it stays null, and Destination then falls
        /// back to FrontTray instead of the configured eject position.
        /// </summary>
        private Co460Config _config = null;
        private ProductionParams _prodParams = null;
        private TicketFeedParams _feedParams = null;
        private DataCarrierWriteParams _writeParams = null;
        private TicketEraseParams _eraseParams = null;
        private TicketStripe _ticketStripe = null;
        /// <summary>
        /// Starts as a fresh instance, so that PrintParams is not null even after the parameterless
        /// constructor.
        /// </summary>
        private TicketPrintParams _printParams = new TicketPrintParams();
        private Boolean _printOverwrite = false; // racing only - next feedParams overwrites prev.
        private Co460.SensorFlags _sensors = default(Co460.SensorFlags); // feed sensors
        /// <summary>
        /// Backs the CoveredProduction property; the obsolete constructor fills it from its
        /// coveredProduction argument.
        /// </summary>
        private Boolean _productionRunning = false; // start PRODUCE does a feed into read position
        private Boolean _startCommandDone = false;  // for moving half way in
        /// <summary>
        /// Unknown marks "not set explicitly", which makes the getters below derive a position
        /// instead.
        /// </summary>
        private Co460.TransportPosition _co460CurrentPos = Co460.TransportPosition.Unknown;
        private Co460.TransportPosition _co460DestinationPos = Co460.TransportPosition.Unknown;

        internal Co460ProductionContext()
        {}
        /// <obsolete>
        /// do NOT use for new development
        /// </obsolete>
        [Obsolete("do not use any more!")]
        internal Co460ProductionContext(bool coveredProduction, TicketFeedParams feedParams, DataCarrierWriteParams writeParams, TicketPrintParams printParams)
        {
            if (printParams == null)
                throw new ArgumentNullException("printParams", "internal error - Co460ProductionContext no printParams");
            // This constructor leaves _prodParams, _eraseParams and _config null, so Destination
            // keeps resolving from TicketPosition.Internal until ProdParams is assigned.
            _productionRunning = coveredProduction;
            _feedParams = feedParams;
            _writeParams = writeParams;
            _printParams = printParams;
        }

        /// <summary>
        /// Takes no Co460Config, so an ejecting Destination uses the FrontTray default unless the
        /// production parameters name an eject position.
        /// </summary>
        internal Co460ProductionContext(ProductionParams prodParams, TicketFeedParams feedParams, DataCarrierWriteParams writeParams, TicketPrintParams printParams, TicketEraseParams eraseParams)
        {
            if (printParams == null)
                throw new ArgumentNullException("printParams", "internal error - Co460ProductionContext no printParams");
            _prodParams = prodParams;
            _feedParams = feedParams;
            _writeParams = writeParams;
            _printParams = printParams;
            _eraseParams = eraseParams;
        }

        internal Co460ProductionContext(Co460Config config, ProductionParams prodParams, TicketFeedParams feedParams, DataCarrierWriteParams writeParams,
                TicketPrintParams printParams, TicketEraseParams eraseParams)
        {
            if (printParams == null)
                throw new ArgumentNullException("printParams", "internal error - Co460ProductionContext no printParams");
            _config = config;
            _prodParams = prodParams;
            _feedParams = feedParams;
            _writeParams = writeParams;
            _printParams = printParams;
            _eraseParams = eraseParams;
        }

        public ProductionParams ProdParams
        {
            get { return _prodParams; }
            set { _prodParams = value; }
        }

        public TicketFeedParams FeedParams
        {
            get { return _feedParams; }
            set { _feedParams = value; }
        }

        public DataCarrierWriteParams WriteParams
        {
            get { return _writeParams; }
            set { _writeParams = value; }
        }

        public TicketEraseParams EraseParams
        {
            get { return _eraseParams; }
            set { _eraseParams = value; }
        }

        /// <summary>
        /// never null
        /// </summary>
        public TicketPrintParams PrintParams
        {
            get { return _printParams; }
            set
            {
                // Keeps the invariant that PrintParams is never null, which callers can rely on
                // without checking.
                if (value == null)
                    throw new ArgumentNullException("value", "internal error - Co460ProductionContext no PrintParams");
                _printParams = value;
            }
        }

        /// <summary>
        /// Stripe information - computed before flip.
        /// </summary>
        public TicketStripe TicketStripe
        {
            get { return _ticketStripe; }
            set { _ticketStripe = value; }
        }

        public Boolean MultiTicketFeeding
        {
            // The result is false when no feed parameters are set; otherwise it is true only if
            // the PrepareNextCard bit is among the FeedOptions.
            get { return _feedParams != null && (_feedParams.FeedOptions & FeedOptions.PrepareNextCard) != 0; }
        }

        /// <summary>
        /// does printing need to overwrite on next feed?
        /// </summary>
        public Boolean PrintOverwrite
        {
            get { return _printOverwrite; }
            set { _printOverwrite = value; }
        }

        public Co460.SensorFlags Sensorflags
        {
            get { return _sensors; }
            set { _sensors = value; }
        }

        public Boolean CoveredProduction
        {
            get { return _productionRunning; }
            set { _productionRunning = value; }
        }
        /// <summary>
        /// for half way in
        /// </summary>
        public Boolean StartCommandDone
        {
            get { return _startCommandDone; }
            set { _startCommandDone = value; }
        }

        public Co460.TransportPosition CurrentPosition
        {
            get
            {
                // A position set through the setter takes precedence over any value derived from
                // the feed parameters.
                if (_co460CurrentPos != Co460.TransportPosition.Unknown)
                    return _co460CurrentPos;
                // With no feed parameters, Internal is mapped as the source; for example, a fresh
                // context with nothing set reports GetCo460SourcePosition(Internal).
                TicketPosition pos = TicketPosition.Internal; // used if null
                if (_feedParams != null) // may be null in production mode.
                    pos = _feedParams.FeedPosition;
                return Co460DeviceSO.GetCo460SourcePosition(pos);
            }
            set
            {
                // Assigning Unknown clears the override, and the getter goes back to deriving the
                // position.
                _co460CurrentPos = value;
            }
        }

        public Co460.TransportPosition Destination
        {
            get
            {
                if (_co460DestinationPos != Co460.TransportPosition.Unknown)
                    return _co460DestinationPos;
                TicketPosition pos = TicketPosition.Internal;
                // Precedence runs as follows: Internal when not ejecting; otherwise FrontTray,
                // replaced by the config's EjectPosition, replaced in turn by a per-production
                // TicketEjectPosition. For example, with Eject true, a config and no
                // TicketEjectPosition, the config position is used.
                if (_prodParams != null && _prodParams.Eject)
                {
                    pos = TicketPosition.FrontTray; // default
                    if (_config != null) // config may be null in transport mode
                        pos = _config.EjectPosition;
                    if (_prodParams.TicketEjectPosition.HasValue)
                        pos = _prodParams.TicketEjectPosition.Value;
                }
                return Co460DeviceSO.GetCo460TargetPosition(pos);
            }
            set
            {
                // As with CurrentPosition, setting Unknown restores the derived destination.
                _co460DestinationPos = value;
            }
        }
    }
}
