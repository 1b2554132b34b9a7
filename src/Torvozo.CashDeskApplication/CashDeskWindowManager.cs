/*
 * Holds the session state of the cash desk window manager, which extends the presentation-layer
 * window manager of the same name. The state covers the selected sale context and customer, the
 * current operation's display texts and price calculator, order closing progress, refresh flags,
 * live display texts and data-carrier recycling results. The fields have no initializers, so they
 * start at their type defaults (null, false or zero). Win32 user32 functions for finding,
 * restoring and focusing a top-level window are declared alongside two accessors for the action
 * pad panels.
 */
namespace Torvozo.CashDeskApplication 
{
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Drawing;
	using System.Resources;
	using System.Windows.Forms;                  
	using System.Runtime.InteropServices;
     
    using Application = System.Windows.Forms.Application;

#region Torvozo - Namespaces - Services
	using Torvozo.Services;
	using Torvozo.CashDeskServices;
#endregion
#region Torvozo - Namespaces - PresentationLayer	
	using Torvozo.PresentationLayer;
    using Torvozo.CashDeskPresentationLayer;
    using LoginView = Torvozo.CashDeskServices.LoginView;
    using StandardMessageBoxButtons = TorvoZo.Windows.Forms.StandardMessageBoxButtons;
#endregion

