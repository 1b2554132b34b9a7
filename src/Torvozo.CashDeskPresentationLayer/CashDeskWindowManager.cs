/*
 * Supplies a base cash-desk window manager on top of WindowManager: it implements
 * ICashDeskWindowManager with default behaviour that subclasses can replace, since every member is
 * virtual. Display texts are held as CustomText objects created with empty text when the instance
 * is built, and their getters hand out those same objects. Four values are writable (selected
 * operation, sale flag, enabled actions and lock state); each setter raises a property change only
 * when the value really changes. The "Required" events let a listener supply waiting forms, data
 * carrier views and file dialogs. Every member first checks the inherited Disposed flag, so no
 * call works after disposal.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using Torvozo.CashDeskPresentationLayer.Properties;
using TorvoZo.Drawing;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using Torvozo.Internationalization;
using TorvoZo.Resources;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// Most members here return neutral defaults or do nothing apart from the disposal check, so a
    /// derived manager only overrides what its window needs.
    /// </summary>
    public class CashDeskWindowManager : WindowManager, ICashDeskWindowManager
    {
        #region member
        /// <summary>
        /// The two connection lines use the default CustomText font in anthracite, while the
        /// remaining texts use fixed font families and the standard control fore colour.
        /// </summary>
        private CustomText _connection1stLine = new CustomText(CustomText.DefaultCustomText.Font, String.Empty, TorvoZo.Drawing.Colors.Anthracite);
        private CustomText _connection2ndLine = new CustomText(CustomText.DefaultCustomText.Font, String.Empty, TorvoZo.Drawing.Colors.Anthracite);
        /// <summary>
        /// Each CustomText starts with empty text and is not reassigned in this class, so its
        /// getter always returns the object created here.
        /// </summary>
        private CustomText _endTransactionLabel = new CustomText(PresentationLayerHelper.cFont_Family10Bold, string.Empty, System.Windows.Forms.Control.DefaultForeColor);
        private CustomText _b2BCustomerInfo = new CustomText(PresentationLayerHelper.cFont_Family10Bold, string.Empty, System.Windows.Forms.Control.DefaultForeColor);
        private CustomText _transactionAmountValue = new CustomText(PresentationLayerHelper.cFont_Family14Bold, System.String.Empty, System.Windows.Forms.Control.DefaultForeColor);
        private CustomText _currentOperationQuantity = new CustomText(PresentationLayerHelper.cFont_Family16Bold, string.Empty, System.Windows.Forms.Control.DefaultForeColor);
        private CustomText _currentOperationData1stLine = new CustomText(PresentationLayerHelper.cFont_Family10Normal, String.Empty, System.Windows.Forms.Control.DefaultForeColor);
        private CustomText _currentOperationData2ndLine = new CustomText(PresentationLayerHelper.cFont_Family16Bold, string.Empty, System.Windows.Forms.Control.DefaultForeColor);
        private CustomText _currentOperationData3rdLine = new CustomText(PresentationLayerHelper.cFont_Family10Bold, string.Empty, System.Windows.Forms.Control.DefaultForeColor);
        private CustomText _currentOperationData4thLine = new CustomText(PresentationLayerHelper.cFont_Family10Bold, string.Empty, System.Windows.Forms.Control.DefaultForeColor);
        private CustomText _currentOperationUnitPrice = new CustomText(PresentationLayerHelper.cFont_Family12Bold, string.Empty, System.Windows.Forms.Control.DefaultForeColor);
        private CustomText _currentOperationPrice = new CustomText(PresentationLayerHelper.cFont_Family12Bold, string.Empty, System.Windows.Forms.Control.DefaultForeColor);
        /// <summary>
        /// Backing fields for the four settable properties; only their setters change them, and
        /// each change goes through OnPropertyChanged.
        /// </summary>
        private Operation _selectedOperation;
        /// <summary>
        /// A new manager starts in sale mode until the setter is called with false.
        /// </summary>
        private bool _currentOperationTypeIsSale = true;
        /// <summary>
        /// Holds the enum's default value until EnabledActions is first assigned.
        /// </summary>
        private EnabledActions4CashDeskWindowEnum _enabledActions;
        private bool _isLocked = false; 
        #endregion

        public CashDeskWindowManager()
        {
        }

        /// <summary>
        /// Uses the runtime type name, so a disposed subclass reports its own class name in the
        /// exception.
        /// </summary>
        private void ThrowIfDisposed()
        {
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
        }

        #region ICashDeskWindowManager Members
        /// <summary>
        /// Initialised to null; the On... method checks for null first, so raising it with no
        /// subscriber does nothing.
        /// </summary>
        public event WaitingFormEventHandler WaitingFormRequired = null;
        /// <summary>
        /// Protected and virtual so subclasses can raise the event or add their own handling;
        /// calling it after disposal throws before any handler runs.
        /// </summary>
        protected virtual void OnWaitingFormRequired(WaitingFormEventArgs e)
        {
            ThrowIfDisposed();

            if (null != WaitingFormRequired)
            {
                WaitingFormRequired(this, e);
            }
        }

        /// <summary>
        /// Follows the same pattern as WaitingFormRequired: a null check, then a synchronous call
        /// to every subscriber with this manager as sender.
        /// </summary>
        public event DataCarrierViewWindowEventHandler DataCarrierViewWindowRequired = null;
        protected virtual void OnDataCarrierViewWindowRequired(DataCarrierViewWindowEventArgs e)
        {
            ThrowIfDisposed();

            if (null != DataCarrierViewWindowRequired)
            {
                DataCarrierViewWindowRequired(this, e);
            }
        }

        /// <summary>
        /// Handlers are invoked synchronously, so any values they write into the event args can be
        /// read once OnOpenFileDialogRequired returns.
        /// </summary>
        public event OpenFileDialogEventHandler OpenFileDialogRequired = null;
        protected virtual void OnOpenFileDialogRequired(OpenFileDialogEventArgs e)
        {
            ThrowIfDisposed();

            if (null != OpenFileDialogRequired)
            {
                OpenFileDialogRequired(this, e);
            }
        }


        /// <summary>
        /// The base version returns null rather than an empty list, so callers must check for null
        /// unless a subclass overrides it.
        /// </summary>
        public virtual List<Information> GetServersStatus()
        {
            ThrowIfDisposed();

            return null;
        }

        public virtual List<Information> GetAdditionalInformations()
        {
            ThrowIfDisposed();

            return null;
        }

        /// <summary>
        /// The ShowWholeInformationData methods below only run the disposal check; a subclass has
        /// to override them to display anything.
        /// </summary>
        public virtual void ShowWholeInformationDataMiddleLeft()
        {
            ThrowIfDisposed();
        }

        public virtual void ShowWholeInformationDataBottom()
        {
            ThrowIfDisposed();
        }

        public virtual void ShowWholeInformationDataMiddleRight()
        {
            ThrowIfDisposed();
        }

        public virtual void ShowWholeInformationDataTopRight()
        {
            ThrowIfDisposed();
        }

        public virtual void ShowWholeInformationDataStatusImageA()
        {
            ThrowIfDisposed();
        }

        public virtual void ShowWholeInformationDataStatusImageB()
        {
            ThrowIfDisposed();
        }

        public virtual void ShowWholeInformationDataStatusImageC()
        {
            ThrowIfDisposed();
        }

        public virtual void ShowWholeInformationDataStatusImageD()
        {
            ThrowIfDisposed();
        }

        /// <summary>
        /// The operation commands take ids as strings and, in this base class, have no effect
        /// besides throwing once disposed.
        /// </summary>
        public virtual void AddCurrentOperation()
        {
            ThrowIfDisposed();
        }

        public virtual void EditOperation(string operationId)
        {
            ThrowIfDisposed();
        }

        public virtual void ShowOperationDetails(string operationId)
        {
            ThrowIfDisposed();
        }

        public virtual void ShowTransactionDetails(string transactionId)
        {
            ThrowIfDisposed();
        }

        public virtual void DeleteOperation(string operationId)
        {
            ThrowIfDisposed();
        }

        public virtual void OnShown()
        {
            ThrowIfDisposed();
        }
        /// <summary>
        /// Returns true by default; a subclass can override it to return a different result.
        /// </summary>
        public virtual bool FinishProcess()
        {
            ThrowIfDisposed();

            return true;
        }

        public virtual void DoDayChange()
        {
            ThrowIfDisposed();
        }
       
        #endregion
        #region ICashDeskProperties Members
        /// <summary>
        /// Is the information shown as text in the middle left output field.
        /// </summary>
        public virtual String InformationDataMiddleLeft
        {
            // Each InformationData getter in this base class returns an empty string, never null.
            get
            {
                ThrowIfDisposed();

                return String.Empty;
            }
        }
        /// <summary>
        /// Is the information shown as text in the bottom output field.
        /// </summary>
        public virtual String InformationDataBottom
        {
            get
            {
                ThrowIfDisposed();

                return String.Empty;
            }
        }
        /// <summary>
        /// Is the information shown as text in the middle right output field.
        /// </summary>
        public virtual String InformationDataMiddleRight
        {
            get
            {
                ThrowIfDisposed();

                return String.Empty;
            }
        }
        /// <summary>
        /// Is the information show as text the top right output field.
        /// </summary>
        public virtual String InformationDataTopRight
        {
            get
            {
                ThrowIfDisposed();

                return String.Empty;
            }
        }

        /// <summary>
        /// Defaults to LightsModeEnum.None.
        /// </summary>
        public virtual LightsModeEnum LightsMode
        {
            get
            {
                ThrowIfDisposed();

                return LightsModeEnum.None;
            }
        }

        /// <summary>
        /// No logo by default; callers receive null.
        /// </summary>
        public virtual Image ApplicationLogo
        {

            get
            {
                ThrowIfDisposed();

                return null;
            }
        }
        /// <summary>
        /// Because the same CustomText object is returned each time, changes made to it are seen by
        /// everyone who holds it.
        /// </summary>
        public virtual CustomText Connection1stLine
        {
            get
            {
                ThrowIfDisposed();

                return _connection1stLine;
            }
        }
        public virtual CustomText Connection2ndLine
        {
            get
            {
                ThrowIfDisposed();

                return _connection2ndLine;
            }
        }

        /// <summary>
        /// Returns null in the base class, so binding code must handle a missing list unless a
        /// subclass supplies one.
        /// </summary>
        public virtual BindingList<Operation> Operations
        {
            get
            {
                ThrowIfDisposed();

                return null;
            }
        }
        public virtual Operation SelectedOperation
        {
            get
            {
                ThrowIfDisposed();

                return _selectedOperation;
            }
            set
            {
                ThrowIfDisposed();

                // Compares through the getter, which runs the disposal check again; assigning the
                // current value again raises nothing.
                if(SelectedOperation != value)
                {
                    _selectedOperation = value;
                    // Passes the MethodInfo of this running setter, so the notification names this
                    // accessor; moving this call into a helper method would make it report the
                    // helper instead.
                    OnPropertyChanged(MethodInfo.GetCurrentMethod());
                }
            }
        }

        public virtual bool ShowTransactionEnd
        {
            get
            {
                ThrowIfDisposed();

                return false;
            }
        }

        public virtual CustomText EndTransactionLabel
        {
            get
            {
                ThrowIfDisposed();

                return _endTransactionLabel;
            }
        }

        public virtual CustomText B2BCustomerInfo
        {
            get
            {
                ThrowIfDisposed();

                return _b2BCustomerInfo;
            }
        }

        public virtual CustomText TransactionAmountValue
        {
            get
            {
                ThrowIfDisposed();

                return _transactionAmountValue;
            }
        }
        public virtual Image TransactionImage
        {
            get
            {
                ThrowIfDisposed();

                return null;
            }
        }

        public virtual CustomText CurrentOperationQuantity
        {
            get
            {
                ThrowIfDisposed();

                return _currentOperationQuantity;
            }
        }
        public virtual CustomText CurrentOperationData1stLine
        {
            get
            {
                ThrowIfDisposed();

                return _currentOperationData1stLine;
            }
        }
        public virtual CustomText CurrentOperationData2ndLine
        {
            get
            {
                ThrowIfDisposed();

                return _currentOperationData2ndLine;
            }
        }
        public virtual CustomText CurrentOperationData3rdLine
        {
            get
            {
                ThrowIfDisposed();

                return _currentOperationData3rdLine;
            }
        }
        public virtual CustomText CurrentOperationData4thLine
        {
            get
            {
                ThrowIfDisposed();

                return _currentOperationData4thLine;
            }
        }
        public virtual CustomText CurrentOperationUnitPrice
        {
            get
            {
                ThrowIfDisposed();

                return _currentOperationUnitPrice;
            }
        }
        public virtual CustomText CurrentOperationPrice
        {
            get
            {
                ThrowIfDisposed();

                return _currentOperationPrice;
            }
        }
        /// <summary>
        /// Starts as true; the setter notifies listeners only when the flag actually flips.
        /// </summary>
        public virtual bool CurrentOperationTypeIsSale
        {
            get
            {
                ThrowIfDisposed();

                return _currentOperationTypeIsSale;
            }
            set
            {
                ThrowIfDisposed();

                // Same change check as SelectedOperation: for example, setting false while the
                // value is true stores false and raises one notification, and setting false again
                // raises none.
                if(CurrentOperationTypeIsSale != value)
                {
                    _currentOperationTypeIsSale = value;
                    OnPropertyChanged(MethodInfo.GetCurrentMethod());
                }
            }
        }
        /// <summary>
        /// No action pad by default; the getter returns null.
        /// </summary>
        public virtual ActionPad CashDeskPad
        {
            get
            {
                ThrowIfDisposed();

                return null;
            }
        }
        /// <summary>
        /// The getter returns the stored enum value unchanged; a new value is compared as a whole,
        /// so any difference in it raises a notification.
        /// </summary>
        public virtual EnabledActions4CashDeskWindowEnum EnabledActions
        {
            get
            {
                ThrowIfDisposed();

                return _enabledActions;
            }
            set
            {
                ThrowIfDisposed();

                if(EnabledActions != value)
                {
                    _enabledActions = value;
                    OnPropertyChanged(MethodInfo.GetCurrentMethod());
                }

            }
        }

        /// <summary>
        /// Defaults to TimeSpan.Zero.
        /// </summary>
        public virtual TimeSpan DayChangeTimeSpan
        {
            get
            {
                ThrowIfDisposed();

                return TimeSpan.Zero;
            }
        }
        /// <summary>
        /// Defaults to 10 seconds; a subclass can override this to use another interval.
        /// </summary>
        public virtual int ChannelPadRefreshingIntervalInSeconds
        {
            get
            {
                ThrowIfDisposed();

                return 10;


            }
        }
        /// <summary>
        /// Returns null here, just like GetServersStatus, so callers of either one get no data from
        /// this base class.
        /// </summary>
        public virtual List<Information> ServersStatus
        {
            get
            {
                ThrowIfDisposed();

                return null;
            }
        }

        /// <summary>
        /// Starts unlocked; the setter follows the same rule of checking disposal, comparing and
        /// then notifying as the other writable properties.
        /// </summary>
        public virtual bool IsLocked
        {
            get
            {
                ThrowIfDisposed();

                return _isLocked;
            }
            set
            {
                ThrowIfDisposed();

                if(IsLocked != value)
                {
                    _isLocked = value;
                    OnPropertyChanged(MethodInfo.GetCurrentMethod());
                }
            }
        } 
        #endregion
    }
}
