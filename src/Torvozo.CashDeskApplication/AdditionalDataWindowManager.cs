/*
 * Collects and edits the additional data of a product operation, a payment operation, a B2B
 * customer, a set of product operations, a caller-supplied list of attribute types, or the current
 * transaction. Every constructor reads the touch-screen right and sets the window size, then fills
 * its own lists from the service managers. The payment, B2B, array, attribute-type and transaction
 * constructors then run a fixed sequence: build the arrays, invalidate old attributes, pick the
 * first control to show, and call FinalizeInitialization. The two product operation constructors
 * hand off to CommonProductOperationInitialization instead. Two static lists are shared by every
 * instance, and TitleIcon caches one icon per control context.
 */
#region Usings

using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.PresentationLayer;
using Torvozo.Internationalization;
using Torvozo.Services;
using TorvoZo.Resources;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CD = Torvozo.CashDeskServices;
using DateTimeHelper = Torvozo.Services.DateTimeHelper;
using PLHelper = Torvozo.PresentationLayer.PresentationLayerHelper;
using TorvoZo.Windows.Forms.GridControls;
using TorvoZo.Windows.Forms.TouchControls;

#endregion Usings

namespace Torvozo.CashDeskApplication
{
	/// <summary>
	/// Classe che si occupa della gestione dell'inserimento o invalidazione 
	/// dei dati addizionali di una ProductOperation o di una PaymentOperation.
	/// </summary>
	internal partial class AdditionalDataWindowManager : PresentationLayer.AdditionalDataWindowManager
	{
		#region Constants

		/// <summary>
		/// Domain number passed with the enum value to the localized text lookup in FindMessage.
		/// </summary>
		private const int _cLocalizationDomain = 12; 

		#endregion Constants

		#region Data Members

		/// <summary>
		/// Supplies the login, shift, transaction and, in the adding case, the product operation
		/// passed to every service call below.
		/// </summary>
		private Context _context;

		private object[,] _oldAttributesValues;

		private bool _singleCapture;

		private bool _existSkipableCapture;

		// dati addizionali relativi alla ProductOperation

		private CD.ProductOperationView _productOperation;

		/// <summary>
		/// Only the adding constructor sets this, and it requires it non-null; it is the source of
		/// the package and mandatory products in that case.
		/// </summary>
		private CurrentProductOperationPriceCalculator _priceCalculator;

		/// <summary>
		/// Set from a transaction right in the adding constructor and forced false when modifying;
		/// its negation is the last argument of the recommended product lookups.
		/// </summary>
		private bool _useExtendedProductOperationAdding;

		private bool _firstUpdateExtendedProductOperationsNeeded;

		private Attribute[] _mainManualCancellationArray;

		/// <summary>
		/// Chooses the Loyalty icon instead of the UnitPrice icon for the numeric variation context
		/// of a product operation.
		/// </summary>
		private bool _isDiscountOperation;

		private Attribute _mainMedium;

		private BindingList<CD.ProductOperationView> _mainMediumMandatory;

		private PackageProductsControlManager _packageProductsControlManager;
		private ControlAdditionalProducts _controlPackageProducts;
		/// <summary>
		/// Package products keyed by Id; in the modification constructor, entries with a null or
		/// repeated Id are dropped.
		/// </summary>
		private Dictionary<string, CD.ProductOperationView> _packageProducts;
		/// <summary>
		/// For each package product, its mandatory additional products; the adding constructor
		/// takes them from the price calculator, the modification constructor from the service.
		/// </summary>
		private Dictionary<CD.ProductOperationView, CD.ProductOperationView[]> _packageMandatory;
		/// <summary>
		/// Recommended and optional additional products per package product, always fetched from
		/// the service, one lookup per package product.
		/// </summary>
		private Dictionary<CD.ProductOperationView, CD.ProductOperationView[]> _packageRecommended;
		private Dictionary<CD.ProductOperationView, CD.ProductOperationView[]> _packageOptional;
		/// <summary>
		/// True when at least one package product was found.
		/// </summary>
		private bool _existOnePossiblePackageProduct;
		private Dictionary<CD.ProductOperationView, List<CD.ProductOperationView>> _selectedPossiblePackageProducts;

		private AdditionalProductsControlManager _additionalProductsControlManager;
		private ControlAdditionalProducts _controlAdditionalProducts;
		/// <summary>
		/// Mandatory additional products keyed by Id; _mandatoryProductsList below holds the same
		/// values as a bindable list.
		/// </summary>
		private Dictionary<string, CD.ProductOperationView> _mandatoryProducts;
		private BindingList<CD.ProductOperationView> _mandatoryProductsList;
		private Dictionary<string, CD.ProductOperationView> _recommendedProducts;
		private Dictionary<string, CD.ProductOperationView> _optionalProducts;
		/// <summary>
		/// Result of validating the mandatory products; it stays null when there are none, because
		/// validation is only requested for a non-empty list.
		/// </summary>
		private ValidationView _mandatoryProductsValidation;
		/// <summary>
		/// Or-accumulated from the recommended and optional dictionaries, so one non-empty
		/// dictionary is enough to make it true.
		/// </summary>
		private bool _existOnePossibleProduct;
		private BindingList<CD.ProductOperationView> _selectedPossibleProducts;

