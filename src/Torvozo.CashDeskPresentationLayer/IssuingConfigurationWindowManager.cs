/*
 * Holds the editable settings behind a secondary configuration window: printer choice, port and
 * server, print and erase intensities, eject and read flags, feed positions and media tray setups,
 * each with its list of choices kept apart from the chosen entry. Every property wraps a private
 * field. Any get or set after disposal throws ObjectDisposedException. A setter writes the field
 * and only then raises PropertyChanged through OnPropertyChanged, and only when the new value
 * differs, so a handler reading the property sees the new value. Nothing here checks that a chosen
 * entry belongs to its list of choices.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Diagnostics.CodeAnalysis;

using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using Torvozo.Internationalization;

namespace Torvozo.CashDeskPresentationLayer 
{ 
	/// <summary>
	/// The settings live only in this object's fields; the caller fills both the lists of choices
	/// and the current choices, and reads them back the same way.
	/// </summary>
	public class
	IssuingConfigurationWindowManager
	: SecondaryWindowManager, IIssuingConfigurationWindowManager
	{ 

		#region - constructor -

		public
		IssuingConfigurationWindowManager ()
		{
			// The window uses the big secondary size rather than the size the base class would
			// use.
			base.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
		}

		#endregion

		#region - properties IIssuingConfigurationWindowManager

		/// <summary>
		/// This is the only flag that starts as true; every other bool property starts as false.
		/// </summary>
		private bool _useLocalPrinter = true;
		
		public virtual bool
		UseLocalPrinter
		{
			get
			{ 
				// Each accessor in this class starts with the same disposal check, reading
				// Disposed from the base class, which this class never sets.
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
			
				return _useLocalPrinter;
			}
			
			set
			{
			    if (Disposed)
					throw new ObjectDisposedException (GetType().Name);

				// The comparison reads through the virtual getter, so a subclass that overrides
				// the getter decides whether the field is written and the event raised.
				if (UseLocalPrinter != value)
				{
					_useLocalPrinter = value;
					// The field is written before the event is raised, so a handler that reads
					// UseLocalPrinter gets the new value.
					OnPropertyChanged(new PropertyChangedEventArgs("UseLocalPrinter"));
				}
			}
		}
		
		private OneToOneRelationStruct[] _availablePrinterTypes;

		public virtual OneToOneRelationStruct[] 
		AvailablePrinterTypes
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _availablePrinterTypes;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				// Arrays do not overload !=, so this compares references. A different array with
				// the same entries still notifies, while changing entries inside the current array
				// and assigning it again does not.
				if (AvailablePrinterTypes != value)
				{
					_availablePrinterTypes = value;
					OnPropertyChanged (new PropertyChangedEventArgs("AvailablePrinterTypes"));
				}
			}
		}

        private OneToOneRelationStruct _printerType;

        public virtual OneToOneRelationStruct
        PrinterType
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _printerType;
            }

            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                // Only the RelatedObject references are compared. If the current and new
                // RelatedObject are the same instance, or both null, the new value is dropped
                // entirely: nothing is stored and no event is raised.
                if (!Object.ReferenceEquals(PrinterType.RelatedObject, value.RelatedObject))
                {
                    _printerType = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("PrinterType"));
                }
            }
        }

		/// <summary>
		/// Image has no == overload, so this compares references. The Dispose override below only
		/// forwards to the base class and does nothing with this image itself.
		/// </summary>
		private Image _printerTypeImage;

		public virtual Image 
		PrinterTypeImage
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _printerTypeImage;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				if (PrinterTypeImage != value)
				{
					_printerTypeImage = value;
					OnPropertyChanged (new PropertyChangedEventArgs ("PrinterTypeImage"));
				}
			}
		}
		
		private OneToOneRelationStruct[] _availablePrinterPorts;

		public virtual OneToOneRelationStruct[] 
		AvailablePrinterPorts
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _availablePrinterPorts;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				// This is a reference comparison, the same as in AvailablePrinterTypes.
				if (AvailablePrinterPorts != value)
				{
					_availablePrinterPorts = value;
					OnPropertyChanged (new PropertyChangedEventArgs("AvailablePrinterPorts"));
				}
			}
		}

        private OneToOneRelationStruct _printerPort;

        public virtual OneToOneRelationStruct
        PrinterPort
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _printerPort;
            }

            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                // As in PrinterType, a value with the same RelatedObject instance, or with null in
                // both, is neither stored nor announced.
                if (!Object.ReferenceEquals(PrinterPort.RelatedObject, value.RelatedObject))
                {
                    _printerPort = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("PrinterPort"));
                }
            }
        }

		private string _printerServer;

		public virtual string 
		PrinterServer
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _printerServer;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				// String != compares content, so assigning an equal string is silent. Null and the
				// empty string count as different, so switching between them raises the event.
				if (PrinterServer != value)
				{
					_printerServer = value;
					OnPropertyChanged (new PropertyChangedEventArgs("PrinterServer"));
				}
			}
		}
		
		private OneToOneRelationStruct[] _availableChips;

		public virtual OneToOneRelationStruct[] 
		AvailableChips
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _availableChips;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				if (AvailableChips != value)
				{
					_availableChips = value;
					OnPropertyChanged (new PropertyChangedEventArgs("AvailableChips"));
				}
			}
		}
		
		/// <summary>
		/// The three intensities start at 100 and are never range-checked: any int is stored,
		/// including zero and negative values.
		/// </summary>
		private int _keycardPrintIntensity = 100;

		public virtual int 
		KeycardPrintIntensity
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _keycardPrintIntensity;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				// For example, the first assignment of 80 stores it and raises one event;
				// assigning 80 again raises nothing, and assigning 100 back raises another event.
				if (KeycardPrintIntensity != value)
				{
					_keycardPrintIntensity = value;
					OnPropertyChanged (new PropertyChangedEventArgs("KeycardPrintIntensity"));
				}
			}
		}
		
		private int _keycardEraseIntensity = 100;

		public virtual int 
		KeycardEraseIntensity
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _keycardEraseIntensity;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				if (KeycardEraseIntensity != value)
				{
					_keycardEraseIntensity = value;
					OnPropertyChanged (new PropertyChangedEventArgs("KeycardEraseIntensity"));
				}
			}
		}
		
		private int _barcodePrintIntensity = 100;

		public virtual int 
		BarcodePrintIntensity
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _barcodePrintIntensity;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				if (BarcodePrintIntensity != value)
				{
					_barcodePrintIntensity = value;
					OnPropertyChanged (new PropertyChangedEventArgs("BarcodePrintIntensity"));
				}
			}
		}

        /// <summary>
        /// Like the other flags below, this starts false until a caller sets it.
        /// </summary>
        private bool _ticketSoftEject;
		
		public virtual bool 
		TicketSoftEject
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _ticketSoftEject;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				if (TicketSoftEject != value)
				{
					_ticketSoftEject = value;
					OnPropertyChanged (new PropertyChangedEventArgs("TicketSoftEject"));
				}
			}
		}

        private bool _readSerialNumberOnly;

        public virtual bool
        ReadSerialNumberOnly
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _readSerialNumberOnly;
            }

            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                if (ReadSerialNumberOnly != value)
                {
                    _readSerialNumberOnly = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ReadSerialNumberOnly"));
                }
            }
        }

        private bool _eraseImprintBeforeIssuing;

        public virtual bool
        EraseImprintBeforeIssuing
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _eraseImprintBeforeIssuing;
            }

            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                if (EraseImprintBeforeIssuing != value)
                {
                    _eraseImprintBeforeIssuing = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("EraseImprintBeforeIssuing"));
                }
            }
        }
		
        private bool _barcodeInfraredRead;

		public virtual bool 
		BarcodeInfraredRead
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _barcodeInfraredRead;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				if (BarcodeInfraredRead != value)
				{
					_barcodeInfraredRead = value;
					OnPropertyChanged (new PropertyChangedEventArgs("BarcodeInfraredRead"));
				}
			}
		}

        private bool _barcodeVerification;

        public virtual bool
        BarcodeVerification
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _barcodeVerification;
            }

            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                if (BarcodeVerification != value)
                {
                    _barcodeVerification = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("BarcodeVerification"));
                }
            }
        }

        /// <summary>
        /// Until it is set, the field holds default(BatchPrintCutEnum), the member with value zero,
        /// whether or not that member is named.
        /// </summary>
        private BatchPrintCutEnum _batchPrintCut;

        public virtual BatchPrintCutEnum
        BatchPrintCut
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _batchPrintCut;
            }

            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                if (BatchPrintCut != value)
                {
                    _batchPrintCut = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("BatchPrintCut"));
                }
            }
        }
		
		private OneToOneRelationStruct[] _availableTicketMediaTypes;

        public virtual OneToOneRelationStruct[]
        AvailableTicketMediaTypes
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _availableTicketMediaTypes;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				// Arrays do not override Equals, so Object.Equals here is also reference equality.
				// It tolerates null on either side and reads the field directly rather than going
				// through the getter.
				if ( ! Object.Equals (_availableTicketMediaTypes, value))
				{
					_availableTicketMediaTypes = value;
					OnPropertyChanged (new PropertyChangedEventArgs("AvailableTicketMediaTypes"));
				}
			}
		}
		
		private OneToOneRelationStruct[] _availableFeedPositions;

		/// <summary>
		/// Unlike the printer properties, this one and the feed, media and tray properties after it
		/// are not virtual, so subclasses cannot override them.
		/// </summary>
		public OneToOneRelationStruct[] 
		AvailableFeedPositions
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _availableFeedPositions;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				if ( ! Object.Equals (_availableFeedPositions, value))
				{
					_availableFeedPositions = value;
					OnPropertyChanged (new PropertyChangedEventArgs("AvailableFeedPositions"));
				}
			}
		}
		
		private OneToOneRelationStruct[] _availableIssuingMedias;
		
		public OneToOneRelationStruct[] 
		AvailableIssuingMedias
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _availableIssuingMedias;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				if ( ! Object.Equals (_availableIssuingMedias, value))
				{
					_availableIssuingMedias = value;
					OnPropertyChanged (new PropertyChangedEventArgs("AvailableIssuingMedias"));
				}
			}
		}
		
		private OneToOneRelationStruct _feedPositionsForKeycards;
		
		public OneToOneRelationStruct 
		FeedPositionsForKeycards 
		{
			get
			{
				if(Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _feedPositionsForKeycards;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				// Here the check reads the field, not the property, but it follows the same rule
				// as PrinterType: an equal RelatedObject reference, or null in both, means nothing
				// is stored.
				if (! object.ReferenceEquals(_feedPositionsForKeycards.RelatedObject, value.RelatedObject))
				{
					_feedPositionsForKeycards = value;
					OnPropertyChanged (new PropertyChangedEventArgs("FeedPositionsForKeycards"));
				}
			}
		}
		
		private OneToOneRelationStruct _feedPositionsForBarcodes;
		
		public OneToOneRelationStruct 
		FeedPositionsForBarcodes
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				return _feedPositionsForBarcodes;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
				
				if (! object.ReferenceEquals (_feedPositionsForBarcodes.RelatedObject, value.RelatedObject))
				{
					_feedPositionsForBarcodes = value;
					OnPropertyChanged (new PropertyChangedEventArgs("FeedPositionsForBarcodes"));
				}
			}
		}
		//PropertyIssuingMediasBegin
		private IssuingMediaConfiguration[] _issuingMedias;
		
		/// <summary>
		/// The public name differs from the backing field, and its change notification uses a third
		/// name.
		/// </summary>
		public IssuingMediaConfiguration[]  IssuingMediaTrayConfigurations
		{
			get
			{
				if (Disposed)
				    throw new ObjectDisposedException (GetType().Name);
				
				return _issuingMedias;
			}
			
			set
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				
				if (IssuingMediaTrayConfigurations != value)
				{
					_issuingMedias = value;
					// Listeners must match the string "IssuingMedias", not
					// "IssuingMediaTrayConfigurations"; a handler filtering on the property's own
					// name will never see this change.
					OnPropertyChanged(new PropertyChangedEventArgs("IssuingMedias"));
				}
			}
		}
		//PropertyIssuingMediasEnd
		//PropertyIssuingPrintMediasBegin
		private IssuingMediaPrintConfiguration[] _issuingPrintMedias;
		
		public IssuingMediaPrintConfiguration[]  IssuingPrintMedias
		{
			get
			{
				if (Disposed)
				    throw new ObjectDisposedException (GetType().Name);
				
				return _issuingPrintMedias;
			}
			
			set
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				
				if (IssuingPrintMedias != value)
				{
					_issuingPrintMedias = value;
					// Here the notification name matches the property name.
					OnPropertyChanged(new PropertyChangedEventArgs("IssuingPrintMedias"));
				}
			}
		}
		//PropertyIssuingPrintMediasEnd
		
        private Controls4IssuingConfigurationWindowEnum _focusedControl;

		public virtual Controls4IssuingConfigurationWindowEnum FocusedControl
		{
			get
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
					
				return _focusedControl;
			}
			
			set
			{
				if (Disposed)
					throw new ObjectDisposedException (GetType().Name);
					
				// Setting the control that is already focused raises nothing, so assigning it
				// again does not re-notify listeners.
				if (FocusedControl != value)
				{
					_focusedControl = value;
					OnPropertyChanged (new PropertyChangedEventArgs ("FocusedControl"));
				}
			}
		}							
							
		#endregion
							
		#region - IIssuingConfigurationWindowManager functions -

		/// <summary>
		/// The result is always AllIsOK once the disposal check passes; none of the properties
		/// above is inspected. Because the method is virtual, real validation can be added by a
		/// subclass.
		/// </summary>
		public virtual IssuingConfigurationValidityEnum 
		IsIssuingConfigurationValid()
		{
			if (Disposed)
				throw new ObjectDisposedException (GetType().Name);
			
			return IssuingConfigurationValidityEnum.AllIsOK;
		}

		#endregion

		#region - overrides -

		protected override void 
		Dispose (bool disposing)
		{
		    // The fields are not cleared here. Afterwards they stay reachable only if the base
		    // marks the object disposed; once it does, every accessor above throws.
		    base.Dispose(disposing);
		}
		#endregion
	}
}
