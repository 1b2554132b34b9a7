using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using System.Management;
using TorvoZo.Common;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices {
    /// <summary>
    /// Provides access to the SD-Co460 device.
    /// </summary>
    /// 
    /// <seealso cref="DeviceSO"/>
    public partial class Co460DeviceSO
        : DeviceSO, ICo460Extension, ITicketPrinter, ITicketEraser, ITicketPositioner, ITicketProducer,
        ITicketPrinterDevice, IDataCarrierReader, IDataCarrierWriter, ITicketPrinter2, ITicketProducer2,
        ITicketTransporter, ITicketDetector, ICleanable, IUpdatable, IDrawer, IBll4PermissionTableManipulator,
        IRFIDReader, IBll4Configurator {

        /// <summary>The cached available ticket transport positions.</summary>
        TicketPosition[] _availablePositionsCache;

        /// <summary>Surveys print and/or read progress.</summary>
        Co460ProductionContext _productionContext;

        /// <summary>Flag indicating whether ticket detection is active.</summary>
        bool _ticketDetectionActive;

        /// <summary>The underlying device.</summary>
        Co460 _theDevice;

        /// <summary>Access to the BLL4 data carrier unit.</summary>
        Bll4DataCarrierAccess _bll4DataCarrierAccess;

        /// <summary>Queue receiving read responses.</summary>
        BlockingQueue<object> _readResponseQueue;

        /// <summary>Queue receiving card inserted events.</summary>
        BlockingQueue<TicketInsertedEventArgs> _cardInsertedQueue;

        /// <summary>Queue receiving card removed events.</summary>
        BlockingQueue<TicketRemovedEventArgs> _cardRemovedQueue;

        /// <summary>
        /// Clears the available ticket transport positions cache.
        /// </summary>
        void ClearAvailableTicketPositionsCache() {
            lock (_availablePositionsCacheSynchronizer) {
                // The next read of AvailablePositions rebuilds the list from the current
                // utilisation bits.
                _availablePositionsCache = null;
            }
        }

        #region ITicketPositioner / ITicketTransporter Members

        /// <summary>
        /// Determine which ticket position are available respective which devices are present.
        /// </summary>
        /// <returns>List of tickets positions.</returns>
        TicketPosition[] DetermineAvailableTicketPositions() {

            // Utilization is read only when the cache is empty, so after the device configuration
            // changes ClearAvailableTicketPositionsCache must be called or callers keep seeing the
            // old list.
            Co460.Utilisation utilization = _theDevice.Utilization;

            List<TicketPosition> positionList = new List<TicketPosition>();

            // positions always available
            positionList.Add(TicketPosition.Internal);
            positionList.Add(TicketPosition.Manual);
            positionList.Add(TicketPosition.Front);
            positionList.Add(TicketPosition.FrontTray);

            if ((utilization.Bits & Co460.UtilisationBits.Leporello1) != 0) {
                positionList.Add(TicketPosition.Leporello1);
            }
            if ((utilization.Bits & Co460.UtilisationBits.Leporello2) != 0) {
                positionList.Add(TicketPosition.Leporello2);
            }

            if ((utilization.Bits & Co460.UtilisationBits.ParkPosition1) != 0) {
                positionList.Add(TicketPosition.ParkPosition1);
            }
            if ((utilization.Bits & Co460.UtilisationBits.ParkPosition2) != 0) {
                positionList.Add(TicketPosition.ParkPosition2);
            }

            // check device model; Co460 without ticket tower cannot move
            // tickets to these positions
            if ((utilization.Bits & (Co460.UtilisationBits.TicketTower3))
                == Co460.UtilisationBits.TicketTower1) {
                // Only one of the two tray tests can match, as long as TicketTower1 and
                // TicketTower3 differ: the masked bits either equal TicketTower1 exactly (one
                // tray) or the full TicketTower3 pattern (three trays), so Tray1 is never listed
                // twice.
                positionList.Add(TicketPosition.Tray1);
            }
            if ((utilization.Bits & (Co460.UtilisationBits.TicketTower3))
                == Co460.UtilisationBits.TicketTower3) {
                positionList.Add(TicketPosition.Tray1);
                positionList.Add(TicketPosition.Tray2);
                positionList.Add(TicketPosition.Tray3);
            }
            if ((utilization.Bits & Co460.UtilisationBits.Leporello1) != 0) {
                // Retract has no utilisation bit of its own; it is offered exactly when the
                // Leporello1 bit is set.
                positionList.Add(TicketPosition.Retract);
            }
            return positionList.ToArray();
        }

        /// <summary>
        /// Gets a list of all available ticket transport positions.
        /// </summary>
        /// <value>List of all available ticket transport positions.</value>
        public TicketPosition[] AvailablePositions {
            get {
                TicketPosition[] result;

                // wait for synchronization lock
                lock (_availablePositionsCacheSynchronizer) {
                    // The check and the build run under the same lock, so concurrent first readers
                    // build the list only once.
                    if (_availablePositionsCache == null) {
                        _availablePositionsCache = DetermineAvailableTicketPositions();
                    }
                    // The cached array instance itself is handed to every caller until the cache
                    // is cleared, so callers must not modify it.
                    result = _availablePositionsCache;
                }

                return result;
            }
        }

        /// <summary>
        /// Gets the configured ticket drop-off position.
        /// </summary>
        /// <value>The drop-off position.</value>
        public TicketPosition DefaultEjectPosition {
            get {
                /* get configured eject position */
                return MyActiveConfig.EjectPosition;
            }
        }

        /// <summary>
        /// Moves the ticket from source position to the destination position.
        /// </summary>
        /// <param name="source">The position where the ticket rests on the start
        /// of the job.</param>
        /// <param name="destination">The position where the ticket rests at
        /// the end of the job.</param>
        public void Transport(TicketPosition source, TicketPosition destination) {
            // Leporello sources cut off a single card; every other source is moved with no
            // options.
            TransportOptions options = TransportOptions.None;

            /* solve special case paper roll */
            if ((source == TicketPosition.Leporello1) ||
                (source == TicketPosition.Leporello2)) {
                /* cut off only a single card */
                options = TransportOptions.CutOneCard;
            }

            /* transport ticket from absolute position to drop position */
            Transport(source, destination, options);
        }

        /// <summary>
        /// Moves the ticket from source position to target position with
        /// additional transport instructions.
        /// </summary>
        /// <param name="source">The position where the ticket rests on the start
        /// of the job.</param>
        /// <param name="target">The position where the ticket rests at
        /// the end of the job.</param>
        /// <param name="options">Additional transport instructions.</param>
        public void Transport(TicketPosition source, TicketPosition target,
            TransportOptions options) {
            Trace.Write("Co460DeviceSO.Transport() entered", TraceLevel.Verbose, "Co460", "CDL");

            /* transfer parameter from I/F world to device world */
            Co460.TransportPosition sourcePos = GetCo460SourcePosition(source);
            Co460.TransportPosition targetPos = GetCo460TargetPosition(target);
            // A plain numeric cast, so each TransportOptions value must have the same number as
            // its Co460.TransportOptions counterpart.
            Co460.TransportOptions transportOptions = (Co460.TransportOptions)options;

            /* perform ticket transport */
            _theDevice.Transport(sourcePos, targetPos, transportOptions);

            /* reflect transport in context if any */
            Co460ProductionContext context = this.ProductionContext;
            // The device-world target is stored, and only after _theDevice.Transport returned; a
            // throwing transport leaves CurrentPosition unchanged.
            if (context != null) {
                /* remember settled position of ticket */
                context.CurrentPosition = targetPos;
            }

            Trace.Write("Co460DeviceSO.Transport() finished", TraceLevel.Verbose, "Co460", "CDL");
        }

        #endregion

        #region ITicketFeeder Members

        /// <summary>
        /// Moves the ticket from the feed position into the internal reading area.
        /// </summary>
        /// <param name="feedParams">Parameter collection for the feed operation.</param>
        public void Feed(TicketFeedParams feedParams) {
            int timeout;
            /* unpack feed parameters */
            TicketPosition position = feedParams.FeedPosition;
            FeedOptions feedOptions = feedParams.FeedOptions;
            if (feedParams.FeedTimeout == null) {
                timeout = MyActiveConfig.ManualFeedTimeout;
            } else {
                timeout = feedParams.FeedTimeout.Value;
            }

            /* feed ticket */
            FeedImpl(position, feedOptions, null, timeout);
        }

        /// <summary>
        /// Feeds the ticket from specified feed position into internal reading area.
        /// </summary>
        /// <param name="source">The feed position.</param>
        public void Feed(TicketPosition source) {
            int manualFeedTimeout = MyActiveConfig.ManualFeedTimeout;

            FeedImpl(source, FeedOptions.None, null, manualFeedTimeout);
        }

        /// <summary>
        /// Feeds the ticket from specified feed position into internal reading area
        /// considering a timeout to wait for a ticket appears at position.
        /// </summary>
        /// <param name="source">The feed position.</param>
        /// <param name="timeout">The time in milliseconds to wait for a ticket
        /// at the specified position. In this context it refers to situations,
        /// when a ticket that has not been inserted previously is awaited to
        /// get inserted.</param>
        public void Feed(TicketPosition source, int timeout) {
            FeedImpl(source, FeedOptions.None, null, timeout);
        }

        /// <summary>
        /// Feeds the ticket from a given feed position into the internal read
        /// position additionally opposing feed instructions.
        /// </summary>
        /// <param name="source">The feed position.</param>
        /// <param name="feedOptions">The feed options.</param>
        /// <param name="ticketStripe"> </param>
        /// <param name="manualFeedTimeout">The time in milliseconds to wait for a ticket
        /// at the specified position. In this context it refers to situations,
        /// when a ticket that has not been inserted previously is awaited to
        /// get inserted.</param>
        void FeedImpl(TicketPosition source, FeedOptions feedOptions,
            TicketStripe ticketStripe, int manualFeedTimeout) {

            // Outside a production context the feed always transports immediately and nothing is
            // recorded.
            Co460ProductionContext context = this.ProductionContext;
            if (context != null) {
                /* set defaults to feed params for production */
                context.FeedParams = new TicketFeedParams(source, feedOptions);

                /* feeding from a leporello strip is done while start command below */
                if ((source == TicketPosition.Leporello1) ||
                    (source == TicketPosition.Leporello2)) {

                    // With a ticket stripe in the context, feeding from a leporello returns before
                    // any transport, so CurrentPosition is not set to Internal here; FeedParams
                    // above is stored first so the start command can still use source and options.
                    if (context.TicketStripe != null) {
                        /* there is a ticket strip available */
                        return;
                    }
                }
            }

            /* transfer parameter from I/F world to device world */
            Co460.TransportPosition sourcePos = GetCo460SourcePosition(source);
            /* set feed options */
            Co460.TransportOptions transportOptions = GetCo460TransportOptions(feedOptions);

            // Only Manual waits for an inserted ticket; Front and the other sources go straight to
            // the transport with no presence check.
            if (source == TicketPosition.Manual) {
                /* ensure that card was inserted */
                bool ticketAvailable = WaitForTicketInserted(source, manualFeedTimeout);
                if (!ticketAvailable) {
                    /* no ticket, abort */
                    throw new DeviceException(DeviceErrorCode.NoTicket);
                }

            } else if (source == TicketPosition.External) {
                /* ensure that RFID card is within reach */
                Bll4.ReadUnit unit = _bll4DataCarrierAccess.
                    ScanAntennas(Bll4.ReadUnit.ExternalAntenna, manualFeedTimeout);
                // Any unit other than the external antenna returned by the scan aborts the feed
                // with NoTicket, just as a manual timeout does.
                if (unit != Bll4.ReadUnit.ExternalAntenna) {
                    /* no RFID, abort */
                    throw new DeviceException(DeviceErrorCode.NoTicket);
                }
            } else if ((source == TicketPosition.Leporello1) ||
                (source == TicketPosition.Leporello2)) {
                /* cut off only a single card from leporello */
                transportOptions |= Co460.TransportOptions.CutOneCard;
            }

            /* now move the ticket to read area */
            _theDevice.Transport(sourcePos, Co460.TransportPosition.Internal,
                transportOptions);

            // Set only after the device transport returned; if it throws, the context keeps the
            // previous position.
            if (context != null) {
                /* remember settled position of ticket */
                context.CurrentPosition = Co460.TransportPosition.Internal;
            }
        }

        /// <summary>
        /// Waits for ticket inserted.
        /// </summary>
        /// <param name="position">The position.</param>
        /// <param name="timeout">The timeout.</param>
        /// <returns>Returns true, if a ticket was inserted within the given
        /// timeout, otherwise false. In case the ticket was already inserted
        /// prior to calling <see cref="WaitForTicketInserted"/> true is returned
        /// immediately.</returns>
        bool WaitForTicketInserted(TicketPosition position, int timeout) {
            // The Dequeue wait is 100 ms longer than the given timeout; a timeout of 5000 waits up
            // to 5100 ms. A timeout yields false instead of an exception.
            bool result = false;

            /* get card positions */
            Co460.CardPositions positions = _theDevice.GetCardPositions();
            /* test if card is already waiting in position */
            if ((position == TicketPosition.Manual) && (positions.Slot != Co460.CardType.NoCard))  {
                // Manual and Front are both tested against the single Slot sensor.
                result = true;

            } else if ((position == TicketPosition.Front) &&
                (positions.Slot != Co460.CardType.NoCard)) {
                result = true;

            } else if ((position == TicketPosition.Leporello1) &&
                (positions.Leporello1 != Co460.CardType.NoCard) ||
                (position == TicketPosition.Leporello2) &&
                (positions.Leporello2 != Co460.CardType.NoCard)) {
                // && binds tighter than ||, so this reads as two separate position-and-card pairs,
                // one per leporello.
                result = true;
            } else {
                /* now wait for CardInserted event or report error on timeout */
                try {

                    TicketInsertedEventArgs args;
                    /* create queue to wait on card inserted event(s) */
                    lock (_cardInsertedQueueSynchronizer) {
                        // A new queue is created for every wait, so insert events queued before
                        // this call are discarded; a ticket already present is caught by the
                        // position checks above instead.
                        _cardInsertedQueue = new
                            BlockingQueue<TicketInsertedEventArgs>();
                    }
                    /* wait for event */
                    args = _cardInsertedQueue.Dequeue(timeout + 100);
                    /* verify position */
                    if (args.Position == position) {
                        // Only the first event is examined: an insert reported at another position
                        // ends the wait with false rather than waiting on for the right one.
                        result = true;
                    }

                } catch (TimeoutException) {
                    /* queue timeout: do not report time out here.
                    * return false as a note that position is not reached */

                } finally {
                    lock (_cardInsertedQueueSynchronizer) {
                        // Reset to null after each wait, whether it succeeded, timed out or threw.
                        _cardInsertedQueue = null;
                    }
                }
            }
            // True immediately if a card is already at the position; otherwise true only when the
            // first insert event names this position.
            return result;
        }

        #endregion

        #region ITicketEjector Members

        /// <summary>
        /// Ejects the ticket into the default eject position.
        /// </summary>
        public void Eject() {
            Eject(MyActiveConfig.EjectPosition);
        }

        /// <summary>
        /// Transports ticket at internal reading area into the drop-off position
        /// described in the <see cref="TicketEjectParams"/>.
        /// </summary>
        /// <param name="ejectParams">Parameter collection for the eject operation.</param>
        public void Eject(TicketEjectParams ejectParams) {
            // A null EjectPosition inside the parameters falls back to the configured eject
            // position; only a null parameter object is rejected.
            if (ejectParams == null) {
                throw new ArgumentNullException("ejectParams");
            }

            /* unpack eject parameter */
            if (ejectParams.EjectPosition != null) {
                /* eject at position given */
                Eject(ejectParams.EjectPosition.Value);
            } else {
                /* eject at configured position */
                Eject(MyActiveConfig.EjectPosition);
            }
        }

        /// <summary>
        /// Ejects the ticket at internal position into the given drop-off position.
        /// </summary>
        /// <param name="destination">The drop-off position.</param>
        public void Eject(TicketPosition destination) {
            try {
                /* eject ticket from internal position to drop-off position */
                Transport(TicketPosition.Internal, destination, TransportOptions.None);

            } catch (Co460DeviceException e) {
                // If Co460DeviceException derives from DeviceException this catch must stay before
                // the general one, as C# rejects a catch for a derived type after its base. Both
                // wrap the cause as TicketEjectError.
                throw new DeviceException(DeviceErrorCode.TicketEjectError, e);
            } catch (DeviceException e) {
                throw new DeviceException(DeviceErrorCode.TicketEjectError, e);
            }
        }

        #endregion

        #region ITicketDetector Members

        /// <summary>
        /// Check if a ticket resides in the given position or the device in general
        /// if position is <see cref="TicketPosition.Unknown"/>.
        /// </summary>
        /// <param name="position">The position to focus while detecting. If the
        /// position is <see cref="TicketPosition.Unknown"/> the whole device
        /// will be examined for tickets.</param>
        /// <returns>Returns <c>true</c> if ticket was detected; otherwise, <c>false</c>.</returns>
        /// <exception cref="DeviceException">If position is not a transportable
        /// position or transport is not possible in general.</exception>
        public bool IsTicketInPosition(TicketPosition position) {
            bool result = false;

            /* get possible ticket locations */
            Co460.CardPositions positions = _theDevice.GetCardPositions();

            switch (position) {
                case TicketPosition.Manual:
                    // Manual and Front share the Slot sensor, so a ticket in the slot is reported
                    // for both.
                    result = (positions.Slot != Co460.CardType.NoCard);
                    break;
                case TicketPosition.Front:
                    result = (positions.Slot != Co460.CardType.NoCard);
                    break;
                case TicketPosition.Internal:
                    result = (positions.ReadPos != Co460.CardType.NoCard);
                    break;
                case TicketPosition.Leporello1:
                    result = (positions.Leporello1 != Co460.CardType.NoCard);
                    break;
                case TicketPosition.Leporello2:
                    result = (positions.Leporello2 != Co460.CardType.NoCard);
                    break;
                case TicketPosition.ParkPosition1:
                    result = (positions.ParkPosition1 != Co460.CardType.NoCard);
                    break;
                case TicketPosition.ParkPosition2:
                    result = (positions.ParkPosition2 != Co460.CardType.NoCard);
                    break;
                case TicketPosition.Unknown:
                    result = (positions.Slot != Co460.CardType.NoCard) ||
                        (positions.ReadPos != Co460.CardType.NoCard) ||
                        (positions.ParkPosition1 != Co460.CardType.NoCard) ||
                        (positions.ParkPosition2 != Co460.CardType.NoCard);
                    break;
                // Every position not listed yields false without any
                // examination.
                default:
                    result = false;
                    break;
            }

            return result;
        }

        /// <summary>
        /// Check if a ticket resides in the given position or the device in general
        /// if position is <see cref="TicketPosition.Unknown"/>.
        /// </summary>
        /// <param name="position">The position to focus while detecting. If the
        /// position is <see cref="TicketPosition.Unknown"/> the whole device
        /// will be examined for tickets.</param>
        /// <param name="suppressException">If <c>true</c> no exception is thrown
        /// when detection reports an error occured.</param>
        /// <returns>A flag indicating if a ticket was detected in the tray.</returns>
        public bool IsTicketInPosition(TicketPosition position, bool suppressException) {
            bool result = false;

            try {
                /* call the base implementation */
                result = IsTicketInPosition(position);
            } catch (DeviceException) {
                /* report exception if adjoined the suppress switch */
                if (!suppressException) {
                    // Only DeviceException is suppressed, and then the result is false; any other
                    // exception always propagates.
                    throw;
                }
            }

            return result;
        }

        /// <summary>
        /// Check if a ticket resides at any of the given positions
        /// </summary>
        /// <param name="positionList">The positions to focus while detecting.</param>
        /// <param name="suppressException">If <c>true</c> no exception is thrown
        /// when detection reports an error occured.</param>
        /// <returns>A flag indicating if a ticket was detected in one of the ticket 
        /// towers.</returns>
        public bool IsTicketInPosition(IList<TicketPosition> positionList, bool suppressException) {
            bool result = false;

            // Stops at the first position holding a ticket; an empty list gives false. With
            // suppressException false the first detection error ends the loop.
            foreach (TicketPosition pos in positionList) {
                result = IsTicketInPosition(pos, suppressException);
                if (result) {
                    break;
                }
            }

            return result;
        }

        #endregion

        #region ITicketProducer Members

        /// <summary>
        /// Gets a list of all supported ticket transport positions.
        /// </summary>
        /// <value>List of all supported ticket transport positions.</value>
        public TicketPosition[] SupportedTicketPositions {
            // Built fresh on every call and never cached; unlike AvailablePositions it lists
            // neither FrontTray, the trays nor Retract.
            get {
                /* get device info */
                Co460.Utilisation utilization = _theDevice.Utilization;

                /* create list and append available positions */
                List<TicketPosition> positionList = new List<TicketPosition>();

                /* always available */
                positionList.Add(TicketPosition.Internal);
                positionList.Add(TicketPosition.Manual);
                positionList.Add(TicketPosition.Front);

                /* optional positions */
                if ((utilization.Bits & Co460.UtilisationBits.Leporello1) != 0) {
                    positionList.Add(TicketPosition.Leporello1);
                }
                if ((utilization.Bits & Co460.UtilisationBits.Leporello2) != 0) {
                    positionList.Add(TicketPosition.Leporello2);
                }
                if ((utilization.Bits & Co460.UtilisationBits.ParkPosition1) != 0) {
                    positionList.Add(TicketPosition.ParkPosition1);
                }
                if ((utilization.Bits & Co460.UtilisationBits.ParkPosition2) != 0) {
                    positionList.Add(TicketPosition.ParkPosition2);
                }
                /* done */
                return positionList.ToArray();
            }
        }

        #endregion

        #region ITicketProducer2 Members

        /// <summary>
        /// Assigns a new production context. Requests are usually done by
        /// calling <see cref="InitializeTicketProduction"/>
        /// </summary>
        /// <param name="productionContext">The ticket production context.</param>
        void AssignNewProductionContext(Co460ProductionContext productionContext) {

            if (productionContext == null) {
                throw new ArgumentNullException("productionContext");
            }

            /* accept only one context at a time */
            lock (_productionContextSynchronizer) {
                // Check and assignment share one lock, so of two concurrent callers exactly one
                // installs its context and the other gets TicketProductionInterference.
                if (_productionContext != null) {
                    throw new DeviceException(DeviceErrorCode.TicketProductionInterference);
                }

                _productionContext = productionContext;
                _productionContext.CoveredProduction = true;
            }
        }

        /// <summary>
        /// Clears the ticket production context.
        /// </summary>
        void ClearProductionContext() {
            // Clearing is unconditional, so calling it with no context assigned has no effect, and
            // afterwards a new production may be initialised.
            lock (_productionContextSynchronizer) {
                _productionContext = null;
            }
        }

        /// <summary>
        /// Determines whether the driver is currently in production mode.
        /// </summary>
        /// <returns>
        /// 	<c>true</c> if driver is in production mode; otherwise, <c>false</c>.
        /// </returns>
        bool InProductionMode() {
            bool isProduction;

            /* synchronize access */
            lock (_productionContextSynchronizer) {
                isProduction = (_productionContext != null);
            }

            return isProduction;
        }

        /// <summary>
        /// Gets the ticket production context that is currently assigned
        /// to the driver; or <c>null</c> if the driver is not in production mode.
        /// </summary>
        /// <value>The ticket production context.</value>
        Co460ProductionContext ProductionContext {
            get {
                Co460ProductionContext result;

                /* synchronize access */
                lock (_productionContextSynchronizer) {
                    result = _productionContext;
                }

                return result;
            }
        }

        /// <summary>
        /// Initializes the ticket production.
        /// </summary>
        /// <param name="prodParamsList">The production parameter list.</param>
        public void InitializeTicketProduction(params ProductionParamsBase[] prodParamsList) {
            if (prodParamsList == null) {
                throw new ArgumentNullException("prodParamsList");
            }

            // This early test runs outside the assignment lock; AssignNewProductionContext repeats
            // it under the lock and is the one that decides.
            if (InProductionMode()) {
                /* already in production mode */
                throw new DeviceException(DeviceErrorCode.TicketProductionInterference);
            }

            Trace.Write("Co460DeviceSO.InitializeTicketProduction()", TraceLevel.Verbose, "Co460", "CDL");

            /* unpack parameter collection.
             * use default parameter for all not provided types */
            ProductionParams productionParams = null;
            TicketFeedParams feedParams = null;
            DataCarrierWriteParams writeParams = null;
            TicketPrintParams printParams = new TicketPrintParams();
            TicketEraseParams eraseParams = null;
            // A later parameter of the same type overwrites an earlier one, and parameters of any
            // other type are ignored. Print parameters default to a fresh instance, while all
            // others stay null when absent.
            for (int i = 0; (i < prodParamsList.Length); i++) {
                // The is-tests run in this order, so an object matching several types takes the
                // first branch that matches.
                if (prodParamsList[i] is ProductionParams) {
                    /* global production parameters */
                    productionParams = (ProductionParams)prodParamsList[i];

                } else if (prodParamsList[i] is TicketFeedParams) {
                    /* feed parameters */
                    feedParams = (TicketFeedParams)prodParamsList[i];

                } else if (prodParamsList[i] is DataCarrierWriteParams) {
                    /* write parameters */
                    writeParams = (DataCarrierWriteParams)prodParamsList[i];

                } else if (prodParamsList[i] is TicketPrintParams) {
                    /* print parameters */
                    printParams = (TicketPrintParams)prodParamsList[i];

                } else if (prodParamsList[i] is TicketEraseParams) {
                    /* erase parameters */
                    eraseParams = (TicketEraseParams)prodParamsList[i];
                }
            }

            /* create new production context */
            Co460ProductionContext productionContext = new Co460ProductionContext(
                this.MyActiveConfig, productionParams, feedParams, writeParams,
                printParams, eraseParams);

            /* token strips are separately covered from now on */
            if ((productionParams != null) && (productionParams.TicketStripe != null)) {
                /* we need a copy of ticket stripe because
                * it might get swapped */
                productionContext.TicketStripe = (TicketStripe)
                    productionParams.TicketStripe.Clone();
            }

            /* assign the new context */
            AssignNewProductionContext(productionContext);
        }

        /// <summary>
        /// Immediately produces a fully configured ticket.
        /// </summary>
        public void ProduceNow() {
            /* get ticket production context */
            Co460ProductionContext productionContext = this.ProductionContext;
            // Production requires InitializeTicketProduction to have run; without a context
            // nothing is sent to the device.
            if (productionContext == null) {
                throw new InvalidOperationException(
                    "Method 'Co460Device.InitProduction()' was not called!");
            }
            // Any failure is traced and then rethrown with throw, which keeps the original
            // exception and its stack trace.
            try {
                // A ticket last placed at External gets neither a start command nor a card write.
                if (productionContext.CurrentPosition == Co460.TransportPosition.External) {
                    /* external token, no printing */
                    return;
                }

                /* try to send start command */
                if (!(productionContext.StartCommandDone)) {
                    // StartCommandDone guards the start command so that repeated ProduceNow calls
                    // within one context do not resend it.
                    SendStartCommand(productionContext);
                }

                /* write card content */
                SendWriteCard(productionContext);

            } catch (Exception e) {
                /* in any case remember trace infos */
                Trace.WriteException("Error when producing ticket", e, "Co460", "CDL");
                /* rethrow the original exception */
                throw;
            }
        }

        /// <summary>
        /// Finalizes the ticket production.
        /// </summary>
        public void FinalizeTicketProduction() {
            /* release the context */
            ClearProductionContext();
        }

        #endregion

        #region IPhysicalDevice Members

        /// <summary>
        /// Check if this implementation communicates wireless (for example via Bluetooth)
        /// and if true device can run on battery.
        /// </summary>
        /// <returns>
        /// A flag indicating if communication is wireless, device can run on battery.
        /// </returns>
        public bool IsWirelessConnection() {
            return false;
        }

        /// <summary>
        /// Get the current device's serialnumber.
        /// </summary>
        /// <value>The device serial number.</value>
        public string DeviceSerialNumber {
            get {
                /* use basic serial number */
                return this.SerialNumber;
            }
        }

        /// <summary>
        /// Get the device serial number. May contain additional information about
        /// type or location to uniquely specify this device.
        /// </summary>
        /// <remarks>
        /// An id consists of a platform type designator at first, optionally
        /// followed by a pipe and a serial number, optionally followed by a pipe
        /// and additional information:
        /// "Platform|Serial|Infos",
        /// see <see cref="DeviceHelper.CreateCompleteDeviceSerialNumber"/> and
        /// <see cref="DeviceHelper.PlatformType"/>.
        ///	<br/>
        ///	Examples:
        /// "XD|14A07"
        /// "SD760|123456"
        /// "SD755|1234|Gate12"
        /// "SD755|2345|TVM01"
        /// </remarks>
        /// <value>The device ID as described above.</value>
        public string DeviceId {
            // Returns the same value as CompleteDeviceSerialNumber.
            get {
                /* create complete serial number */
                return DeviceHelper.CreateCompleteDeviceSerialNumber(this.SerialNumberInfo);
            }
        }

        /// <summary>
        /// Gets the complete device serial number. May contain additional information about
        /// type or location to uniquely specify this device.
        /// </summary>
        /// <remarks>The serial number consists of a platform type 
        /// designator at first, optionally
        /// followed by a pipe and a serial number, optionally followed by a pipe
        /// and additional information: "Platform|Serial|Infos",
        /// see <see cref="DeviceHelper.CreateCompleteDeviceSerialNumber"/>.
        ///	<br/>
        ///	Examples:
        /// "XD|14A07"
        /// "SD760|123456"
        /// "SD755|1234|Gate12"
        /// "SD755|2345|TVM01"
        /// </remarks>
        /// <value>The device ID as described above.</value>
        public string CompleteDeviceSerialNumber {
            get {
                /* create complete serial number */
                return DeviceHelper.CreateCompleteDeviceSerialNumber(this.SerialNumberInfo);
            }
        }

        #endregion

        #region IUpdatable Members

        /// <summary>
        /// Creates the firmware file name filter.
        /// </summary>
        /// <returns>A collection of firmware file names this device can handle.</returns>
        public FileFilterCollection CreateFirmwareFileNameFilter() {

            FileFilterCollection result = new FileFilterCollection();

            // filter main device firmware file name
            ApplicationVersionInfo avi = _theDevice.ApplicationVersionInfo;
            // Exact, case-sensitive comparison; a main device type other than these two adds no
            // main filter.
            if (avi.DeviceType == "Coder Basic") {
                // CB

                string filterCB = string.Format(CultureInfo.InvariantCulture,
                    "CB{0,02:d2}????*.o60", avi.Release);
                // The format pads Release to at least two digits: Release 3 gives CB03????*.o60,
                // Release 12 gives CB12????*.o60.
                result.Add(new FileFilter("Coder Basic firmware (CB*.o60)", filterCB));

            } else if (avi.DeviceType == "Coder Unlimited") {
                // CE

                string filterCE = string.Format(CultureInfo.InvariantCulture,
                    "CE{0,02:d2}????*.o60", avi.Release);
                result.Add(new FileFilter("Coder Unlimited firmware (CE*.o60)", filterCE));
            }

            // filter Bll4 device firmware file name
            ApplicationVersionInfo bll4AVI = _theDevice.Bll4Device.ApplicationVersionInfo;
            // Without BLL4 application version info no BLL4 filter is added, even if a bootloader
            // is present.
            if (bll4AVI != null) {
                // SD-60x, SD-70x, SD-80x
                string filterBll4Appl = string.Format(CultureInfo.InvariantCulture,
                    "{0,02:d2}????", bll4AVI.Release);

                // SD605 and SD705 filters carry the release digits; the SD805 filters below match
                // any release.
                if (bll4AVI.DeviceType == "SD605") {
                    // SD-60x application
                    result.Add(new FileFilter("SD605 firmware (KM*.o70)",
                        "KM" + filterBll4Appl + ".o70"));

                } else if (bll4AVI.DeviceType == "SD705") {
                    // SD-70x application
                    result.Add(new FileFilter("SD705 firmware (KX*.o70)",
                        "KX" + filterBll4Appl + ".o70"));

                } else if (bll4AVI.DeviceType == "SD805") {
                    // SD-80x application
                    result.Add(new FileFilter("SD805 firmware (KD*.o70)",
                        "KD??????.o70"));
                    // SD-80x boot
                    result.Add(new FileFilter("SD805 bootloader (KD*.b70)",
                        "KD??????.b70"));
                    // SD-80x script
                    result.Add(new FileFilter("SD805 script (*.p70)",
                        "????????????.p70"));
                }
            }

            return result;
        }

        /// <summary>
        /// Checks if given file name is a firmware file suitable for
        /// this device.
        /// </summary>
        /// <param name="fileName">Name of the file firmware file.</param>
        /// <returns>
        /// 	<c>true</c> if the device recognize the file as a suitable
        ///	firmware; otherwise, <c>false</c>.
        /// </returns>
        public bool IsFirmwareFileNameCorrect(string fileName) {
            // check file name for main application and BLL4 application
            bool correctMain = IsFirmwareFileNameCorrectMain(fileName);
            // Both checks always run; a name counts as correct if either the main device or the
            // BLL4 unit accepts it.
            bool correctBll4 = IsFirmwareFileNameCorrectBll4(fileName);
            return (correctMain || correctBll4);
        }

        /// <summary>
        /// Checks if given file name is a firmware file suitable for
        /// a main device.
        /// </summary>
        /// <param name="fileName">Name of the file firmware file.</param>
        /// <returns>
        /// 	<c>true</c> if the device recognize the file as a suitable
        ///	firmware; otherwise, <c>false</c>.
        /// </returns>
        bool IsFirmwareFileNameCorrectMain(string fileName) {
            bool result = false;

            string name = Path.GetFileName(fileName);

            // Only prefix and extension are tested, case-insensitively; the release digits used by
            // the filter are not checked here.
            if (_theDevice.ApplicationVersionInfo.DeviceType == "Coder Basic") {
                // CB
                if (name.StartsWith("CB", StringComparison.OrdinalIgnoreCase) &&
                    name.EndsWith("o60", StringComparison.OrdinalIgnoreCase)) {
                    result = true;
                }
            } else if (_theDevice.ApplicationVersionInfo.DeviceType == "Coder Unlimited") {
                // CE
                if (name.StartsWith("CE", StringComparison.OrdinalIgnoreCase) &&
                    name.EndsWith("o60", StringComparison.OrdinalIgnoreCase)) {
                    result = true;
                }
            }
            return result;
        }

        /// <summary>
        /// Checks if given file name is a firmware file suitable for
        /// a BLL4 device.
        /// </summary>
        /// <param name="fileName">Name of the file firmware file.</param>
        /// <returns>
        /// 	<c>true</c> if the device recognize the file as a suitable
        ///	firmware; otherwise, <c>false</c>.
        /// </returns>
        bool IsFirmwareFileNameCorrectBll4(string fileName) {
            bool result = false;

            ApplicationVersionInfo avi = _theDevice.Bll4Device.ApplicationVersionInfo;
            // Without BLL4 application version info every name is rejected for the BLL4 unit.
            if (avi != null) {
                if (avi.DeviceType == "SD605") {
                    // SD-60x
                    result = IsFirmwareFileNameCorrectSD605(fileName);
                } else if (avi.DeviceType == "SD705") {
                    // SD-70x
                    result = IsFirmwareFileNameCorrectSD705(fileName);
                } else if (avi.DeviceType == "SD805") {
                    // SD-80x
                    result = IsFirmwareFileNameCorrectSD805(fileName);
                }
            }
            return result;
        }

        /// <summary>
        /// Checks if given file name is a firmware file suitable for
        /// a SD-60x device.
        /// </summary>
        /// <param name="fileName">Name of the file firmware file.</param>
        /// <returns>
        /// 	<c>true</c> if the device recognize the file as a suitable
        ///	firmware; otherwise, <c>false</c>.
        /// </returns>
        bool IsFirmwareFileNameCorrectSD605(string fileName) {
            bool result = false;
            string name = Path.GetFileName(fileName);
            if (name.StartsWith("KM", StringComparison.OrdinalIgnoreCase) &&
                name.EndsWith("o70", StringComparison.OrdinalIgnoreCase)) {
                result = true;
            }
            return result;
        }

        /// <summary>
        /// Checks if given file name is a firmware file suitable for
        /// a SD-70x device.
        /// </summary>
        /// <param name="fileName">Name of the file firmware file.</param>
        /// <returns>
        /// 	<c>true</c> if the device recognize the file as a suitable
        ///	firmware; otherwise, <c>false</c>.
        /// </returns>
        bool IsFirmwareFileNameCorrectSD705(string fileName) {
            bool result = false;
            string name = Path.GetFileName(fileName);
            if (name.StartsWith("KX", StringComparison.OrdinalIgnoreCase) &&
                name.EndsWith("o70", StringComparison.OrdinalIgnoreCase)) {
                result = true;
            }
            return result;
        }

        /// <summary>
        /// Checks if given file name is a firmware file suitable for
        /// a SD-80x device.
        /// </summary>
        /// <param name="fileName">Name of the file firmware file.</param>
        /// <returns>
        /// 	<c>true</c> if the device recognize the file as a suitable
        ///	firmware; otherwise, <c>false</c>.
        /// </returns>
        bool IsFirmwareFileNameCorrectSD805(string fileName) {
            bool result = false;
            string name = Path.GetFileName(fileName);
            // Script files are accepted by extension alone, with any prefix.
            if (name.StartsWith("KD", StringComparison.OrdinalIgnoreCase) &&
                name.EndsWith("b70", StringComparison.OrdinalIgnoreCase)) {
                // bootloader
                result = true;
            } else if (name.StartsWith("KD", StringComparison.OrdinalIgnoreCase) &&
                name.EndsWith("o70", StringComparison.OrdinalIgnoreCase)) {
                // application
                result = true;
            } else if (name.EndsWith("p70", StringComparison.OrdinalIgnoreCase)) {

                // script
                result = true;
            }
            return result;
        }

        /// <summary>
        /// Determines if device can handle the firmware version in the given file
        /// when updating.
        /// </summary>
        /// <param name="fileName">Name of the firmware file.</param>
        /// <returns>
        /// 	<c>true</c> if the device accepts version in given file. <c>false</c> otherwise.
        /// </returns>
        public bool CanHandleFirmwareFile(string fileName) {
            bool result = false;
            bool resultMain = CanHandleFirmwareFileMain(fileName);
            bool resultBll4 = CanHandleFirmwareFileBll4(fileName);
            // CanHandleFirmwareFileMain returns true for every name, so this result is true for
            // any input.
            result = resultMain || resultBll4;
            return result;
        }

        /// <summary>
        /// Determines if main part of device can handle the firmware version in the given file
        /// when updating.
        /// </summary>
        /// <param name="fileName">Name of the firmware file.</param>
        /// <returns>
        /// 	<c>true</c> if the device accepts version in given file. <c>false</c> otherwise.
        /// </returns>
        bool CanHandleFirmwareFileMain(string fileName) {
            return true;
        }

        /// <summary>
        /// Determines if BLL4 part of device can handle the firmware version in the given file
        /// when updating.
        /// </summary>
        /// <param name="fileName">Name of the firmware file.</param>
        /// <returns>
        /// 	<c>true</c> if the device accepts version in given file. <c>false</c> otherwise.
        /// </returns>
        bool CanHandleFirmwareFileBll4(string fileName) {
            bool result = false;
            ApplicationVersionInfo avi = _theDevice.Bll4Device.ApplicationVersionInfo;
            if (avi != null) {
                // Any BLL4 type other than SD805 accepts every file; only SD805 looks at the name.
                if (_theDevice.Bll4Device.ApplicationVersionInfo.DeviceType ==
                    "SD805") {
                    // SD-80x
                    result = CanHandleFirmwareFileSD805(fileName);
                } else {
                    // SD-60x, SD-70x
                    result = true;
                }
            }
            return result;
        }

        /// <summary>
        /// Determines if SD-80x device can handle the firmware version in the given file
        /// when updating.
        /// </summary>
        /// <param name="fileName">Name of the firmware file.</param>
        /// <returns>
        /// 	<c>true</c> if the device accepts version in given file. <c>false</c> otherwise.
        /// </returns>
        bool CanHandleFirmwareFileSD805(string fileName) {
            bool result = false;
            string name = Path.GetFileName(fileName);
            // Bootloader and application files pass regardless of installed versions; scripts also
            // need a bootloader of version 1.0.6 or later, so 1.0.5 rejects them.
            if (name.EndsWith("b70", StringComparison.OrdinalIgnoreCase)) {
                // bootloader
                result = true;

            } else if (name.EndsWith("o70", StringComparison.OrdinalIgnoreCase)) {
                // application
                result = true;

            } else if (name.EndsWith("p70", StringComparison.OrdinalIgnoreCase) &&
                (_theDevice.Bll4Device.BootloaderVersionInfo != null) &&
                (_theDevice.Bll4Device.BootloaderVersionInfo.FwVersion >= new Version(1, 0, 6))) {

                // script
                // there must be a downward compatibility to SD-80x Dop 1.002
                result = true;
            }
            return result;
        }

        /// <summary>
        ///Collects firmware update info about firmware file info and the installed
        ///firmware version info, if any.
        /// </summary>
        /// <param name="directoryName">Name of the directory to collect from.</param>
        /// <param name="searchOption">A value that specifies whether to include
        /// subdirectories in search.</param>
        /// <returns>Collection of firmware update info structs.</returns>
        public Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName,
            SearchOption searchOption) {

            // An empty string is rejected with ArgumentNullException as well, not
            // ArgumentException.
            if (string.IsNullOrEmpty(directoryName)) {
                throw new ArgumentNullException("directoryName");
            }
            if (!Directory.Exists(directoryName)) {
                throw new ArgumentException("directoryName");
            }

            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            // Main device updates come first in the result, followed by BLL4 boot, application and
            // script updates.
            Collection<FirmwareUpdate> fusMain = CollectFirmwareUpdateMain(directoryName,
                searchOption);
            Collection<FirmwareUpdate> fusBll4 = CollectFirmwareUpdateBll4(directoryName,
                searchOption);

            // combine fus
            foreach (FirmwareUpdate fu in fusMain) {
                result.Add(fu);
            }
            foreach (FirmwareUpdate fu in fusBll4) {
                result.Add(fu);
            }

            return result;
        }

        /// <summary>
        /// Collects the firmware updates for the main device.
        /// </summary>
        /// <param name="directoryName">Name of the directory.</param>
        /// <param name="searchOption">The search option.</param>
        /// <returns>Collection of firmware update info structs. For main device there is
        /// only one item supported. If version in the file in the path is not valid, then
        /// the collection is empty.</returns>
        Collection<FirmwareUpdate> CollectFirmwareUpdateMain(string directoryName,
            SearchOption searchOption) {

            // Unlike CreateFirmwareFileNameFilter, this path requires main version info and throws
            // without it.
            if (_theDevice.ApplicationVersionInfo == null) {
                throw new InvalidOperationException(
                    "the main device 'application version info' does not exist");
            }

            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            ApplicationVersionInfo avi = _theDevice.ApplicationVersionInfo;

            string prefix = string.Empty;
            if (avi.DeviceType == "Coder Basic") {
                prefix = "CB";
            } else if (avi.DeviceType == "Coder Unlimited") {
                prefix = "CE";
            }
            // Unknown main device types give an empty collection. For Release 3 the filter becomes
            // 03????*.
            if (!string.IsNullOrEmpty(prefix)) {
                // build file name filter according to version and device type
                string fileNameFilter = string.Format(CultureInfo.InvariantCulture,
                    "{0,02:d2}????*", avi.Release);
                Version fwVersion = avi.FwVersion;
                result = DeviceHelper.CollectFirmwareUpdate(avi.DeviceType,
                    prefix, fileNameFilter, ".o60",
                    directoryName, searchOption, fwVersion);
            }

            return result;
        }

        /// <summary>
        /// Collects the firmware updates for BLL4 device.
        /// </summary>
        /// <param name="directoryName">Name of the directory.</param>
        /// <param name="searchOption">The search option.</param>
        /// <returns>Collection of firmware update info structs: 
        /// boot, application and script.</returns>
        Collection<FirmwareUpdate> CollectFirmwareUpdateBll4(string directoryName,
            SearchOption searchOption) {

            // Since CollectFirmwareUpdate always runs this check, every later use of Bll4Device in
            // CheckFirmwareUpdate sees a non-null value.
            if (_theDevice.Bll4Device == null) {
                throw new InvalidOperationException("bll4 subdevice must not be null.");
            }

            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            // Collected in the order boot, application, script, and appended in that order.
            Collection<FirmwareUpdate> fusBll4Boot =
                CollectFirmwareUpdateBll4Boot(directoryName,
                searchOption);
            Collection<FirmwareUpdate> fusBll4Appl =
                CollectFirmwareUpdateBll4Appl(directoryName,
                searchOption);

            Collection<FirmwareUpdate> fusBll4Script =
                CollectFirmwareUpdateBll4Script(directoryName,
                searchOption);

            // combine fus
            foreach (FirmwareUpdate fu in fusBll4Boot) {
                result.Add(fu);
            }
            foreach (FirmwareUpdate fu in fusBll4Appl) {
                result.Add(fu);
            }
            foreach (FirmwareUpdate fu in fusBll4Script) {
                result.Add(fu);
            }

            return result;
        }

        /// <summary>
        /// Collects the firmware updates for BLL4 device boot kernel.
        /// </summary>
        /// <param name="directoryName">Name of the directory.</param>
        /// <param name="searchOption">The search option.</param>
        /// <returns>Collection of firmware update info structs.</returns>
        Collection<FirmwareUpdate> CollectFirmwareUpdateBll4Boot(string directoryName,
            SearchOption searchOption) {

            if (_theDevice.Bll4Device == null) {
                throw new InvalidOperationException("bll4 subdevice must not be null.");
            }

            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            BootloaderVersionInfo bvi = _theDevice.Bll4Device.BootloaderVersionInfo;
            if (bvi != null) {
                string prefix = _theDevice.Bll4Device.CreateFirmwareFilePrefix(bvi);
                // No prefix for this bootloader means no boot updates are searched.
                if (!string.IsNullOrEmpty(prefix)) {
                    // build file name filter according to version and device type
                    string fileNameFilter = string.Format(CultureInfo.InvariantCulture,
                        "{0,02:d2}????", bvi.Release);
                    // The constructor below takes Major, Minor and Build, so FwVersion must carry
                    // a build component; a two-part version makes it throw
                    // ArgumentOutOfRangeException. Any revision is dropped.
                    Version fwVersion = bvi.FwVersion;
                    // boot kernel versions are raised by 9 minor versions
                    fwVersion = new Version(fwVersion.Major, fwVersion.Minor + 9, fwVersion.Build);
                    // With the shift above, an installed bootloader 1.2.5 is compared as 1.11.5.
                    result = DeviceHelper.CollectFirmwareUpdate(bvi.DeviceType + " Boot",
                        11, prefix, fileNameFilter, ".b70",
                        directoryName, searchOption, fwVersion);
                }
            }

            return result;
        }

        /// <summary>
        /// Collects the firmware updates for BLL4 device application kernel.
        /// </summary>
        /// <param name="directoryName">Name of the directory.</param>
        /// <param name="searchOption">The search option.</param>
        /// <returns>Collection of firmware update info structs.</returns>
        Collection<FirmwareUpdate> CollectFirmwareUpdateBll4Appl(string directoryName,
            SearchOption searchOption) {

            if (_theDevice.Bll4Device == null) {
                throw new InvalidOperationException("bll4 subdevice must not be null.");
            }

            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            ApplicationVersionInfo avi = _theDevice.Bll4Device.ApplicationVersionInfo;
            if (avi != null) {
                string prefix = _theDevice.Bll4Device.CreateFirmwareFilePrefix(avi);
                if (!string.IsNullOrEmpty(prefix)) {
                    // build file name filter according to version and device type
                    string fileNameFilter = string.Format(CultureInfo.InvariantCulture,
                        "{0,02:d2}????", avi.Release);
                    Version fwVersion = avi.FwVersion;
                    result = DeviceHelper.CollectFirmwareUpdate(avi.DeviceType + " Appl",
                        11, prefix, fileNameFilter, ".o70",
                        directoryName, searchOption, fwVersion);
                }
            }

            return result;
        }

        /// <summary>
        /// Collects the firmware updates for BLL4 device script.
        /// </summary>
        /// <param name="directoryName">Name of the directory.</param>
        /// <param name="searchOption">The search option.</param>
        /// <returns>Collection of firmware update info structs.</returns>
        Collection<FirmwareUpdate> CollectFirmwareUpdateBll4Script(string directoryName,
            SearchOption searchOption) {

            if (_theDevice.Bll4Device == null) {
                throw new InvalidOperationException("bll4 subdevice must not be null.");
            }

            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            if (_theDevice.Bll4Device.ApplicationVersionInfo != null) {
                // device type is determined by application version info exclusively
                string deviceType = _theDevice.Bll4Device.ApplicationVersionInfo.DeviceType;

                // Scripts are searched only for SD805, compared case-insensitively here unlike the
                // == tests elsewhere, and only with a bootloader of 1.0.6 or later.
                if (((_theDevice.Bll4Device.BootloaderVersionInfo != null) &&
                    (_theDevice.Bll4Device.BootloaderVersionInfo.FwVersion >= new Version(1, 0, 6))) &&
                    (deviceType.Equals("SD805", StringComparison.OrdinalIgnoreCase))) {

                    // Without script package info the installed script version is taken as 0.0.0.
                    Version fwVersion = new Version(0, 0, 0);
                    if (_theDevice.Bll4Device.ScriptPackageVersionInfo != null) {
                        fwVersion = _theDevice.Bll4Device.ScriptPackageVersionInfo.FwVersion;
                    }
                    result = DeviceHelper.CollectFirmwareUpdate(deviceType + " Script", 
                        11, "??????", "??????", ".p70",
                        directoryName, searchOption, fwVersion);
                }
            }

            return result;
        }

        /// <summary>
        /// Checks for new firmware. All firmware updates 
        /// are searched in the <see cref="directory"/>
        /// </summary>
        /// <param name="directory">The directory path.</param>
        /// <returns>Returns all firmware updates needed to update this device
        /// registered in the collection.</returns>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory) {
            // Defaults to searching all subdirectories and comparing against the installed
            // versions.
            return CheckFirmwareUpdate(directory, SearchOption.AllDirectories);
        }

        /// <summary>
        /// Checks for new firmware. All firmware updates
        /// are searched in the <see cref="directory"/>.
        /// </summary>
        /// <param name="directory">The directory path.</param>
        /// <param name="searchOption">A value that specifies whether to include
        /// subdirectories in search.</param>
        /// <returns>Returns all firmware updates needed to update this device
        /// registered in the collection.</returns>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory,
            SearchOption searchOption) {

            return CheckFirmwareUpdate(directory, searchOption, false);
        }

        /// <summary>
        /// Checks for new firmware. All firmware updates
        /// are searched in the <see cref="directory"/>.
        /// </summary>
        /// <param name="directory">The directory path.</param>
        /// <param name="searchOption">A value that specifies whether to include
        /// subdirectories in search.</param>
        /// <param name="useDirectoryVersion">if set to <c>true</c> directory name version part
        /// takes precedence over installed version.</param>
        /// <returns>Returns the firmware updates needed to update this device
        /// registered in a collection.</returns>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory,
            SearchOption searchOption, bool useDirectoryVersion) {

            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            // The directory is scanned once; main and BLL4 filters below all select from the same
            // collection.
            Collection<FirmwareUpdate> fus =
                this.CollectFirmwareUpdate(directory, searchOption);

            // check for main device needs
            FirmwareUpdate resultingFu = FilterFirmwareUpdateMain(fus, useDirectoryVersion);
            if (resultingFu != null) {
                result.Add(resultingFu);
            }

            // check for SD-80x device needs

            // filter packages
            FirmwareUpdate fuB70 = FilterFirmwareUpdateBll4(fus, "b70",
                useDirectoryVersion);
            FirmwareUpdate fuO70 = FilterFirmwareUpdateBll4(fus, "o70",
                useDirectoryVersion);
            FirmwareUpdate fuScript = FilterFirmwareUpdateBll4(fus,
                _theDevice.Bll4Device.ScriptPackageVersionInfo,
                useDirectoryVersion);

            // Script and application infos may be null here; they are passed on unchanged.
            ApplicationVersionInfo avi = _theDevice.Bll4Device.ApplicationVersionInfo;
            ScriptPackageVersionInfo spvi = _theDevice.Bll4Device.ScriptPackageVersionInfo;
            Collection<FirmwareUpdate> fumbll4 = _theDevice.Bll4Device.FilterFirmwareUpdatesSd80x(
                avi, spvi, fuB70, fuO70, fuScript, fus);

            foreach (FirmwareUpdate fu in fumbll4) {
                result.Add(fu);
            }

            return result;
        }

        /// <summary>
        /// Filters a collection of firmware updates to fetch the firmware update
        /// of the main device.
        /// </summary>
        /// <param name="fus">The firmware update collection.</param>
        /// <param name="useDirectoryVersion">if set to <c>true</c> directory name version part
        /// takes precedence over installed version.</param>
        /// <returns>The firmware update of the main device application.</returns>
        FirmwareUpdate FilterFirmwareUpdateMain(Collection<FirmwareUpdate> fus, bool useDirectoryVersion) {
            FirmwareUpdate resultingFu = null;
            // Candidates replace the current best only when strictly higher, so among equal
            // versions the earliest found wins.
            FirmwareUpdate highestAvailableVersion = null;

            foreach (FirmwareUpdate fu in fus) {
                // Only entries without a sub-device id whose full path contains 24MHZ, in any
                // letter case, count as main device updates.
                if (!(fu.SubDeviceId.HasValue) &&
                    fu.FullFileName.ToUpperInvariant().Contains("24MHZ")) {

                    // determine if this still higher than all updates before
                    if (_theDevice.ApplicationVersionInfo.BootKernel) {
                        // boot kernel: versions equal to the installed one are accepted too

                        if (!useDirectoryVersion && (fu.FileVersion >= fu.InstalledFirmwareVersion)) {
                            // if fw version number is found in file name
                            if (highestAvailableVersion == null ||
                                fu.FileVersion > highestAvailableVersion.FileVersion) {

                                highestAvailableVersion = fu;
                            }
                        } else if (useDirectoryVersion &&
                            (highestAvailableVersion == null ||
                            fu.FileVersion > highestAvailableVersion.FileVersion)) {

                            // With useDirectoryVersion the installed version is ignored while
                            // searching, so the highest file wins even if it is lower than the
                            // installed one.
                            highestAvailableVersion = fu;
                        }

                    } else {
                        // regular file

                        if (!useDirectoryVersion && (fu.FileVersion > fu.InstalledFirmwareVersion)) {
                            // if fw version number is found in file name
                            if (highestAvailableVersion == null ||
                                fu.FileVersion > highestAvailableVersion.FileVersion) {

                                highestAvailableVersion = fu;
                            }
                        } else if (useDirectoryVersion) {
                            // Here too the installed version is ignored; a lower file can be
                            // selected when it is the highest found.
                            if (highestAvailableVersion == null ||
                                fu.FileVersion > highestAvailableVersion.FileVersion) {

                                highestAvailableVersion = fu;
                            }
                        }
                     }
                }
            }
            if (highestAvailableVersion != null) {
                // A boot kernel takes the highest candidate even if it equals the installed
                // version.
                if (_theDevice.ApplicationVersionInfo.BootKernel) {
                    // boot kernel
                    resultingFu = highestAvailableVersion;
                } else {
                    // regular file
                    if (highestAvailableVersion.FileVersion !=
                        highestAvailableVersion.InstalledFirmwareVersion) {

                        // For a regular application an exact match with the installed version is
                        // dropped: installed 2.1 with files 2.0, 2.1, 2.3 yields 2.3, while a
                        // highest file of 2.1 yields null.
                        resultingFu = highestAvailableVersion;
                    }
                }
            }

            return resultingFu;
        }

        #endregion
    }
}