	/// <summary>
	/// Résumé de CashDeskWindowManager.
	/// </summary>
	internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
	{
	#region constants
		private const int _cLocalizationDomain	= 0;
	#endregion
	
	#region attributes
		#region custom attributes
		
		
		private CashDeskWindowManager.DateMode _dateMode;
		private CashDeskWindowManager.TimeMode _timeMode;
		private CashDeskWindowManager.DepositMode _depositMode;
		private CashDeskWindowManager.TicketMediumTypeMode _ticketMediumTypeMode;
		private CashDeskWindowManager.FrontalFeedingMode _frontalFeedingMode;
		private CompanyView _company;
		private SaleProfileView _saleProfile;
		private B2CCustomerView _b2cCustomer;
		private B2BCustomerView _b2bCustomer;
		private CatalogView _catalog;
		private PriceCategoryView _priceCategory;
		private ProductCategoryView _productCategory;
		private ConsumerCategoryView _consumerCategory;
		private ValidityCategoryView _validityCategory;
		private ProductView _product;
		

		// CurrentOperation related vars
			private Context _currentContext;
			private CurrentProductOperationPriceCalculator _currentProductOperationPriceCalculator;
			private string _currentOperationData2ndLineAdditionalInfo;
			private string _currentOperationData3rdLineText;
			private string _currentOperationUnitPriceText;
			private string _currentOperationPriceText;
	
			/// <summary>
			/// Held as decimal so money totals keep exact base-10 amounts instead of picking up
			/// binary floating-point rounding errors.
			/// </summary>
			private decimal _transactionAmountInMainCurrency;
			
		// Selector & Panel's related vars
			private System.Windows.Forms.Control _actionPadStartPanel;
			private System.Windows.Forms.Control _actionPadFavoriteCustomPanel;
		
		// Operation & Application's related vars
			private System.Collections.Generic.Dictionary<string, Operation> _operations;
			/// <summary>
			/// A BindingList raises ListChanged when items are added, removed or reset, so a
			/// control bound to it redraws the operation list without a manual refresh call.
			/// </summary>
			private BindingList<Operation> _operationsToDisplay;
			private bool _haveToEmptyOperationsToShow;

		// Printing related vars
			private TransactionView _lastTransaction;
			/// <summary>
			/// Stays null until an array is assigned, so any reader must handle null as well as an
			/// empty array.
			/// </summary>
			private InvoiceReportView[] _invoiceReports;
			private bool _invoiceOnDemand;
			private Font _cashDeskPadBoldFont;
		
		// Launching related vars
			private LoginView _cashierLogin;
			
		// HealthNotification related vars
			private System.Collections.Generic.List<Information> _lastGetServersStatus;
			
		//Order related vars
			// For capturing
			private OrderView _capturingOrder;
		
			//For closing
			private bool _closingOrders;
			/// <summary>
			/// Both closing lists start as null rather than empty and need creating before items
			/// can be added.
			/// </summary>
			private List<OrderView> _ordersToClose;
			private List<OrderPaymentView> _orderPaymentsToClose;
			private bool _callValidateCloseOrderPayments;
			private string _endOrderTransactionLabel;
			
			private int _ordersIndex;
			private int _ordersQuantity;
			
			private OrderView _currentIssuingOrder;
			/// <summary>
			/// Stays null until a list is created, so it must be assigned before ids can be added.
			/// </summary>
			private List<string> _closedOrderIdsToProduceLettersAndLabels;
			
		//For FollowUp module
			private System.Windows.Forms.Timer tmrFollowUp;

		// Refresh management related vars
			private bool _waitClearIssuingDone;
			/// <summary>
			/// Like the other refresh flags below, this starts false.
			/// </summary>
			private bool _waitIssuingDoneNewTransaction;
			// SkiGate Instant Refresh
			private bool _waitRefreshFromConstructor;
			private bool _waitEnabledActionsRefreshFromUserAction;
			private bool _refreshEnabledActionsNeeded;
			private bool _waitActionPadRefreshFromActionButtonClick;
			private bool _refreshActionPadNeeded;
			private bool _actionPadAllowEmptyListOfData;
			
		// Live display refresh related vars
			// CurrentOperation related vars
				private bool _isCurrentOperationValid;
			
			// Connection related vars
				private Torvozo.PresentationLayer.CustomText _connection1stLine;
				/// <summary>
				/// The two connection lines are separate text objects, so each line can be updated
				/// on its own.
				/// </summary>
				private Torvozo.PresentationLayer.CustomText _connection2ndLine;
					
			// TransactionState related var
				private bool _showTransactionEnd;
			
			// TransactionEnd related var
				private Torvozo.PresentationLayer.CustomText _endTransactionLabel;
				
			//B2Binfo
				private Torvozo.PresentationLayer.CustomText _b2BCustomerInfo;
				
			// Transactionamount related var
				private Torvozo.PresentationLayer.CustomText _transactionAmountValue;
				
			// CurrentOperation related vars
				private Torvozo.PresentationLayer.CustomText _currentOperationQuantity;
				private Torvozo.PresentationLayer.CustomText _currentOperationData1stLine;
				private Torvozo.PresentationLayer.CustomText _currentOperationData2ndLine;
				private Torvozo.PresentationLayer.CustomText _currentOperationData3rdLine;
				private Torvozo.PresentationLayer.CustomText _currentOperationData4thLine;
				private Torvozo.PresentationLayer.CustomText _currentOperationUnitPrice;
				private Torvozo.PresentationLayer.CustomText _currentOperationPrice;
				
				private bool _withQuantityConcat;
			
		// Flexible Ticket rules
			private bool ChangePriceCategoryForFlexible;
		
		// DataCarrierRecyling vars
			private AttributeView _recyclingMedium;
			private DataCarrierView _toRecycleDataCarrier;
			private RecycleDataCarrierValidationView _validateRecycleDataCarrierResult;
			/// <summary>
			/// Starts at the enum's zero value until an answer is stored.
			/// </summary>
			private StandardMessageBoxButtons _validateRecycleDataCarrierAnswer;
			private ValidationView _recycleDataCarrierResult;
			private bool _toRecycleDataCarrierEjectionNeeded;
			private ValidationView _ejectRecycledDataCarrierResult;
			/// <summary>
			/// Both counters start at zero.
			/// </summary>
			private int _recycledDataCarriersNumber;
			private int _totalDataCarriersNumber;
		#endregion custom attributes
	#endregion attributes
	
	#region structures	
	#endregion structures

	#region methods
		#region custom methods
            #region interop
            /// <summary>
            /// SetLastError lets Marshal.GetLastWin32Error report why FindWindow failed; FindWindow
            /// returns IntPtr.Zero when no top-level window matches the class name or the window
            /// title.
            /// </summary>
            [DllImport("user32.dll", SetLastError = true)]
            private static extern IntPtr FindWindow(string className, string windowName);

            /// <summary>
            /// Windows may refuse to bring another process's window to the front, in which case
            /// this returns false and the window keeps its place.
            /// </summary>
            [DllImport("user32.dll")]
            private static extern bool SetForegroundWindow(IntPtr hWnd);

            /// <summary>
            /// Posts the show request to the window's own thread and returns without waiting, so a
            /// hung target window cannot block the caller.
            /// </summary>
            [DllImport("user32.dll")]
            private static extern bool ShowWindowAsync(IntPtr hWnd, int nCmdShow);

            /// <summary>
            /// Returns true when the window is minimized, which is the case where the SW_RESTORE
            /// show command is needed before focusing it.
            /// </summary>
            [DllImport("user32.dll")]
            private static extern bool IsIconic(IntPtr hWnd);

            /// <summary>
            /// Win32 show command that restores a minimized or maximized window to its normal size
            /// and position.
            /// </summary>
            private const int SW_RESTORE = 9;
            #endregion interop
			
			#region business
			
			/// <summary>
			/// Returns the stored panel as it is, without creating one, so the result is null until
			/// the field is assigned.
			/// </summary>
			private Control GetActionPadStartPanel()
			{
				return _actionPadStartPanel;
			}
			
			/// <summary>
			/// Like the start panel accessor, returns the stored field directly, so the result is
			/// null until it is assigned.
			/// </summary>
			private Control GetActionPadFavoriteCustomPanel()
			{
				return _actionPadFavoriteCustomPanel;
			}
			
			#endregion business
		#endregion custom methods
	#endregion methods
	}
}
