/*
 * Window that changes the B2B customer, the price category and the voucher of a transaction, using
 * the first and second selection lists and the first text box of GenericWindowManager. The
 * constructor sets the localized texts and images and asks the B2B customer service for the
 * attribute types that can be changed. UpdateControls then fills, enables and shows the controls.
 * After that, each user change to one of these controls is sent to the service as an
 * AttributeView, and the attribute types it returns rebuild the controls. The
 * _setModificationValues flag keeps the changes UpdateControls makes while filling the controls
 * from being sent back as user changes.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Resources;
using Torvozo.Services;
using Torvozo.CashDeskServices;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskApplication
{
	public class B2BCustomerModificationWindowManager : GenericWindowManager
    {
        #region Constants

        private enum LocalizationEnum
        {
            TitleText = 0,
            PluralText = 1,
            DefinitionText = 2,
            B2BCustomer = 3,
            PriceCategory = 4,
            Voucher = 5
        }

        /// <summary>
        /// Domain number that FindMessage passes with each LocalizationEnum value to the localized
        /// text lookup.
        /// </summary>
        private const int _cLocalizationDomain = 43;

        /// <summary>
        /// Identificador de atributo estándar de cambio de cliente B2B.
        /// </summary>
        private const string _cB2BCustomerId = "B2BCustomer";

        /// <summary>
        /// Identificador de atributo estándar de cambio de tarifa de cliente B2B.
        /// </summary>
        private const string _cPriceCategoryId = "PriceCategory";

        /// <summary>
        /// Identificador de atributo estándar de cambio de número de ticket adicional de cliente B2B.
        /// </summary>
        private const string _cVoucherId = "Voucher";

        #endregion

        #region Fields

        private Context _context = null;

        private TransactionView _transactionToModify = null;

        /// <summary>
        /// The icon and the 32×32 bitmap are loaded when the instance is created, are owned by it
        /// and are disposed in Dispose.
        /// </summary>
        private System.Drawing.Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.B2BCustomer");

        private Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.B2BCustomer", 32, 32);

        /// <summary>
        /// Attribute types accepted by the latest UpdateControls, keyed by Id; they decide which
        /// controls are shown, and the voucher branch of OnPropertyChanged reads its maximum length
        /// from them.
        /// </summary>
        private Dictionary<String, AttributeTypeView> _attributeTypesDictionary = new Dictionary<String, AttributeTypeView>();

        /// <summary>
        /// Is false while UpdateControls fills the controls, so the selections it makes while
        /// building them are not sent back as user changes.
        /// </summary>
        private bool _setModificationValues = false;

        /// <summary>
        /// Items for the customer and price category lists, cleared and refilled on each rebuild;
        /// ToArray gives the window a separate array.
        /// </summary>
        private List<OneToOneRelationStruct> _b2bCustomers = new List<OneToOneRelationStruct>();

        private List<OneToOneRelationStruct> _priceCategories = new List<OneToOneRelationStruct>();

        #endregion

        #region Constructors

        public B2BCustomerModificationWindowManager(Context context, TransactionView transactionToModify)
        {
            this._context = context;
            this._transactionToModify = transactionToModify;

            // The title and definition text replace the base defaults only when a non-empty
            // localized text is found; the three labels are assigned whatever the lookup returns.
            String titleText = FindMessage(LocalizationEnum.TitleText);
            if (!String.IsNullOrEmpty(titleText))
            {
                this.TitleText = titleText;
            }

            this.TitleIcon = this._defaultIcon;

            String definitionText = FindMessage(LocalizationEnum.DefinitionText);
            if (!String.IsNullOrEmpty(definitionText))
            {
                this.DefinitionText = definitionText;
            }

            this.DefinitionImage = this._defaultImage;

            this.FirstOneToOneLabel = FindMessage(LocalizationEnum.B2BCustomer);

            this.SecondOneToOneLabel = FindMessage(LocalizationEnum.PriceCategory);

            this.FirstTextBoxLabel = FindMessage(LocalizationEnum.Voucher);

            ValidationView validationRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // The cast to Object compares by reference, so an overloaded == on ValidationView is
            // not used; the touch-screen extension is on when no right is returned or its Value is
            // true.
            this.UseTouchScreenExtension = (((Object)validationRight == null) || validationRight.Value);

            // Obtenemos los datos de configuración de la modificación del cliente B2B.
            AttributeTypeView[] attributeTypeViews = B2BCustomerServiceManager.MyInstance.GetTransactionB2BCustomerModificationAttributeTypes(this._context.Login,
                this._context.Shift,
                this._context.Transaction,
                this._transactionToModify);

            // If the service returns null or an empty array, UpdateControls never runs, the flag
            // stays false and no user change in the window is sent to the service.
            if ((attributeTypeViews != null) && (attributeTypeViews.Length > 0))
            {
                this.UpdateControls(attributeTypeViews);
            }

            // The window reports Cancel unless something later sets another result.
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }

        #endregion

        #region Protected Methods

        protected override void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            // The base class handles the event first; the three branches below differ only in the
            // attribute Id and in which control's value is sent.
            base.OnPropertyChanged(e);

            // Setting the selection inside UpdateControls raises this event while the flag is
            // false, so a rebuild does not trigger a further back-office call.
            if ((e.PropertyName == "FirstOneToOneSelectedObject") && this._setModificationValues)
            {
                AttributeView modificationAttribute = new AttributeView();
                modificationAttribute.AttributeTypeId = _cB2BCustomerId;
                // RelatedObject is the ListItemView that UpdateControls put into the list item, so
                // the service gets back one of the items it offered.
                modificationAttribute.Value = this.FirstOneToOneSelectedObject.RelatedObject;

                AttributeTypeView[] attributeTypes = B2BCustomerServiceManager.MyInstance.SetTransactionB2BCustomerModificationAttribute(this._context.Login,
                    this._context.Shift,
                    this._context.Transaction,
                    this._transactionToModify,
                    modificationAttribute);
                // The service's answer is the new set of attribute types; an empty or null answer
                // leaves the controls as they are.
                if ((attributeTypes != null) && (attributeTypes.Length > 0))
                {
                    this.UpdateControls(attributeTypes);
                }
            }

            if ((e.PropertyName == "SecondOneToOneSelectedObject") && this._setModificationValues)
            {
                AttributeView modificationAttribute = new AttributeView();
                modificationAttribute.AttributeTypeId = _cPriceCategoryId;
                modificationAttribute.Value = this.SecondOneToOneSelectedObject.RelatedObject;

                AttributeTypeView[] attributeTypes = B2BCustomerServiceManager.MyInstance.SetTransactionB2BCustomerModificationAttribute(this._context.Login,
                    this._context.Shift,
                    this._context.Transaction,
                    this._transactionToModify,
                    modificationAttribute);
                if ((attributeTypes != null) && (attributeTypes.Length > 0))
                {
                    this.UpdateControls(attributeTypes);
                }
            }

            // The voucher is sent only when the latest rebuild returned a string attribute type
            // with that Id.
            if ((e.PropertyName == "TextBoxValue") && this._setModificationValues && this._attributeTypesDictionary.ContainsKey(_cVoucherId) &&
                (this._attributeTypesDictionary[_cVoucherId] is StringAttributeTypeView))
            {
                StringAttributeTypeView stringAttributeTypesView = (StringAttributeTypeView)this._attributeTypesDictionary[_cVoucherId];

                // If the text box allows more characters than the attribute does, the limit is
                // lowered and nothing is sent for this change: with a box limit of 50 and an
                // attribute limit of 20 the box drops to 20 and returns.
                if (this.FirstTextBoxMaxLength > stringAttributeTypesView.MaxLength)
                {
                    this.FirstTextBoxMaxLength = stringAttributeTypesView.MaxLength;
                    return;
                }                

                AttributeView modificationAttribute = new AttributeView();
                modificationAttribute.AttributeTypeId = _cVoucherId;
                modificationAttribute.Value = this.FirstTextBoxValue;

                AttributeTypeView[] attributeTypes = B2BCustomerServiceManager.MyInstance.SetTransactionB2BCustomerModificationAttribute(this._context.Login,
                    this._context.Shift,
                    this._context.Transaction,
                    this._transactionToModify,
                    modificationAttribute);
                if ((attributeTypes != null) && (attributeTypes.Length > 0))
                {
                    this.UpdateControls(attributeTypes);
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Releases the icon and bitmap created in the field initializers before the base
                // class disposes its own resources.
                this._defaultIcon.Dispose();

                this._defaultImage.Dispose();
            }

            base.Dispose(disposing);
        }

        #endregion

        #region Private Methods

        private static String FindMessage(LocalizationEnum localizationNumber)
        {
            // Passes the fixed domain and the enum value as an int; the result may be null or
            // empty, which the constructor checks for the title and definition text.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Actualiza los controles de la ventana en función de los tipos de atributo obtenidos.
        /// </summary>
        private void UpdateControls(AttributeTypeView[] array)
        {
            // Limpiamos los tipos de atributo temporales.
            this._attributeTypesDictionary.Clear();

            if (array != null)
            {
                // Inhibimos los cambios en los controles visuales durante la reconstrucción.
                this._setModificationValues = false;

                foreach (AttributeTypeView attributeTypeView in array)
                {
                    // An attribute type is used only when both its runtime type and its Id match;
                    // any other type in the array is ignored, and its control is hidden at the
                    // end.
                    if ((attributeTypeView is ListAttributeTypeView) && (attributeTypeView.Id == _cB2BCustomerId))
                    {
                        // Limpiamos los datos temporales de los clientes B2B.
                        this._b2bCustomers.Clear();

                        // Elemento seleccionado.
                        OneToOneRelationStruct selectedB2BCustomer = new OneToOneRelationStruct();

                        // Objetos disponibles.
                        this.FirstOneToOneObjects = null;

                        ListAttributeTypeView listAttributeTypeView = (ListAttributeTypeView)attributeTypeView;
                        if (listAttributeTypeView.List != null)
                        {
                            foreach (ListItemView listItemView in listAttributeTypeView.List)
                            {
                                // Obtenemos el objeto para la lista.
                                OneToOneRelationStruct b2bCustomerItem = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
                                this._b2bCustomers.Add(b2bCustomerItem);

                                // Comprobamos si es el elemento por defecto.
                                if ((selectedB2BCustomer.RelatedObject == null) &&
                                    (attributeTypeView.DefaultValue != null) && (b2bCustomerItem.RelatedObject == attributeTypeView.DefaultValue))
                                {
                                    selectedB2BCustomer = b2bCustomerItem;
                                }
                            }

                            // Habilitamos / inhabilitamos el control.
                            this.EnabledControls = (listAttributeTypeView.AttributeValueRestrictions != AttributeValueRestrictionsEnum.IDemand) ? this.EnabledControls | Controls4GenericWindowEnum.FirstOneToOneControl :
                                                                                                                                                  this.EnabledControls & ~Controls4GenericWindowEnum.FirstOneToOneControl;
                        }

                        // Asignamos los elementos.
                        this.FirstOneToOneObjects = this._b2bCustomers.ToArray();

                        // Asignamos el elemento seleccionado, si tiene un valor válido.
                        if (selectedB2BCustomer.RelatedObject != null)
                        {
                            this.FirstOneToOneSelectedObject = selectedB2BCustomer;
                        }

                        // Guardamos los datos.
                        this._attributeTypesDictionary[attributeTypeView.Id] = attributeTypeView;
                    }
                    else if ((attributeTypeView is ListAttributeTypeView) && (attributeTypeView.Id == _cPriceCategoryId))
                    {
                        // Limpiamos los datos temporales de las tarifas para cliente B2B.
                        this._priceCategories.Clear();

                        // Elemento seleccionado.
                        OneToOneRelationStruct selectedPriceCategory = new OneToOneRelationStruct();

                        // Objetos disponibles.
                        this.SecondOneToOneObjects = null;

                        ListAttributeTypeView listAttributeTypeView = (ListAttributeTypeView)attributeTypeView;
                        if (listAttributeTypeView.List != null)
                        {
                            foreach (ListItemView listItemView in listAttributeTypeView.List)
                            {
                                // Obtenemos el objeto para la lista.
                                OneToOneRelationStruct priceCategoryItem = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
                                this._priceCategories.Add(priceCategoryItem);

                                // Comprobamos si es el elemento por defecto.
                                if ((selectedPriceCategory.RelatedObject == null) &&
                                    (priceCategoryItem.RelatedObject == attributeTypeView.DefaultValue) &&
                                    (attributeTypeView.DefaultValue != null))
                                {
                                    selectedPriceCategory = priceCategoryItem;
                                }
                            }

                            // Habilitamos / inhabilitamos el control.
                            this.EnabledControls = (listAttributeTypeView.AttributeValueRestrictions != AttributeValueRestrictionsEnum.IDemand) ? this.EnabledControls | Controls4GenericWindowEnum.SecondOneToOneControl :
                                                                                                                                                  this.EnabledControls & ~Controls4GenericWindowEnum.SecondOneToOneControl;
                        }

                        // Asignamos los elementos.
                        this.SecondOneToOneObjects = this._priceCategories.ToArray();

                        // Asignamos el elemento seleccionado, si tiene un valor válido.
                        if (selectedPriceCategory.RelatedObject != null)
                        {
                            this.SecondOneToOneSelectedObject = selectedPriceCategory;
                        }
                         
                        // Guardamos los datos.
                        this._attributeTypesDictionary[attributeTypeView.Id] = attributeTypeView;
                    }
                    else if ((attributeTypeView is StringAttributeTypeView) && (attributeTypeView.Id == _cVoucherId))
                    {
                        // Volcamos a cadena vacía el valor del atributo.
                        this.FirstTextBoxValue = String.Empty;

                        StringAttributeTypeView stringAttributeTypeView = (StringAttributeTypeView)attributeTypeView;

                        // The limit is only ever lowered: a box limit of 50 with an attribute
                        // limit of 20 becomes 20, but a box limit of 10 stays 10.
                        if (this.FirstTextBoxMaxLength > stringAttributeTypeView.MaxLength)
                        {
                            this.FirstTextBoxMaxLength = stringAttributeTypeView.MaxLength;
                        }               

                        // Asignamos el valor por defecto.
                        this.FirstTextBoxValue = (attributeTypeView.DefaultValue != null) ? attributeTypeView.DefaultValue.ToString() :
                                                                                            String.Empty;

                        // Habilitamos / inhabilitamos el control.
                        this.EnabledControls = (stringAttributeTypeView.AttributeValueRestrictions != AttributeValueRestrictionsEnum.IDemand) ? this.EnabledControls | Controls4GenericWindowEnum.FirstTextBoxControl :
                                                                                                                                                this.EnabledControls & ~Controls4GenericWindowEnum.FirstTextBoxControl;

                        // Guardamos los datos.
                        this._attributeTypesDictionary[attributeTypeView.Id] = attributeTypeView;
                    }
                }                

                // Actualizamos mostrar / ocultar.
                this.VisibleControls = this._attributeTypesDictionary.ContainsKey(_cB2BCustomerId) ? this.VisibleControls | Controls4GenericWindowEnum.FirstOneToOneControl :
                                                                                                      this.VisibleControls & ~Controls4GenericWindowEnum.FirstOneToOneControl;
                this.VisibleControls = this._attributeTypesDictionary.ContainsKey(_cPriceCategoryId) ? this.VisibleControls | Controls4GenericWindowEnum.SecondOneToOneControl :
                                                                                                        this.VisibleControls & ~Controls4GenericWindowEnum.SecondOneToOneControl;
                this.VisibleControls = this._attributeTypesDictionary.ContainsKey(_cVoucherId) ? this.VisibleControls | Controls4GenericWindowEnum.FirstTextBoxControl :
                                                                                                 this.VisibleControls & ~Controls4GenericWindowEnum.FirstTextBoxControl;

                // Permitimos los cambios en los controles visuales.
                this._setModificationValues = true;

            }
        }

        #endregion
    }
}