		private Attribute[] _saleAttributesArray;
		private BindingList<AttributeTypeView> _saleAttributes;

		/// <summary>
		/// Static, so every instance shares the same list; the first constructor that reaches its
		/// initialization branch creates it, and later ones reuse it.
		/// </summary>
		private static BindingList<AttributeTypeView> _attributes;
		/// <summary>
		/// Static like _attributes, with the same lazy creation and the same sharing across
		/// instances.
		/// </summary>
		private static BindingList<object> _attributesValues;

		private Attribute[] _additionalManualCancellationArray;
		private Attribute[] _additionalMediumArray;

		private bool _haveToInitializeAttributesArrays;
		private Attribute _attributeNumericVariation;

		// dati addizionali relativi alla PaymentOperation

		private CD.PaymentOperationView _paymentOperation;

		/// <summary>
		/// Payment type fetched by the payment operation's type id when the payment constructor
		/// runs.
		/// </summary>
		private CD.PaymentTypeView _paymentTypeView;

		private BindingList<AttributeTypeView> _paymentAttributes;

		/// <summary>
		/// -1 until the payment constructor copies the operation's amount, so the starting value is
		/// kept apart from later changes.
		/// </summary>
		private decimal _initialPaymentAmount = -1;

		/// <summary>
		/// Starting amount in the main currency, -1 when no payment operation was given.
		/// </summary>
		private decimal _initialPaymentAmountInMainCurrency = -1;

		/// <summary>
		/// Starting difference in the main currency, -1 when no payment operation was given.
		/// </summary>
		private decimal _initialPaymentDifferenceInMainCurrency = -1;

		// dati addizionali relativi al B2BCustomer

		private CD.B2BCustomerView _b2bCustomer;

		/// <summary>
		/// Attribute types of the B2B customer as returned by the service for the current
		/// transaction and product operation.
		/// </summary>
		private BindingList<AttributeTypeView> _b2bAttributes;

		// attribute type view di input in caso che non ci sia una product operation o una payment operation valida

		private CD.ProductOperationView[] _productOperationArray;

		/// <summary>
		/// Caller-supplied attribute types with null entries removed; when non-null, TitleIcon
		/// returns the caller's icon in the Attributes context.
		/// </summary>
		private AttributeTypeView[] _attributeTypeViews;

		private Icon _iconAttributeTypeViews;

		/// <summary>
		/// Caption shown as given, null included; header and definition below are turned from null
		/// into empty strings instead.
		/// </summary>
		private string _captionAttributeTypeViews = string.Empty;

		private string _headerAttributeTypeViews = string.Empty;

		private string _definitionAttributeTypeViews = string.Empty;

		// dati addizionali relativi alle Transaction

		private BindingList<AttributeTypeView> _transactionAttributes;

		/// <summary>
		/// True only when the constructor taking just a Context is used.
		/// </summary>
		private bool _transactionAttributesModification;

		// attributi relativi a ProductOperation, PaymentOperation e B2BCustomer

		private Attribute[,] _attributesArray;

		/// <summary>
		/// Position inside _attributesArray of the attribute being edited, paired with
		/// _currentColumnIndex.
		/// </summary>
		private int _currentLineIndex;

		private int _currentColumnIndex;

		// campi riferiti al controllo corrente

		private Control _currentControl;

		private Attribute _currentAttribute;

		/// <summary>
		/// Key for the per-context title icon cache and for the caller-icon override in TitleIcon.
		/// </summary>
		private CurrentControlContext _currentControlContext;

		private Attribute[] _transactionArray;

		/// <summary>
		/// Defaults to true, but every constructor overwrites it; when false, the transaction
		/// attribute types are loaded up front.
		/// </summary>
		private bool _allowToInvalidateOldAttributes = true;

		private bool _goToBackMethodRunning;

		private bool _cancelEnabled = true;

		/// <summary>
		/// Icon cache filled lazily by TitleIcon, one entry per context the first time that context
		/// is shown.
		/// </summary>
		private Dictionary<CurrentControlContext, Icon> _titleIcons;

		private Dictionary<CurrentControlContext, string> _titleTexts;

		private Dictionary<CurrentControlContext, Image> _definitionImages;

		private Dictionary<CurrentControlContext, string> _definitionTexts;

