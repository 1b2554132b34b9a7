/*
 * Wraps one attribute type view that is bound to a product operation, a payment operation, a B2B
 * customer or nothing. It holds the attribute's default value, decides whether an input control
 * must be shown, builds that control through HelperClass and validates the value entered. The
 * constructors run InitPropertiesValues, which seeds _value and _controlMustBeShow. CreateControl
 * then creates the control and its IDataControlManager, after which Value and Modified read
 * through the manager instead of the fields. Object-pad attributes share static dictionaries of
 * window managers and forms keyed by attribute type id, and reading Control attaches or detaches
 * the pad depending on whether the control currently sits on a form.
 */
using System;
using System.Collections.Generic;
using Torvozo.CashDeskServices;
using Services=Torvozo.Services;
using Torvozo.Services;
using System.Windows.Forms;
using Torvozo.PresentationLayer;
using Services2 = Torvozo.CashDeskServices;
using TorvozoApplication = Torvozo.Application;
using PresentationLayer = Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;
using System.IO;
using ValueRestrictionTypeEnum = Torvozo.Services.AttributeValueRestrictionsEnum;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// One instance per attribute and, for products, per unit position, so a product entered with
    /// quantity 3 can carry three independent values of the same attribute type.
    /// </summary>
    class Attribute : IDisposable
    {
        #region Members

        /// <summary>
        /// Used only to reach the login that CreateObjectPadControl passes to HelperClass when it
        /// builds an object-pad window manager.
        /// </summary>
        private Context _context;
        /// <summary>
        /// Handed to HelperClass when the control is built, so the created control belongs to this
        /// window manager.
        /// </summary>
        private readonly TorvoZo.Windows.Forms.IWindowManager _windowManager;
        /// <summary>
        /// Set by FinishProcess once it has forwarded to at least one shared window manager, so
        /// repeated calls on the same instance do nothing; while the shared dictionary is empty it
        /// stays false and a later call can still forward.
        /// </summary>
        private bool _finishProcessWasDone = false;

        private ProductOperationView _productOperationView;                                 // Schl³sselfeld
        private int _quantity = 1;                                                          // Schl³sselfeld
        /// <summary>
        /// Zero-based position among the product's units; CreateControl multiplies it by the
        /// additional quantity to number the default picture file.
        /// </summary>
        private int _indexQuantity;                                                         // Schl³sselfeld
        private int _additionalProductQuantity = 1;                                         // Schl³sselfeld
        /// <summary>
        /// Zero-based position within the additional quantity; it is added to the picture number so
        /// each combination of the two indices yields its own file name.
        /// </summary>
        private int _indexAdditionalProductQuantity;                                        // Schl³sselfeld

        private PaymentOperationView _paymentOperationView;                                 // Schl³sselfeld
        private B2BCustomerView _b2BCustomerView;                                           // Schl³sselfeld

        private Services.AttributeTypeView _attributeTypeView;                              // Schl³sselfeld
        /// <summary>
        /// Can only become true through the ApplyToAll setter, which ignores assignments for Unique
        /// attributes.
        /// </summary>
        private bool _applyToAll = false;

        /// <summary>
        /// Null until CreateControl runs; while null, Value and Modified fall back to _value and
        /// _modified.
        /// </summary>
        private IDataControlManager _controlManager = null;
        private Control _control = null;
        /// <summary>
        /// Recomputed in InitPropertiesValues and in the ControlMustBeShow setter from the Read
        /// restriction and list sizes, so the initial true only matters if AttributeTypeView is
        /// never set.
        /// </summary>
        private bool _controlMustBeShow = true;

        private bool _modified = false;
        /// <summary>
        /// Holds the default from InitPropertiesValues, or a value assigned while no control
        /// exists; once a control manager exists, the Value getter overwrites it from the control
        /// on every read.
        /// </summary>
        private object _value = null;
        /// <summary>
        /// True only when the attribute type supplied a usable default; the first-list-item
        /// fallback in InitPropertiesValues leaves it false.
        /// </summary>
        private bool _existDefaultValue = false;
        private bool _firstPresentation = true;             // Wird ben³tigt, um in der Nachbereitung zu ³berpr³fen, ob ein ValueChanged vorliegt
        private bool _valueSkipped = false;

        /// <summary>
        /// Static and shared by every Attribute instance, so all attributes with the same type id
        /// reuse one window manager; created lazily in CreateObjectPadControl and cleared in
        /// Dispose.
        /// </summary>
        private static Dictionary<string, TorvozoApplication.ObjectPadWindowManager> _objectPadWindowManagers;
        /// <summary>
        /// Static companion to _objectPadWindowManagers, one form per attribute type id; the form's
        /// UserControl is the pad control that UpdateExistingControl attaches to the data control
        /// manager.
        /// </summary>
        private static Dictionary<string, PresentationLayer.ObjectPadForm> _objectPadForms;

        #endregion Members

        #region Constructor

        /// <summary>
        /// Product-bound form; the quantity and index values are stored only to number the default
        /// picture file in CreateControl.
        /// </summary>
        public Attribute(Context context,
                                       TorvoZo.Windows.Forms.IWindowManager windowManager,
                                       ProductOperationView productOperationView,
                                       Services.AttributeTypeView attributeTypeView,
                                       int quantity,
                                       int indexQuantity,
                                       int additionalProductQuantity,
                                       int indexAdditionalProductQuantity)
        {
            this._context = context;
            this._productOperationView = productOperationView;
            this._attributeTypeView = attributeTypeView;
            this._quantity = quantity;
            this._indexQuantity = indexQuantity;
            this._additionalProductQuantity = additionalProductQuantity;
            this._indexAdditionalProductQuantity = indexAdditionalProductQuantity;
            this._windowManager = windowManager;

            // Must come after the assignments above because it reads AttributeTypeView to choose
            // the default and visibility.
            this.InitPropertiesValues();
        }

        /// <summary>
        /// Payment-bound form; the default picture name uses the payment operation id and the
        /// quantity fields keep their initializers.
        /// </summary>
        public Attribute(Context context,
                                       TorvoZo.Windows.Forms.IWindowManager windowManager,
                                       PaymentOperationView paymentOperationView,
                                       Services.AttributeTypeView attributeTypeView)
        {
            this._context = context;
            this._paymentOperationView = paymentOperationView;
            this._attributeTypeView = attributeTypeView;
            this._windowManager = windowManager;

            this.InitPropertiesValues();
        }

        /// <summary>
        /// B2B-customer-bound form; the default picture name uses the customer id.
        /// </summary>
        public Attribute(Context context,
                                       TorvoZo.Windows.Forms.IWindowManager windowManager,
                                       B2BCustomerView b2BCustomerView,
                                       Services.AttributeTypeView attributeTypeView)
        {
            this._context = context;
            this._b2BCustomerView = b2BCustomerView;
            this._attributeTypeView = attributeTypeView;
            this._windowManager = windowManager;
            
            this.InitPropertiesValues();
        }

        /// <summary>
        /// Unbound form; without an owner id, CreateControl names a default picture with a new
        /// Guid, so each created control gets a different file name.
        /// </summary>
        public Attribute(Context context,
                                       TorvoZo.Windows.Forms.IWindowManager windowManager,
                                       Services.AttributeTypeView attributeTypeView)
        {
            this._context = context;
            this._attributeTypeView = attributeTypeView;
            this._windowManager = windowManager;
            

            this.InitPropertiesValues();
        }

        #endregion Constructor

        #region Properties

        // (Schl³sselfeld)
        public ProductOperationView ProductOperationView
        {
            get { return this._productOperationView; }
        }

        // (Schl³sselfeld)
        public PaymentOperationView PaymentOperationView
        {
            get { return this._paymentOperationView; }
        }

        // (Schl³sselfeld)
        public B2BCustomerView B2BCustomerView
        {
            get { return this._b2BCustomerView; }
        }

        // (Schl³sselfeld)
        public Services.AttributeTypeView AttributeTypeView
        {
            get { return this._attributeTypeView; }
        }

        // (Schl³sselfeld)
        public int Quantity
        {
            get { return this._quantity; }
        }

        // (Schl³sselfeld)
        public int IndexQuantity
        {
            get { return this._indexQuantity; }
        }

        // (Schl³sselfeld)
        public int AdditionalProductQuantity
        {
            get { return this._additionalProductQuantity; }
        }

        // (Schl³sselfeld)
        /// <summary>
        /// Für eine Belegung bei mehreren Zuweisungen zu einem Produkt.
        /// </summary>
        public int IndexAdditionalProductQuantity
        {
            get { return this._indexAdditionalProductQuantity; }
        }

        /// <summary>
        /// conveys whether the value entered for this attribute should be applied to all quantities without presentation
        /// </summary>
        public bool ApplyToAll
        {
            get { return this._applyToAll; }
            set
            {
                // A Unique attribute must be entered separately for each unit, so for it the
                // assignment is dropped and ApplyToAll stays false.
                if ((this.AttributeTypeView.AttributeValueRestrictions & ValueRestrictionTypeEnum.Unique) != ValueRestrictionTypeEnum.Unique)
                    this._applyToAll = value;
            }
        }

        /// <summary>
        /// Referenz auf den Manager, der zum Control geh³rt.
        /// </summary>
        private IDataControlManager ControlManager
        {
            get { return this._controlManager; }
        }

        /// <summary>
        /// Referenz auf das Control.
        /// </summary>
        public Control Control
        {
            get
            {
                // Reading Control has a side effect for object-pad attributes:
                // UpdateExistingControl attaches or detaches the pad depending on whether the
                // control is on a form.
                if(this._control != null)
                    this.UpdateExistingControl();

                return this._control;
            }
        }

        /// <summary>
        /// Gibt an, ob der Wert des Controls ver‰ndert wurde.
        /// </summary>
        public bool Modified
        {
            get
            {
                // Takes the manager's flag only while a visible control exists; otherwise the last
                // stored flag is returned. Reading Control here can run UpdateExistingControl.
                if (this.AttributeTypeView != null && this.ControlMustBeShow && this.ControlManager != null && this.Control != null)
                    this._modified = this.ControlManager.Modified;

                return this._modified;
            }
            set
            {
                // Writes to the manager when a visible control exists, so the flag lives there;
                // otherwise the field keeps it until a control appears.
                if (this.AttributeTypeView != null && this.ControlMustBeShow && this.ControlManager != null && this.Control != null)
                    this.ControlManager.Modified = value;
                else
                    this._modified = value;
            }
        }

        /// <summary>
        /// Feld f³r den Wert des Attributes.
        /// </summary>
        public object Value
        {
            get
            {
                // Once a manager exists, the value is always taken from the control through
                // HelperClass; before CreateControl this returns the default from
                // InitPropertiesValues or whatever the setter stored.
                if (this.AttributeTypeView != null && this.ControlManager != null)
                    this._value = TorvozoApplication.HelperClass.GetAttributeValueFrom(this.AttributeTypeView, this.ControlManager);

                return this._value;
            }
            set
            {
                // Goes to the control only when manager, control and type view all exist and the
                // value is not null; a null value always takes the else branch and changes only
                // the field.
                if(this.ControlManager != null && this.Control != null && this.AttributeTypeView != null && value != null)
                {
                    // Scalar types pass the value to the manager unchanged.
                    if (this.AttributeTypeView is Services.StringAttributeTypeView || this.AttributeTypeView is Services.NumericAttributeTypeView || this.AttributeTypeView is Services.PictureAttributeTypeView
                            || this.AttributeTypeView is Services.DateAttributeTypeView || this.AttributeTypeView is Services.BooleanAttributeTypeView)
                        this.ControlManager.Value = value;
                    else if (this.AttributeTypeView is Services.ListAttributeTypeView || this.AttributeTypeView is Services.PerformanceAttributeTypeView || this.AttributeTypeView is Services.ObjectPadAttributeTypeView)
                    {
                        // List-like controls receive a PresentationLayer.ListItem built from the
                        // service-side ListItemView's Id and StringRepresentation; strings, such
                        // as free text outside the list, and other objects such as a ListItem from
                        // the pad pass through as they are.
                        if (value is ListItemView)
                        {
                            Torvozo.PresentationLayer.ListItem li = null; 
                            if (value != null)
                                li = new PresentationLayer.ListItem(((ListItemView)value).Id, ((ListItemView)value).StringRepresentation);
                            this.ControlManager.Value = li;
                        }
                        else if (value is string)
                            this.ControlManager.Value = (string)value;
                        else
                            this.ControlManager.Value = value;
                    }
                }
                else
                {
                    // Without a control the value lands in _value, but an attribute with the Read
                    // restriction keeps its default and the assignment is ignored.
                    if ((this.AttributeTypeView.AttributeValueRestrictions & ValueRestrictionTypeEnum.Read) != ValueRestrictionTypeEnum.Read)
                        // ReadOnly
                        this._value = value;
                }
            }
        }

        /// <summary>
        /// formatierter Wert für anzeigeorientierte Verwendung außerhalb des UI 
        /// insbesondere für den automatisierten Dialogablauf (mit simulierter Mensch- Maschine- Interaktion (MMI) bzw. einer Task) z.B. bei numerischen Attributen.
        /// </summary>
        public string FormatedValue
        {
            internal get
            {
                // Only numeric attributes with a built control report a formatted value; the
                // control is cast to ControlNumericData to reach its manager, and every other case
                // returns null.
                if (this.ControlManager != null && this.Control != null && this.AttributeTypeView != null && this.AttributeTypeView is Services.NumericAttributeTypeView)
                    return (this.Control as PresentationLayer.ControlNumericData).Manager.FormatedValue;

                return null;
            }
            set
            {
                // Lets an automated dialog feed the numeric control its formatted text; for other
                // types or before CreateControl the assignment is ignored.
                if (this.ControlManager != null && this.Control != null && this.AttributeTypeView != null && this.AttributeTypeView is Services.NumericAttributeTypeView)
                    (this.Control as PresentationLayer.ControlNumericData).Manager.FormatedValue = value;
            }
        }

        public bool ControlMustBeShow
        {
            get { return this._controlMustBeShow; }
            set
            {
                // Setting false also drops the reference to the control without disposing it, so
                // the next CreateControl builds a new one.
                this._controlMustBeShow = value;

                if (this._controlMustBeShow)
                {
                    // Setting true does not force visibility: Read attributes stay hidden and list
                    // types are re-evaluated below.
                    this._controlMustBeShow = (this.AttributeTypeView != null && (this.AttributeTypeView.AttributeValueRestrictions & ValueRestrictionTypeEnum.Read) != ValueRestrictionTypeEnum.Read);
                    if (this.AttributeTypeView is Services.ListAttributeTypeView)
                    {
                        Services.ListAttributeTypeView aTV = (Services.ListAttributeTypeView)this.AttributeTypeView;
                        // For a list without free-text input: an empty or null list shows the
                        // control only when the attribute is Mandatory; exactly one item hides it,
                        // because InitPropertiesValues already chose that item; two or more leave
                        // it shown. Example: a List of length 1 gives false, length 3 gives true.
                        if (aTV != null && !aTV.ValueOutsideListAuthorized)
                        {
                            if (aTV.List == null || (aTV.List != null && aTV.List.Length == 0))
                                this._controlMustBeShow = ((this.AttributeTypeView.AttributeValueRestrictions & ValueRestrictionTypeEnum.Mandatory) == ValueRestrictionTypeEnum.Mandatory);
                            else if (aTV.List.Length == 1)
                                this._controlMustBeShow = false;
                        }
                    }
                    else if (this.AttributeTypeView is Services.PerformanceAttributeTypeView)
                    {
                        // Same rules as the list case, but free-text input is not considered for
                        // performance attributes.
                        Services.PerformanceAttributeTypeView aTV = (Services.PerformanceAttributeTypeView)this.AttributeTypeView;
                        if (aTV != null)
                        {
                            if (aTV.List == null || (aTV.List != null && aTV.List.Length == 0))
                                this._controlMustBeShow = ((this.AttributeTypeView.AttributeValueRestrictions & ValueRestrictionTypeEnum.Mandatory) == ValueRestrictionTypeEnum.Mandatory);
                            else if (aTV.List.Length == 1)
                                this._controlMustBeShow = false;
                        }
                    }
                    // Services.ObjectPadAttributeTypeView wird standardmäßig angezeigt (ggf. als Lesezugriff) wegen der Aktion mit dem PAD
                }
                else
                    this._control = null;
            }
        }

        /// <summary>
        /// Gibt an, ob ein DefaultValue existiert, das benutzt werden soll (true bedeutet ja).
        /// </summary>
        public bool ExistDefaultValue
        {
            get { return this._existDefaultValue; }
        }

        /// <summary>
        /// Gibt an, ob das Control bereits einmalig im Zuge der Vorbereitung angezeigt wurde, um in der Nachbereitung zu ³berpr³fen, ob ein ValueChanged vorliegt.
        /// </summary>
        public bool FirstPresentation
        {
            get { return this._firstPresentation; }
            set { this._firstPresentation = value; }
        }

        /// <summary>
        /// Gibt an, ob im Bearbeitungsfall das überspringen des Attributs im Zuge eines Dialogs gewünscht/akzeptiert wird.
        /// </summary>
        public bool ValueSkipped
        {
            get { return this._valueSkipped; }
            set
            {
                // A Mandatory attribute can never be skipped, so the flag is forced back to false
                // and the label is left unchanged.
                if (this.AttributeTypeView != null && (this.AttributeTypeView.AttributeValueRestrictions & ValueRestrictionTypeEnum.Mandatory) != ValueRestrictionTypeEnum.Mandatory)
                {
                    this._valueSkipped = value;

                    // The label text depends on the skipped state, so it is refreshed whenever the
                    // flag changes.
                    this.UpdateControlLabel();  // Hinweis auf optionale Eingabe
                }
                else    // Attribut ist Pflicht
                    this._valueSkipped = false;
            }
        }
        #endregion Properties

        #region Methods

        /// <summary>
        /// Label des Controls wird geflegt (Asterisk, evtl. Hinweis auf optionale Eingabe (Eingabe kann ³bersprungen werden)).
        /// </summary>
        private void UpdateControlLabel()
        {
            if (this.AttributeTypeView != null &&  this.ControlManager != null && this.Control != null)
            {
                // HelperClass composes the label from the type view and the skipped state; nothing
                // happens before CreateControl because there is no manager to name.
                this.ControlManager.Name = TorvozoApplication.HelperClass.GetAttributeTypeViewLabel(this.AttributeTypeView, this.ValueSkipped);
            }
        }

        /// <summary>
        /// Init der Values
        /// </summary>
        private void InitPropertiesValues()
        {
            // Value einstellen
            if (this.AttributeTypeView != null)
            {
                // Defaults are chosen per concrete type view. For lists the preference is: a
                // DefaultValue whose Id matches an item in List, then a non-empty free-text
                // default if values outside the list are allowed, then the first list item. Only
                // the first two set _existDefaultValue. Example: DefaultValue Id 7 with list Ids 3
                // and 5 does not match, so without free text _value becomes the item with Id 3 and
                // _existDefaultValue stays false.
                if (this.AttributeTypeView is Services.ListAttributeTypeView)
                {
                    Services.ListAttributeTypeView aTV = (Services.ListAttributeTypeView)this.AttributeTypeView;

                    bool defaultValueFound = false;

                    // Derzeit auswählen, falls vorhanden/vorgesehen
                    if (aTV.DefaultValue != null && aTV.DefaultValue is Services.ListItemView)
                    {
                        if (aTV.List != null && aTV.List.Length > 0)
                            foreach (Services.ListItemView item in aTV.List)
                            {
                                // Matching is by Id only, and null entries in the list are
                                // skipped.
                                if (item != null && item.Id == ((Services.ListItemView)aTV.DefaultValue).Id)
                                {
                                    defaultValueFound = true;
                                    break;
                                }
                            }
                        // wenn im ³bergebende DefaultValue vorgegeben ist
                        if (defaultValueFound)
                        {
                            this._value = aTV.DefaultValue;
                            this._existDefaultValue = true;
                        }
                    }

                    // Free text counts as a default only when its ToString is non-empty; it is
                    // stored as a string, which ValueIsValid later checks against the
                    // ValueOutsideList length limits.
                    if (!defaultValueFound && aTV.ValueOutsideListAuthorized && aTV.ValueOutsideList != null && aTV.ValueOutsideList.DefaultValue != null && aTV.ValueOutsideList.DefaultValue.ToString() != string.Empty)
                    {
                        this._value = aTV.ValueOutsideList.DefaultValue.ToString();
                        this._existDefaultValue = true;
                        defaultValueFound = true;
                    }

                    // ansonsten erstes Element als Default auswählen
                    if (!defaultValueFound)
                        if (aTV.List != null && aTV.List.Length > 0)
                            this._value = aTV.List[0];
                }
                 else if (this.AttributeTypeView is Services.PerformanceAttributeTypeView)
                {
                    // Same preference as the list case minus the free-text step: a matching
                    // DefaultValue, otherwise the first list item without marking a default.
                    Services.PerformanceAttributeTypeView aTV = (Services.PerformanceAttributeTypeView)this.AttributeTypeView;

                    bool defaultValueFound = false;

                    // Derzeit auswählen, falls vorhanden/vorgesehen
                    if (aTV.DefaultValue != null && aTV.DefaultValue is Services.ListItemView)
                    {
                        if (aTV.List != null && aTV.List.Length > 0)
                            foreach (Services.ListItemView item in aTV.List)
                            {
                                if (item != null && item.Id == ((Services.ListItemView)aTV.DefaultValue).Id)
                                {
                                    defaultValueFound = true;
                                    break;
                                }
                            }
                        // wenn im ³bergebende DefaultValue vorgegeben ist
                        if (defaultValueFound)
                        {
                            this._value = aTV.DefaultValue;
                            this._existDefaultValue = true;
                        }
                    }

                    // ansonsten erstes Element als Default auswählen
                    if (!defaultValueFound)
                        if (aTV.List != null && aTV.List.Length > 0)
                            this._value = aTV.List[0];

                }
                
                else if (this.AttributeTypeView is Services.StringAttributeTypeView)
                {
                    // Stored as a string; an empty string does not count as a default.
                    Services.StringAttributeTypeView aTV = (Services.StringAttributeTypeView)this.AttributeTypeView;

                    if (aTV.DefaultValue != null && aTV.DefaultValue.ToString() != string.Empty)
                    {
                        this._value = aTV.DefaultValue.ToString();
                        this._existDefaultValue = true;
                    }
                }
                else if (this.AttributeTypeView is Services.NumericAttributeTypeView)
                {
                    Services.NumericAttributeTypeView aTV = (Services.NumericAttributeTypeView)this.AttributeTypeView;

                    if (aTV.DefaultValue != null && aTV.DefaultValue.ToString() != string.Empty)
                    {
                        try
                        {
                            // decimal.Parse uses the current culture, so "1,5" reads as 1.5 under
                            // a culture with a decimal comma; a string that does not parse leaves
                            // _value null and no default is marked.
                            this._value = decimal.Parse(aTV.DefaultValue.ToString());
                            this._existDefaultValue = true;
                        }
                        catch
                        {

                        }
                    }
                }
                else if (this.AttributeTypeView is Services.PictureAttributeTypeView)
                {
                    Services.PictureAttributeTypeView aTV = (Services.PictureAttributeTypeView)this.AttributeTypeView;

                    if (aTV.DefaultValue != null && aTV.DefaultValue.ToString() != string.Empty)
                    {
                        // The default is a file name string; whether that file exists is checked
                        // only in ValueIsValid for Mandatory attributes.
                        this._value = aTV.DefaultValue.ToString();
                        this._existDefaultValue = true;
                    }
                    else
                    {
                        // Bilder m³ssen den Value eingetragen bekommen, da er in Parent zwingend abgefragt wird, so dass AttributeHandling nicht m÷glich w¸re
                        this._value = string.Empty; 
                    }
                }
                else if (this.AttributeTypeView is Services.ObjectPadAttributeTypeView)
                {
                    // Any ListItemView default is accepted as is; unlike lists there is no list to
                    // check its Id against.
                    Services.ObjectPadAttributeTypeView aTV = (Services.ObjectPadAttributeTypeView)this.AttributeTypeView;

                    if (aTV.DefaultValue != null && aTV.DefaultValue is Services.ListItemView)
                    {
                        this._value = aTV.DefaultValue;
                        this._existDefaultValue = true;
                    }
                }
                else if (this.AttributeTypeView is Services.DateAttributeTypeView)
                {
                    Services.DateAttributeTypeView aTV = (Services.DateAttributeTypeView)this.AttributeTypeView;

                    if (aTV.DefaultValue != null && aTV.DefaultValue.ToString() != string.Empty)
                    {
                        try
                        {
                            // Parsed with DateTime.Parse under the current culture; on failure the
                            // value stays null and no default is marked.
                            this._value = DateTime.Parse(aTV.DefaultValue.ToString());
                            this._existDefaultValue = true;
                        }
                        catch
                        {

                        }
                    }
                }
                else if (this.AttributeTypeView is Services.BooleanAttributeTypeView)
                {
                    Services.BooleanAttributeTypeView aTV = (Services.BooleanAttributeTypeView)this.AttributeTypeView;

                    if (aTV.DefaultValue != null && aTV.DefaultValue.ToString() != string.Empty)
                    {
                        // Boolean defaults are kept as their string form rather than parsed.
                        this._value = aTV.DefaultValue.ToString();
                        this._existDefaultValue = true;
                    }
                }
            }

            // Control anzeigen oder nicht?
            this._controlMustBeShow = (this.AttributeTypeView != null && (this.AttributeTypeView.AttributeValueRestrictions & ValueRestrictionTypeEnum.Read) != ValueRestrictionTypeEnum.Read);
            // Visibility at construction: Read hides the control, and a list or performance list
            // with zero or one items hides it too, unless a list allows free text. A null list
            // leaves the control visible. Unlike the ControlMustBeShow setter, an empty list is
            // hidden here even for a Mandatory attribute.
            if (this.AttributeTypeView is Services.ListAttributeTypeView)
            {
                Services.ListAttributeTypeView aTV = (Services.ListAttributeTypeView)this.AttributeTypeView;

                if (aTV != null)
                    if (aTV.List != null)
                        if (aTV.List.Length <= 1 && !aTV.ValueOutsideListAuthorized)
                            this._controlMustBeShow = false;
            }
            else if (this.AttributeTypeView is Services.PerformanceAttributeTypeView)
            {
                // Performance attributes hide the control for a list of zero or one items,
                // whatever the restrictions say.
                Services.PerformanceAttributeTypeView aTV = (Services.PerformanceAttributeTypeView)this.AttributeTypeView;

                if (aTV != null)
                    if (aTV.List != null)
                        if (aTV.List.Length <= 1)
                            this._controlMustBeShow = false;
            }
        }

        /// <summary>
        /// Methode, um das Control je nach Attributtyp anzulegen.
        /// </summary>
        public void CreateControl()
        {
            // Does nothing if a control already exists or the attribute is Read; reading Control
            // here may already run UpdateExistingControl on an existing object-pad control.
            if (this.Control == null && this.AttributeTypeView != null && (this.AttributeTypeView.AttributeValueRestrictions & ValueRestrictionTypeEnum.Read) != ValueRestrictionTypeEnum.Read)
            {
                // Marks the upcoming display as the first one so that FirstPresentation can later
                // be compared to detect a value change.
                this._firstPresentation = true;
                // Pictureattributtyp bekommt den default wert 
                if (this.AttributeTypeView is Services.PictureAttributeTypeView)
                {
                    // Without a configured picture name, one is derived from the type id plus the
                    // owner. For a product the number is AdditionalProductQuantity × IndexQuantity
                    // + IndexAdditionalProductQuantity + 1. Example: additional quantity 2, unit
                    // index 1, additional index 0 gives 2×1+0+1 = 3, so the name is
                    // "{Id}_{productId}_3.jpg".
                    string defaultPictureFilename = (string)this.AttributeTypeView.DefaultValue;
                    if (string.IsNullOrEmpty(defaultPictureFilename))
                    {
                        defaultPictureFilename = this.AttributeTypeView.Id;
                        if (this.ProductOperationView != null)
                        {
                            int pictureNumber = this.AdditionalProductQuantity * IndexQuantity + IndexAdditionalProductQuantity + 1;
                            defaultPictureFilename += "_" + this.ProductOperationView.Id + "_" + pictureNumber.ToString() + ".jpg";
                        }
                        else if (this.PaymentOperationView != null)
                        {
                            defaultPictureFilename += "_" + this.PaymentOperationView.Id + ".jpg";
                        }
                        else if (this.B2BCustomerView != null)
                        {
                            defaultPictureFilename += "_" + this.B2BCustomerView.Id + ".jpg";
                        }
                        else
                        {
                            // With no owner there is no id to build from, so a new Guid keeps the
                            // name distinct.
                            defaultPictureFilename += "_" + Guid.NewGuid().ToString() + ".jpg";
                        }
                        // Written back to the type view so later reads of DefaultValue, including
                        // another CreateControl call on the same view, see this name instead of
                        // deriving a new one.
                        this.AttributeTypeView.DefaultValue = defaultPictureFilename;
                    }
                }

                if ((this.AttributeTypeView is Services.ObjectPadAttributeTypeView))
                {
                    Services.ObjectPadAttributeTypeView aTV = (Services.ObjectPadAttributeTypeView)this.AttributeTypeView;
                    // Object-pad attributes use their own HelperClass factory; both factories
                    // return the control and fill _controlManager through the out parameter.
                    this._control = TorvozoApplication.HelperClass.GetObjectPadControlFromAttributeType(this._windowManager, aTV, out this._controlManager);
                }
                else
                this._control = TorvozoApplication.HelperClass.GetControlFromAttributeType(this._windowManager, this.AttributeTypeView, out this._controlManager);

                // Runs after the manager exists, since UpdateControlLabel sets the name on the
                // manager.
                this.UpdateControlLabel();

            }
        }

        /// <summary>
        /// ³berpr³ft, ob der Value g³ltig ist.
        /// </summary>
        public bool ValueIsValid()
        {
            // Starts as valid and only flips on a detected violation. A skipped attribute is
            // accepted without checks unless it is Read. Value is read several times below and
            // comes from the control once one exists.
            bool isValid = true;

            // Pr³fungen nur durchf³hren, wenn das Attribut nicht explizit ³bersprungen wurde
            if (!this.ValueSkipped || (this.AttributeTypeView.AttributeValueRestrictions & ValueRestrictionTypeEnum.Read) == ValueRestrictionTypeEnum.Read)
            {
                // Pflichtangabe
                if (this.Value == null || this.Value.ToString() == string.Empty)
                {
                    // An empty value fails only for Mandatory attributes; an optional empty value
                    // is valid and skips all type-specific checks.
                    if ((this.AttributeTypeView.AttributeValueRestrictions & ValueRestrictionTypeEnum.Mandatory) == ValueRestrictionTypeEnum.Mandatory)
                        isValid = false;
                }
                // StringAttributetype
                else if (this.AttributeTypeView is Services.StringAttributeTypeView && (this.AttributeTypeView as Services.StringAttributeTypeView) != null)
                {
                    // A MinLength or MaxLength of 0 or less disables that bound. Example:
                    // MinLength 3 rejects "ab"; MaxLength 5 rejects "abcdef".
                    Services.StringAttributeTypeView attributeTypeView = (Services.StringAttributeTypeView)this.AttributeTypeView;
                    string value = this.Value != null ? this.Value.ToString() : string.Empty;
                    if (attributeTypeView.MinLength > 0 && !String.IsNullOrEmpty(value) && value.Length < attributeTypeView.MinLength)
                        isValid = false;
                    if (attributeTypeView.MaxLength > 0 && !String.IsNullOrEmpty(value) && value.Length > attributeTypeView.MaxLength)
                        isValid = false;

                    // RegularStringAttributetype
                    if (this.AttributeTypeView is Services.RegularStringAttributeTypeView && (this.AttributeTypeView as Services.RegularStringAttributeTypeView) != null)
                    {
                        // Regular-expression attributes are checked inside the string branch, so
                        // they also get the length bounds above; a null Expression skips the
                        // pattern check.
                        Services.RegularStringAttributeTypeView regAtt = (Services.RegularStringAttributeTypeView)this.AttributeTypeView;
                        if (regAtt.Expression != null && !regAtt.Expression.IsMatch(value))
                            isValid = false;
                    }
                }
                // NumericAttributetype
                else if (this.AttributeTypeView is Services.NumericAttributeTypeView && (this.AttributeTypeView as Services.NumericAttributeTypeView) != null)
                {
                    Services.NumericAttributeTypeView AttributeTypeView = (Services.NumericAttributeTypeView)this.AttributeTypeView;
                    string value = this.Value != null ? this.Value.ToString() : string.Empty;
                    if (value != null && value != string.Empty)
                    {
                        try
                        {
                            // All three numeric kinds are parsed as decimal and compared with
                            // MinValue and MaxValue inclusively, so a value equal to either bound
                            // passes; text that does not parse makes the value invalid, and a
                            // NumericType outside these three cases passes.
                            switch (AttributeTypeView.NumericType)
                            {
                                case Services.NumericAttributeTypeEnum.Decimal:
                                    decimal value1 = decimal.Parse(value);
                                    if (value1 < AttributeTypeView.MinValue || value1 > AttributeTypeView.MaxValue)
                                        isValid = false;
                                    break;

                                case Services.NumericAttributeTypeEnum.Float:
                                    decimal value2 = decimal.Parse(value);
                                    if (value2 < AttributeTypeView.MinValue || value2 > AttributeTypeView.MaxValue)
                                        isValid = false;
                                    break;

                                case Services.NumericAttributeTypeEnum.Integer:
                                    decimal value3 = decimal.Parse(value);
                                    if (value3 < AttributeTypeView.MinValue || value3 > AttributeTypeView.MaxValue)
                                        isValid = false;
                                    break;
                            }
                        }
                        catch
                        {
                            isValid = false;
                        }
                    }
                }
                // ListAttributetype
                else if (this.AttributeTypeView is Services.ListAttributeTypeView && (this.AttributeTypeView as Services.ListAttributeTypeView) != null)
                {
                    // String values are free text and, when values outside the list are allowed,
                    // must lie within the ValueOutsideList MinLength and MaxLength inclusive; list
                    // items and other objects pass without further checks.
                    Services.ListAttributeTypeView AttributeTypeView = (Services.ListAttributeTypeView)this.AttributeTypeView;
                    object value = Value;
                    if (value == null)
                        isValid = false;
                    else
                    {
                        if (value is string)
                        {
                            string sValue1 = (string)value;
                            if (AttributeTypeView.ValueOutsideListAuthorized && (sValue1.Length < AttributeTypeView.ValueOutsideList.MinLength || sValue1.Length > AttributeTypeView.ValueOutsideList.MaxLength))
                                isValid = false;
                        }
                    }
                }
                // DateAttributetype
                else if (this.AttributeTypeView is Services.DateAttributeTypeView && (this.AttributeTypeView as Services.DateAttributeTypeView) != null)
                {
                    Services.DateAttributeTypeView AttributeTypeView = (Services.DateAttributeTypeView)this.AttributeTypeView;
                    string value = this.Value != null ? this.Value.ToString() : string.Empty;
                    if (value != null && value != string.Empty)
                    {
                        try
                        {
                            // Parsed under the current culture and compared inclusively with
                            // MinValue and MaxValue; text that does not parse is invalid.
                            DateTime value2 = DateTime.Parse(value);
                            if (value2 < AttributeTypeView.MinValue || value2 > AttributeTypeView.MaxValue)
                                isValid = false;
                        }
                        catch
                        {
                            isValid = false;
                        }
                    }
                }
                // PictureAttributetype
                else if (this.AttributeTypeView is Services.PictureAttributeTypeView && (this.AttributeTypeView as Services.PictureAttributeTypeView) != null)
                {
                    Services.PictureAttributeTypeView AttributeTypeView = (Services.PictureAttributeTypeView)this.AttributeTypeView;
                    string value = this.Value != null ? this.Value.ToString() : string.Empty;
                    // Only a Mandatory picture must exist as a file at PicturePath combined with
                    // the value; an optional picture is never checked on disk.
                    if ((this.AttributeTypeView.AttributeValueRestrictions & ValueRestrictionTypeEnum.Mandatory) == ValueRestrictionTypeEnum.Mandatory)
                        if (!File.Exists(Path.Combine(AttributeTypeView.PicturePath, value)))
                            isValid = false;
                }



            }


            return isValid;
        }

        /// <summary>
        /// Only for object-pad attributes; forwards FinishProcess to every shared window manager,
        /// including those created for other attribute type ids.
        /// </summary>
        internal void FinishProcess()
        {
            if ((this.AttributeTypeView is Services.ObjectPadAttributeTypeView) && !this._finishProcessWasDone)
            {
                if (_objectPadWindowManagers != null && _objectPadWindowManagers.Count > 0)
                {
                    foreach (TorvozoApplication.ObjectPadWindowManager objectPadWindowManager in _objectPadWindowManagers.Values)
                    {
                        this._finishProcessWasDone = true;
                        objectPadWindowManager.FinishProcess();
                    }
                }
            }
        }

        /// <summary>
        /// Builds or reuses the shared pad for this attribute type id: first the window manager,
        /// created with the current login, then a form wrapping it, and returns that form's
        /// UserControl as the pad control. It returns null for other attribute types or when no
        /// window manager could be created.
        /// </summary>
        private TorvoZo.Windows.Forms.ObjectPadControl CreateObjectPadControl()
        {
            if ((this.AttributeTypeView is Services.ObjectPadAttributeTypeView))
            {
                Services.ObjectPadAttributeTypeView aTV = (Services.ObjectPadAttributeTypeView)this.AttributeTypeView;

                if (_objectPadWindowManagers == null)
                    _objectPadWindowManagers = new Dictionary<string, TorvozoApplication.ObjectPadWindowManager>();

                if (!_objectPadWindowManagers.ContainsKey(aTV.Id))
                {
                    TorvozoApplication.ObjectPadWindowManager objectPadWindowManager = HelperClass.CreateObjectPadWindowManagerFromAttribute(this._context.Login.GetServicesLogin(), aTV);
                    // A null manager is not stored, so the next call tries to create it again, and
                    // no form is created for that id.
                    if(objectPadWindowManager != null)
                    _objectPadWindowManagers[aTV.Id] = objectPadWindowManager;
                }

                if (_objectPadForms == null)
                    _objectPadForms = new Dictionary<string, PresentationLayer.ObjectPadForm>();

                if (!_objectPadForms.ContainsKey(aTV.Id))
                    if (_objectPadWindowManagers.ContainsKey(aTV.Id))
                    {
                        PresentationLayer.ObjectPadForm opf = new PresentationLayer.ObjectPadForm(_objectPadWindowManagers[aTV.Id]);
                        if (opf != null)
                            _objectPadForms[aTV.Id] = opf;
                    }

                // Every instance with the same attribute type id receives the same control
                // instance from the shared form.
                if (_objectPadForms.ContainsKey(aTV.Id))
                    return (TorvoZo.Windows.Forms.ObjectPadControl)_objectPadForms[aTV.Id].UserControl;
            }
            return null;
        }

        // Wird benötigt, um den Zustand (nach einem IntialUndock einer Pad in einer Application) zwischen !=null oder ==null wander zu können
        private void UnselectGridViewSelection(Control myControl, IObjectPadManager opm)
        {
            // Walks the control tree depth-first and stops at the first Grid whose main view is a
            // GridView. There it clears all selected rows and the pad's SelectedIds while this
            // instance's handler is detached, so ObjectPad_SelectedIdsChanged does not run through
            // this subscription during the reset.
            if (myControl == null)
                return;

            if (myControl is Grid)
            {
                Grid myGrid = (Grid)myControl;
                if (myGrid.MainView is DevExpress.XtraGrid.Views.Grid.GridView)
                {
                    DevExpress.XtraGrid.Views.Grid.GridView gridView = (DevExpress.XtraGrid.Views.Grid.GridView)myGrid.MainView;

                    if (opm != null)
                    {

                        // Detached before the rows are unselected and reattached afterwards, so
                        // the handler is attached again when the method returns through this
                        // branch.
                        opm.SelectedIdsChanged -= new EventHandler(ObjectPad_SelectedIdsChanged);
                        if (opm != null && gridView.SelectedRowsCount > 0)
                            foreach (int modelHandle in gridView.GetSelectedRows())
                                gridView.UnselectRow(modelHandle);

	                    opm.SelectedIds = null;
                        opm.SelectedIdsChanged += new EventHandler(ObjectPad_SelectedIdsChanged);
                        return;
                    }
                }
            }

            // Controls that are not a matching grid are searched through their children; the
            // search ends quietly when no grid is found.
            if (myControl.Controls != null && myControl.Controls.Count > 0)
                foreach (Control subControl in myControl.Controls)
                    this.UnselectGridViewSelection(subControl, opm);
        }

        /// <summary>
        /// Copies the pad's first selected object into Value, but only while the data control is
        /// still on a form; a selection arriving after the dialog has gone is ignored.
        /// </summary>
        private void ObjectPad_SelectedIdsChanged(object sender, EventArgs e)
        {
            if (this.AttributeTypeView is Services.ObjectPadAttributeTypeView)
                if (this._controlManager is IObjectPadStringDataControlManager)
                    if (this._control != null)
                    {
                        IObjectPadStringDataControlManager mgr = (IObjectPadStringDataControlManager)this._controlManager;
                        if (mgr != null && mgr.ObjectPadControl != null && mgr.ObjectPadControl.ObjectPadManager != null && mgr.ObjectPadControl.ObjectPadManager is TorvozoApplication.ObjectPadWindowManager)
                            // wenn aktueller Dialog noch da ist (ziel verschwindet, wenn eine neue Nachbearbeitung startet (Ident))
                            if (this._control.FindForm() != null)
                            {
                                // No selection clears the manager's value directly; otherwise
                                // Value is set only when the manager does not already hold a
                                // ListItem with the same Id, which avoids rewriting an unchanged
                                // selection.
                                Services.ShortView shortView = ((TorvozoApplication.ObjectPadWindowManager)mgr.ObjectPadControl.ObjectPadManager).FirstSelectedObjectShortView;
                                if (shortView == null)
                                    this._controlManager.Value = null;
                                else
                                {
                                    if (mgr.Value == null || !(mgr.Value is PresentationLayer.ListItem) || ((PresentationLayer.ListItem)mgr.Value).Id != shortView.Id)
                                        this.Value = new PresentationLayer.ListItem(shortView.Id, shortView.StringRepresentation);
                                }
                            }
                    }
        }


        /// <summary>
        /// Das ausgewählte Control anlegen und einstellen.
        /// </summary>
        private void UpdateExistingControl()
        {
            // Keeps the shared pad control bound only while this attribute's control is shown on a
            // form. Off a form, the pad's selection is cleared, this handler is unsubscribed and
            // the pad is detached from the manager. On a form without a pad, the shared pad is
            // fetched or created, any stale selection is cleared and the handler is subscribed.
            if (this.AttributeTypeView is Services.ObjectPadAttributeTypeView)
                if (this._control != null)
                if (this._controlManager is IObjectPadStringDataControlManager)
                {
                    IObjectPadStringDataControlManager mgr = (IObjectPadStringDataControlManager)this._controlManager;

                    // Wird benötigt, um den Zustand (nach einem IntialUndock einer Pad in einer Application) zwischen !=null oder ==null wander zu können
                    System.Windows.Forms.Form parent = this._control.FindForm();
                    // The selection is cleared before detaching so that it does not carry over to
                    // the next attribute that picks up the same shared pad.
                    if (parent == null && mgr.ObjectPadControl != null)
                    {
                        TorvoZo.Windows.Forms.ObjectPadControl myControl = mgr.ObjectPadControl;

                        if (myControl.ObjectPadManager != null)
                        {
                            if (myControl.ObjectPadManager.SelectedIds != null && myControl.ObjectPadManager.SelectedIds.Length > 0)
                                this.UnselectGridViewSelection(myControl, myControl.ObjectPadManager);
                            myControl.ObjectPadManager.SelectedIdsChanged -= new EventHandler(ObjectPad_SelectedIdsChanged);
                        }


                        // Detaching lets a later read of Control, once the control is placed on a
                        // form, reach the attach branch again.
                        mgr.ObjectPadControl = null;

                    }
                    else if (parent != null && mgr.ObjectPadControl == null)
                    {
                        TorvoZo.Windows.Forms.ObjectPadControl myNewControl = CreateObjectPadControl();

                        if (myNewControl != null && myNewControl.ObjectPadManager != null)
                        {
                            if (myNewControl.ObjectPadManager.SelectedIds != null && myNewControl.ObjectPadManager.SelectedIds.Length > 0)
                                this.UnselectGridViewSelection(myNewControl, myNewControl.ObjectPadManager);

                            // Removing before adding keeps this instance subscribed once even if
                            // the attach branch runs repeatedly.
                            myNewControl.ObjectPadManager.SelectedIdsChanged -= new EventHandler(ObjectPad_SelectedIdsChanged);
                            myNewControl.ObjectPadManager.SelectedIdsChanged += new EventHandler(ObjectPad_SelectedIdsChanged);
                            mgr.ObjectPadControl = myNewControl;
                        }
                    }
                }
        }

        /// <summary>
        /// Acts only when a control exists; reading Control here can first run
        /// UpdateExistingControl. It disposes every shared pad form and window manager for all
        /// attribute type ids and empties both dictionaries, so the next CreateObjectPadControl
        /// builds them anew. It then disposes this instance's control and manager.
        /// </summary>
        public void Dispose()
        {
            if (this.AttributeTypeView != null && this.ControlManager != null && this.Control != null)
            {
                if (_objectPadForms != null && _objectPadForms.Count > 0)
                {
                    foreach (PresentationLayer.ObjectPadForm objectPadForm in _objectPadForms.Values)
                        objectPadForm.Dispose();
                    _objectPadForms.Clear();
                }

                if (_objectPadWindowManagers != null && _objectPadWindowManagers.Count > 0)
                {
                        foreach (TorvozoApplication.ObjectPadWindowManager objectPadWindowManager in _objectPadWindowManagers.Values)
                        {
                                // The handler is removed before the manager is disposed, so this
                                // instance does not stay referenced by the manager's event.
                                objectPadWindowManager.SelectedIdsChanged -= new EventHandler(ObjectPad_SelectedIdsChanged);
                                objectPadWindowManager.Dispose();
                        }
                    _objectPadWindowManagers.Clear();
                }

                    // Both fields are nulled after disposal so that Value, Modified and Control
                    // fall back to their no-control behaviour.
                    this.Control.Dispose();
                    this._control = null;
                    this.ControlManager.Dispose();
                    this._controlManager = null;
            }
        }

        #endregion Methods
    }
}
