using System;

using TorvoZo.DataCarriers;


namespace TorvoZo.Devices
{
    /// <summary>
    /// Stellt alle aktuellen Produktionsparameter der Simulation zur Verfügung.
    /// </summary>
    class CoderSimulatorProductionContext
    {
        /// <summary>
        /// Hidden so that no context can be built without going through the null checks below.
        /// </summary>
        private CoderSimulatorProductionContext(){}


        #region Construction

        /// <summary>
        /// Initialisiert eine Instanz der <see cref="CoderSimulatorProductionContext"/> Klasse.
        /// </summary>
        /// <param name="feedParams">Parameter für das ziehen eines Tickets.</param>
        /// <param name="writeParams">Parameter für Schreiben auf einen Datenträger.</param>
        /// <param name="printParams">Parameter für das Drucken.</param>
        public CoderSimulatorProductionContext(
            TicketFeedParams feedParams,
            DataCarrierWriteParams writeParams,
            TicketPrintParams printParams)
        {
            // In this overload only printParams is required. Feed and write parameters may be
            // null, and ProdParams and EraseParams stay null.
            if (printParams == null)
            {
                throw new ArgumentNullException("printParams",
                    "internal error - Co460ProductionContext no printParams");
            }

            _feedParams = feedParams;
            _writeParams = writeParams;
            _printParams = printParams;
        }


        /// <summary>
        /// Initialisiert eine Instanz der <see cref="CoderSimulatorProductionContext"/> Klasse.
        /// </summary>
        /// <param name="prodParams">Produktionsparameter des Auftrags und/oder 
        /// individuelle Daten für den Auftrag.</param>
        /// <param name="feedParams">Parameter für das ziehen eines Tickets.</param>
        /// <param name="writeParams">Parameter für Schreiben auf einen Datenträger.</param>
        /// <param name="printParams">Parameter für das Drucken.</param>
        /// <param name="eraseParams">Parameter für das logische Löschen.</param>
        public CoderSimulatorProductionContext(
            ProductionParams prodParams,
            TicketFeedParams feedParams,
            DataCarrierWriteParams writeParams,
            TicketPrintParams printParams,
            TicketEraseParams eraseParams)
        {
            // This overload also requires prodParams. Feed, write and erase parameters may still
            // be null.
            if (prodParams == null)
            {
                throw new ArgumentNullException("prodParams",
                    "internal error - Co460ProductionContext no feedParams");
            }

            if (printParams == null)
            {
                throw new ArgumentNullException("printParams",
                    "internal error - Co460ProductionContext no printParams");
            }

            _prodParams = prodParams;
            _feedParams = feedParams;
            _writeParams = writeParams;
            _printParams = printParams;
            _eraseParams = eraseParams;
        }

        #endregion
        #region Properties

        /// <summary>
        /// Ruft die Produktionsparameter des Auftrags und/oder individuelle Daten 
        /// für den Auftrag ab oder legt diese fest.
        /// </summary>
        public ProductionParams ProdParams
        {
            get { return _prodParams; }
            set { _prodParams = value; }
        }


        /// <summary>
        /// Ruft die Parameter für das Einziehen eines Tickets ab oder legt diese fest.
        /// </summary>
        public TicketFeedParams FeedParams
        {
            get { return _feedParams; }
            set { _feedParams = value; }
        }


        /// <summary>
        /// Ruft die Parameter für das Beschreiben eines Datenträgers ab oder legt diese fest.
        /// </summary>
        public DataCarrierWriteParams WriteParams
        {
            get { return _writeParams; }
            set { _writeParams = value; }
        }


        /// <summary>
        /// Ruft die Parameter für das Löschen eines Tickets ab oder legt diese fest.
        /// </summary>
        public TicketEraseParams EraseParams
        {
            get { return _eraseParams; }
            set { _eraseParams = value; }
        }


        /// <summary>
        /// Ruft die Parameter für das Drucken eines Tickets ab oder legt diese fest.
        /// </summary>
        public TicketPrintParams PrintParams
        {
            get { return _printParams; }
            // Rejects null, so PrintParams is never null after construction.
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value",
                        "internal error - Co460ProductionContext no PrintParams");
                }

                _printParams = value;
            }
        }
        #endregion
        #region privates

        ProductionParams _prodParams;
        TicketFeedParams _feedParams;
        DataCarrierWriteParams _writeParams;
        TicketEraseParams _eraseParams;
        /// <summary>
        /// Both public constructors overwrite this default with a checked non-null value.
        /// </summary>
        TicketPrintParams _printParams = new TicketPrintParams();
        #endregion
    }
}