		private bool _existOneAttributeToShowAfterAdditionalProducts = true;

		private bool _forceIssuing;

		private BindingList<AttributeView> _attributeViewResult;

		/// <summary>
		/// True when a constructor found a first control to show, taken from the chain of
		/// SetFirst... calls.
		/// </summary>
		private bool _showTheWindow;

		#endregion Data Members

		#region Methods

		/// <summary>
		/// Looks up a text by using the enum's integer value as the key inside this class's
		/// localization domain of the localization file.
		/// </summary>
		private string FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}

		#endregion Methods

		#region Constructors

		/// <summary>
		/// Costruttore usato quando faccio la aggiunta di una product operation
		/// </summary>
		public AdditionalDataWindowManager(Context context, CurrentProductOperationPriceCalculator priceCalculator, bool isDiscountOperation)
		{
			// Both references are assigned before the check, so a null in either still fails
			// construction at once with NullReferenceException.
			_context = context;

			_priceCalculator = priceCalculator;
			
			if (_context == null || _priceCalculator == null)
			{
				throw new NullReferenceException();
			}

			// Adding mode always forces false here, so the transaction attribute types below are
			// always loaded by this constructor.
			_allowToInvalidateOldAttributes = false;
			_isDiscountOperation = isDiscountOperation;
			_productOperation = _context.ProductOperation;

			// controllo che abbia il diritto di usare il TouchScreen
			ValidationView touchScreenRightValidation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			// A null validation counts as granted; only an explicit false value turns the
			// touch-screen extension off.
			UseTouchScreenExtension = touchScreenRightValidation == null || touchScreenRightValidation.Value;

			this.Size = PLHelper.cSecondaryWindowBigSize;

			// The same variable is reused for a transaction right, but here a null result means
			// not allowed, the opposite of the touch-screen default.
			touchScreenRightValidation = TransactionServiceManager.MyInstance.GetTransactionRight(_context.Login, _context.Shift, _context.Transaction, TransactionFunctionEnum.AddingProductOperationExtendedOnAdditionalData);
			_useExtendedProductOperationAdding = touchScreenRightValidation != null && touchScreenRightValidation.Value;

			// With no product operation in the context, every list stays null and
			// CommonProductOperationInitialization is not called.
			if (_productOperation != null)
			{
				if (_attributes == null)
				{
					_attributes = new BindingList<AttributeTypeView>();
				}

				if (_attributesValues == null)
				{
					_attributesValues = new BindingList<object>();
				}

				_transactionAttributes = new BindingList<AttributeTypeView>();
				if (!_allowToInvalidateOldAttributes)
				{
					// inizializzo i TransationAttributes incontrovertibili
					AttributeTypeView[] transactionAttributes = TransactionAdditionalDataServiceManager.MyInstance.GetTransactionAttributeTypes(_context.Login, _context.Shift, _context.Transaction);
					if (transactionAttributes != null && transactionAttributes.Length > 0)
					{
						foreach (AttributeTypeView transactionAttribute in transactionAttributes)
						{
							_transactionAttributes.Add(transactionAttribute);
						}
					}
				}

				// Records whether any package or the main product has recommended products; the
				// value is passed on to CommonProductOperationInitialization.
				bool existOneRecommendedProduct = false;

				// pacchetti
				_packageProducts = _priceCalculator.GetPackageProducts();
				if (_packageProducts == null)
				{
					_packageProducts = new Dictionary<string, CD.ProductOperationView>();
				}

				_existOnePossiblePackageProduct = _packageProducts.Count > 0;

				// pacchetti obbligatori
				_packageMandatory = _priceCalculator.GetPackageMandatoryProducts();
				if (_packageMandatory == null)
				{
					_packageMandatory = new Dictionary<CD.ProductOperationView, CD.ProductOperationView[]>();
				}

				// pacchetti opzionali e consigliati
				_packageRecommended = new Dictionary<CD.ProductOperationView, CD.ProductOperationView[]>();
				_packageOptional = new Dictionary<CD.ProductOperationView, CD.ProductOperationView[]>();

				if (_packageProducts.Count > 0)
				{
					foreach (CD.ProductOperationView productOperation in _packageProducts.Values)
					{
						// Recommended lookups pass the negated extended-adding flag, while
						// optional lookups always pass true.
						_packageRecommended[productOperation] = ProductAdditionalDataServiceManager.MyInstance.GetRecommendedAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, productOperation, !_useExtendedProductOperationAdding);
						// The |= keeps the flag true once any package has a non-empty recommended
						// array.
						existOneRecommendedProduct |= _packageRecommended[productOperation] != null && _packageRecommended[productOperation].Length > 0;

						_packageOptional[productOperation] = ProductAdditionalDataServiceManager.MyInstance.GetOptionalAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, productOperation, true);
					}
				}

				// prodotti obbligatori
				_mandatoryProducts = _priceCalculator.GetMandatoryProducts();
				if (_mandatoryProducts == null)
				{
					_mandatoryProducts = new Dictionary<string, CD.ProductOperationView>();
				}

				_mandatoryProductsList = new BindingList<CD.ProductOperationView>();
				foreach (CD.ProductOperationView productOperation in _mandatoryProducts.Values)
				{
					_mandatoryProductsList.Add(productOperation);
				}

				// Validation runs on the dictionary values only when at least one mandatory
				// product exists.
				if (_mandatoryProductsList.Count > 0)
				{
					List<CD.ProductOperationView> mandatoryProducts = new List<CD.ProductOperationView>(_mandatoryProducts.Values);
					_mandatoryProductsValidation = ProductAdditionalDataServiceManager.MyInstance.ValidateAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, _productOperation, mandatoryProducts.ToArray());
				}

				// prodotti aggiuntivi
				_recommendedProducts = new Dictionary<string, CD.ProductOperationView>();
				// Deduplicates by Id, keeping the first occurrence and dropping null Ids: for [A
				// id "1", B id "1", C id null] only A is kept.
				CD.ProductOperationView[] recommendedProducts = ProductAdditionalDataServiceManager.MyInstance.GetRecommendedAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, _productOperation, !_useExtendedProductOperationAdding);
				if (recommendedProducts != null && recommendedProducts.Length > 0)
				{
					foreach (CD.ProductOperationView productOperation in recommendedProducts)
					{
						if (productOperation.Id != null && !_recommendedProducts.ContainsKey(productOperation.Id))
						{
							_recommendedProducts.Add(productOperation.Id, productOperation);
						}
					}
				}

				// Only recommended and optional products feed _existOnePossibleProduct; mandatory
				// products do not.
				_existOnePossibleProduct |= _recommendedProducts.Count > 0;
				existOneRecommendedProduct |= _recommendedProducts.Count > 0;

				_optionalProducts = new Dictionary<string, CD.ProductOperationView>();
				CD.ProductOperationView[] optionalProducts = ProductAdditionalDataServiceManager.MyInstance.GetOptionalAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, _productOperation, true);
				if (optionalProducts != null && optionalProducts.Length > 0)
				{
					foreach (CD.ProductOperationView productOperation in optionalProducts)
					{
						if (productOperation.Id != null && !_optionalProducts.ContainsKey(productOperation.Id))
						{
							_optionalProducts.Add(productOperation.Id, productOperation);
						}
					}
				}

				_existOnePossibleProduct |= _optionalProducts.Count > 0;

				// Hands off to the shared product operation setup, passing whether any recommended
				// product was seen.
				CommonProductOperationInitialization(existOneRecommendedProduct);
			}
		}

		/// <summary>
		/// Costruttore usato quando faccio la modifica degli attributi di una product operation
		/// </summary>
		public AdditionalDataWindowManager(Context context, CD.ProductOperationView productOperationView, bool modificationAttributeMode, bool isDiscountOperation)
		{
			_context = context;

			// The caller's mode decides invalidation; in add mode (false) the transaction
			// attribute types are loaded below.
			_allowToInvalidateOldAttributes = modificationAttributeMode;
			_isDiscountOperation = isDiscountOperation;
			_productOperation = productOperationView;

			// controllo che abbia il diritto di usare il TouchScreen
			ValidationView touchScreenRightValidation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			UseTouchScreenExtension = touchScreenRightValidation == null || touchScreenRightValidation.Value;

			this.Size = PLHelper.cSecondaryWindowBigSize;

			// Extended adding is off in this constructor, and each service lookup here passes true
			// as its last argument.
			_useExtendedProductOperationAdding = false;

			if (_productOperation != null)
			{
				if (_attributes == null)
				{
					_attributes = new BindingList<AttributeTypeView>();
				}

				if (_attributesValues == null)
				{
					_attributesValues = new BindingList<object>();
				}

				_transactionAttributes = new BindingList<AttributeTypeView>();
				if (!_allowToInvalidateOldAttributes)
				{
					// inizializzo i TransationAttributes incontrovertibili
					AttributeTypeView[] transactionAttributes = TransactionAdditionalDataServiceManager.MyInstance.GetTransactionAttributeTypes(_context.Login, _context.Shift, _context.Transaction);
					if (transactionAttributes != null && transactionAttributes.Length > 0)
					{
						foreach (AttributeTypeView transactionAttribute in transactionAttributes)
						{
							_transactionAttributes.Add(transactionAttribute);
						}
					}
				}

				// pacchetti
				_packageProducts = new Dictionary<string, CD.ProductOperationView>();
				_packageMandatory = new Dictionary<CD.ProductOperationView, CD.ProductOperationView[]>();
				_packageRecommended = new Dictionary<CD.ProductOperationView, CD.ProductOperationView[]>();
				_packageOptional = new Dictionary<CD.ProductOperationView, CD.ProductOperationView[]>();

				CD.ProductOperationView[] packageProducts = ProductAdditionalDataServiceManager.MyInstance.GetPackageProducts(_context.Login, _context.Shift, _context.Transaction, _productOperation, true);

				if (packageProducts != null && packageProducts.Length > 0)
				{
					foreach (CD.ProductOperationView productOperation in packageProducts)
					{
						// A package product with a null or repeated Id is skipped entirely, so
						// none of its three lookups is made.
						if (productOperation.Id != null && !_packageProducts.ContainsKey(productOperation.Id))
						{
							_packageProducts.Add(productOperation.Id, productOperation);
							_packageMandatory[productOperation] = ProductAdditionalDataServiceManager.MyInstance.GetMandatoryAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, productOperation, true);
							_packageRecommended[productOperation] = ProductAdditionalDataServiceManager.MyInstance.GetRecommendedAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, productOperation, true);
							_packageOptional[productOperation] = ProductAdditionalDataServiceManager.MyInstance.GetOptionalAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, productOperation, true);
						}
					}
				}

				// Tested on the raw array, so entries skipped for a null or repeated Id still make
				// this true.
				_existOnePossiblePackageProduct |= packageProducts != null && packageProducts.Length > 0;

				// prodotti obbligatori, aggiuntivi e opzionali
				_mandatoryProducts = new Dictionary<string, CD.ProductOperationView>();
				_mandatoryProductsList = new BindingList<CD.ProductOperationView>();
				_recommendedProducts = new Dictionary<string, CD.ProductOperationView>();
				_optionalProducts = new Dictionary<string, CD.ProductOperationView>();

				// obbligatori
				CD.ProductOperationView[] mandatoryProducts = ProductAdditionalDataServiceManager.MyInstance.GetMandatoryAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, _productOperation, true);
				if (mandatoryProducts != null && mandatoryProducts.Length > 0)
				{
					foreach (CD.ProductOperationView productOperation in mandatoryProducts)
					{
						if (productOperation.Id != null && !_mandatoryProducts.ContainsKey(productOperation.Id))
						{
							_mandatoryProducts.Add(productOperation.Id, productOperation);
							_mandatoryProductsList.Add(productOperation);
						}
					}

					// Validation receives the raw service array, with any duplicates, and runs
					// only when that array is non-empty.
					_mandatoryProductsValidation = ProductAdditionalDataServiceManager.MyInstance.ValidateAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, _productOperation, mandatoryProducts);
				}

				// consigliati
				CD.ProductOperationView[] recommendedProducts = ProductAdditionalDataServiceManager.MyInstance.GetRecommendedAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, _productOperation, true);
				if (recommendedProducts != null && recommendedProducts.Length > 0)
				{
					foreach (CD.ProductOperationView productOperation in recommendedProducts)
					{
						if (productOperation.Id != null && !_recommendedProducts.ContainsKey(productOperation.Id))
						{
							_recommendedProducts.Add(productOperation.Id, productOperation);
						}
					}
				}

				// Recommended products are deduplicated the same way as in the adding constructor.
				_existOnePossibleProduct |= _recommendedProducts.Count > 0;

				// opzionali
				CD.ProductOperationView[] optionalProducts = ProductAdditionalDataServiceManager.MyInstance.GetOptionalAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, _productOperation, true);
				if (optionalProducts != null && optionalProducts.Length > 0)
				{
					foreach (CD.ProductOperationView productOperation in optionalProducts)
					{
						if (productOperation.Id != null && !_optionalProducts.ContainsKey(productOperation.Id))
						{
							_optionalProducts.Add(productOperation.Id, productOperation);
						}
					}
				}

				_existOnePossibleProduct |= _optionalProducts.Count > 0;

				// Passes false, so this path never reports recommended products to the shared
				// setup.
				CommonProductOperationInitialization(false);
			}
		}

		/// <summary>
		/// Costruttore usato per la modifica o l'aggiunta degli attributi di una PaymentOperation
		/// </summary>
		public AdditionalDataWindowManager(Context context, CD.PaymentOperationView paymentOperationView, bool modificationAttributeMode)
		{
			_context = context;
			_allowToInvalidateOldAttributes = modificationAttributeMode;
			_paymentOperation = paymentOperationView;

			// controllo che abbia il diritto di usare il TouchScreen
			ValidationView touchScreenRightValidation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			UseTouchScreenExtension = touchScreenRightValidation == null || touchScreenRightValidation.Value;

			this.Size = PLHelper.cSecondaryWindowBigSize;

			if (_paymentOperation != null)
			{
				// Payment type is looked up once from the operation's type id.
				_paymentTypeView = PaymentOperationServiceManager.MyInstance.GetPaymentType(_context.Login, _paymentOperation.PaymentTypeId);

				// Starting amounts are captured before any editing, for later comparison or
				// restoring.
				_initialPaymentAmount = _paymentOperation.Amount;
				_initialPaymentAmountInMainCurrency = _paymentOperation.AmountInMainCurrency;
				_initialPaymentDifferenceInMainCurrency = _paymentOperation.AmountDifferenceInMainCurrency;

				if (_attributes == null)
				{
					_attributes = new BindingList<AttributeTypeView>();
				}

				if (_attributesValues == null)
				{
					_attributesValues = new BindingList<object>();
				}

				// Payment attribute types for this operation; a null or empty service result
				// leaves the list empty.
				_paymentAttributes = new BindingList<AttributeTypeView>();
				AttributeTypeView[] paymentAttributes = PaymentAdditionalDataServiceManager.MyInstance.GetPaymentAttributeTypes(_context.Login, _context.Shift, _context.Transaction, _paymentOperation);
				if (paymentAttributes != null && paymentAttributes.Length > 0)
				{
					foreach (AttributeTypeView paymentAttribute in paymentAttributes)
					{
						_paymentAttributes.Add(paymentAttribute);
					}
				}

				_transactionAttributes = new BindingList<AttributeTypeView>();
				if (!_allowToInvalidateOldAttributes)
				{
					// inizializzo i TransationAttributes incontrovertibili
					AttributeTypeView[] transactionAttributes = TransactionAdditionalDataServiceManager.MyInstance.GetTransactionAttributeTypes(_context.Login, _context.Shift, _context.Transaction);
					if (transactionAttributes != null && transactionAttributes.Length > 0)
					{
						foreach (AttributeTypeView transactionAttribute in transactionAttributes)
						{
							_transactionAttributes.Add(transactionAttribute);
						}
					}
				}

				// Order matters: the transaction array, numeric variation and attributes array are
				// built before old attributes are invalidated and a first control is chosen.
				InitializeTransactionArray();

				InitializeControlNumericVariation();

				InitializeAttributesArray();

				InvalidateAllOldAttributes();

				// First control preference: a transaction attribute, then the numeric variation,
				// then any attribute; the chain stops at the first success.
				_showTheWindow = SetFirstValidTransactionAttributeToCurrent();

				if (!_showTheWindow)
				{
					_showTheWindow = SetControlNumericVariationToCurrent();
				}

				if (!_showTheWindow)
				{
					_showTheWindow = SetFirstValidAttributeToCurrent();
				}

				// FinalizeInitialization runs whether or not a control to show was found.
				FinalizeInitialization();
			}
		}

		/// <summary>
		/// Costruttore usato per la modifica o l'aggiunta egli attributi di un B2BCustomer
		/// </summary>
		public AdditionalDataWindowManager(Context context, CD.B2BCustomerView b2BCustomerView, bool modificationAttributeMode)
		{
			_context = context;
			_allowToInvalidateOldAttributes = modificationAttributeMode;
			_b2bCustomer = b2BCustomerView;

			// controllo che abbia il diritto di usare il TouchScreen
			ValidationView touchScreenRightValidation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			UseTouchScreenExtension = touchScreenRightValidation == null || touchScreenRightValidation.Value;

			this.Size = PLHelper.cSecondaryWindowBigSize;

			if (_b2bCustomer != null)
			{
				if (_attributes == null)
				{
					_attributes = new BindingList<AttributeTypeView>();
				}

				if (_attributesValues == null)
				{
					_attributesValues = new BindingList<object>();
				}

				_b2bAttributes = new BindingList<AttributeTypeView>();
				// The B2B attribute lookup also receives the context's product operation with the
				// customer.
				AttributeTypeView[] paymentAttributes = B2BCustomerAdditionalDataServiceManager.MyInstance.GetB2BCustomerAttributeTypes(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _b2bCustomer);
				if (paymentAttributes != null && paymentAttributes.Length > 0)
				{
					foreach (AttributeTypeView paymentAttribute in paymentAttributes)
					{
						_b2bAttributes.Add(paymentAttribute);
					}
				}

				// No transaction or numeric variation steps here; only attributes are set up and
				// then scanned for a first control.
				InitializeAttributesArray();
				InvalidateAllOldAttributes();

				_showTheWindow = SetFirstValidAttributeToCurrent();
				FinalizeInitialization();
			}
		}

		/// <summary>
		/// Costruttore usato nel caso che venga fatta la modifica degli attributi 
		/// di una serie di ProductOperation
		/// </summary>
		public AdditionalDataWindowManager(Context context, CD.ProductOperationView[] productOperationViewArray, bool modificationAttributeMode)
		{
			_context = context;
			_allowToInvalidateOldAttributes = modificationAttributeMode;
			_productOperationArray = productOperationViewArray;

			this.Size = PLHelper.cSecondaryWindowBigSize;

			// controllo che abbia il diritto di usare il TouchScreen
			ValidationView touchScreenRightValidation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			UseTouchScreenExtension = touchScreenRightValidation == null || touchScreenRightValidation.Value;

			// A null or empty array skips all initialization, leaving _showTheWindow false.
			if (_productOperationArray != null && _productOperationArray.Length > 0)
			{
				if (_attributes == null)
				{
					_attributes = new BindingList<AttributeTypeView>();
				}

				if (_attributesValues == null)
				{
					_attributesValues = new BindingList<object>();
				}

				// The medium array is built before the attributes array, and media are preferred
				// over attributes when choosing the first control.
				InitializeAdditionalMediumArray();

				InitializeAttributesArray();

				InvalidateAllOldAttributes();

				_showTheWindow = SetFirstValidAdditionalMediumToCurrent();

				if (!_showTheWindow)
				{
					_showTheWindow = SetFirstValidAttributeToCurrent();
				}

				FinalizeInitialization();
			}
		}

		/// <summary>
		/// Costruttore usato quando la gestione del Transaction Additional Data
		/// è portata all'esterno
		/// </summary>
		/// <param name="context">Context necessario per invocare i metodi di servizio</param>
		/// <param name="attributeTypeViews">elenco dei tipi di attributi di dato addizionale</param>
		/// <param name="modificationAttributeMode">flag che indica se è in add o di modifica</param>
		/// <param name="caption">caption da visualizzare nella finestra</param>
		/// <param name="header">intestazione da visualizzare sul bottone in alto a sx</param>
		/// <param name="icon">icona da visualizzare nella barra del titolo della finestra</param>
		/// <param name="definition">definizione del valore dell'attributo selezionato da visualizzare</param>
		public AdditionalDataWindowManager(Context context, AttributeTypeView[] attributeTypeViews, string caption, string header, Icon icon, string definition, bool modificationAttributeMode)
		{
			_context = context;
			_allowToInvalidateOldAttributes = modificationAttributeMode;

			// controllo che abbia il diritto di usare il TouchScreen
			ValidationView touchScreenRightValidation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			UseTouchScreenExtension = touchScreenRightValidation == null || touchScreenRightValidation.Value;

			this.Size = PLHelper.cSecondaryWindowBigSize;

			// Null entries are filtered out: [X, null, Y] gives a two-element array; input of only
			// nulls gives an empty, non-null array, so initialization still runs.
			BindingList<AttributeTypeView> tempAttributes = new BindingList<AttributeTypeView>();
			if (attributeTypeViews != null && attributeTypeViews.Length > 0)
			{
				foreach (AttributeTypeView attributeType in attributeTypeViews)
				{
					if (attributeType != null)
					{
						tempAttributes.Add(attributeType);
					}
				}

				_attributeTypeViews = new AttributeTypeView[tempAttributes.Count];
				tempAttributes.CopyTo(_attributeTypeViews, 0);
			}

			_captionAttributeTypeViews = caption;
			// Header and definition become empty strings when null.
			_headerAttributeTypeViews = header != null ? header : string.Empty;
			_iconAttributeTypeViews = icon;
			_definitionAttributeTypeViews = definition != null ? definition : string.Empty;

			// A null or empty input leaves _attributeTypeViews null and skips initialization.
			if (_attributeTypeViews != null)
			{
				if (_attributes == null)
				{
					_attributes = new BindingList<AttributeTypeView>();
				}

				if (_attributesValues == null)
				{
					_attributesValues = new BindingList<object>();
				}

				InitializeAttributesArray();

				InvalidateAllOldAttributes();

				_showTheWindow = SetFirstValidAttributeToCurrent();

				FinalizeInitialization();
			}
		}

		/// <summary>
		/// Costruttore usato quando la gestione del Transaction Additional Data
		/// è portata all'esterno in ottica di modifica
		/// </summary>
		/// <param name="context">Context necessario per invocare i metodi di servizio</param>
		public AdditionalDataWindowManager(Context context)
		{
			_context = context;
			// Always modification mode, so the transaction attribute types are loaded below in
			// every case.
			_allowToInvalidateOldAttributes = true;
			_transactionAttributesModification = true;

			// controllo che abbia il diritto di usare il TouchScreen
			ValidationView touchScreenRightValidation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			UseTouchScreenExtension = touchScreenRightValidation == null || touchScreenRightValidation.Value;

			this.Size = PLHelper.cSecondaryWindowBigSize;

			// Without a transaction no attribute list is built and _showTheWindow stays false.
			if (context.Transaction != null)
			{
				if (_attributes == null)
				{
					_attributes = new BindingList<AttributeTypeView>();
				}

				if (_attributesValues == null)
				{
					_attributesValues = new BindingList<object>();
				}

				_transactionAttributes = new BindingList<AttributeTypeView>();
				AttributeTypeView[] transactionAttributes = TransactionAdditionalDataServiceManager.MyInstance.GetTransactionAttributeTypes(_context.Login, _context.Shift, _context.Transaction);
				if (transactionAttributes != null && transactionAttributes.Length > 0)
				{
					foreach (AttributeTypeView productOperation in transactionAttributes)
					{
						_transactionAttributes.Add(productOperation);
					}
				}

				InitializeAttributesArray();

				InvalidateAllOldAttributes();

				_showTheWindow = SetFirstValidAttributeToCurrent();

				FinalizeInitialization();
			}
		}

		#endregion Constructors

		#region Properties

		/// <summary>
		/// Icona da visualizzare nella barra del titolo in base al contesto corrente
		/// </summary>
		public override Icon TitleIcon
		{
			get
			{
				// The caller-supplied icon takes precedence in the Attributes context and is never
				// cached, so it may be null.
				if (_currentControlContext == CurrentControlContext.Attributes && _attributeTypeViews != null)
				{
					return _iconAttributeTypeViews;
				}

				// Lazy cache: the icon for a context is resolved once and then served from the
				// dictionary.
				if (_titleIcons == null || !_titleIcons.ContainsKey(_currentControlContext))
				{
					if (_titleIcons == null)
					{
						_titleIcons = new Dictionary<CurrentControlContext, Icon>();
					}

					switch (_currentControlContext)
					{
						// Both manual cancellation contexts share the add-delete icon.
						case CurrentControlContext.MainManualCancellation:
						case CurrentControlContext.AdditionalManualCancellation:
							_titleIcons[_currentControlContext] = ((ResourceAccessorNew)TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance).GetIcon("TorvoZo.Resources.CashDeskServices.Actions.Add-Delete");
							break;

						// Numeric variation: a product operation gets Loyalty when it is a
						// discount and UnitPrice otherwise, and a payment operation gets the
						// payment icon.
						case CurrentControlContext.VariableNumeric:
							if (_productOperation != null)
							{
								if (!_isDiscountOperation)
								{
									_titleIcons[_currentControlContext] = ((ResourceAccessorNew)TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance).GetIcon("TorvoZo.Resources.CashDeskServices.Objects.UnitPrice");
								}
								else
								{
									_titleIcons[_currentControlContext] = ((ResourceAccessorNew)TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance).GetIcon("TorvoZo.Resources.CashDeskServices.Objects.Loyalty");
								}
							}
							else if (_paymentOperation != null)
							{
								_titleIcons[_currentControlContext] = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Payment");
							}
							break;

						case CurrentControlContext.MainMedium:
						case CurrentControlContext.AdditionalMedium:
							_titleIcons[_currentControlContext] = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Medium");
							break;

						case CurrentControlContext.PackageProducts:
							// A cancellation overlays the cancel icon on the package icon in the
							// bottom-right corner.
							if (_productOperation != null && _productOperation.Type == CD.ProductOperationTypeEnum.Cancellation)
							{
								_titleIcons[_currentControlContext] = HelperClass.CombineIcons(typeof(ResourceAccessorNew).Assembly.FullName, "TorvoZo.Resources.Objects.Package", typeof(TorvoZo.Resources.ResourceAccessorNew).Assembly.FullName, "TorvoZo.Resources.Actions.Cancel", CombinationRule.BottomRight);
							}
							else
							{
								_titleIcons[_currentControlContext] = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Package");
							}
							break;

						case CurrentControlContext.AdditionalProducts:
							// Cancellations show the product-delete icon; every other operation
							// type shows the plain product icon.
							if (_productOperation != null && _productOperation.Type == CD.ProductOperationTypeEnum.Cancellation)
							{
								_titleIcons[_currentControlContext] = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Product-Delete");
							}
							else
							{
								_titleIcons[_currentControlContext] = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Product");
							}
							break;

						// Every attribute-style context shares the generic attribute icon.
						case CurrentControlContext.TransactionAttribute:
						case CurrentControlContext.SaleAttributes:
						case CurrentControlContext.Attributes:
							_titleIcons[_currentControlContext] = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Attribute");
							break;

						// Any other context caches null, so later reads skip the switch.
						default:
							_titleIcons[_currentControlContext] = null;
							break;
					}
				}

				// Returns the cached entry for the current context.
				return _titleIcons[_currentControlContext];
			}
		}

		#endregion Properties
	}
}
