/*
 * Wraps an OrderView as an editable, storable order. Property getters read straight from the
 * wrapped view, and setters write into it, calling OnPropertyChanged only when the value actually
 * changes. Save, Delete, Retrieve and Clone go through OrderServiceManager. Save and Delete first
 * ask for the user's right on the order's short view, and they show each validation result in the
 * owning window. A save in which no validation failed leaves the order's Id in a static property
 * shared by all orders. Static helpers convert an Order or an OrderView into the lighter view
 * types.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using Torvozo.Services;
using Torvozo.CRMServices;
using Torvozo.Application;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    internal class Order: StorableObject, INotifyPropertyChanged
    {
        #region Fields

        /// <summary>
        /// Backing store shared by every Order instance; only a Save in which no validation failed
        /// writes it, and nothing in this class clears it.
        /// </summary>
        private static string _lastSavedObjectIdToSelect;
        /// <summary>
        /// Login passed to every OrderServiceManager call made here, for rights checks and
        /// persistence.
        /// </summary>
        private readonly LoginView _login;
        /// <summary>
        /// Window that shows the validation messages from Save and Delete; it is also handed on to
        /// clones.
        /// </summary>
        private readonly IWindowManager _windowManagerOwner;

        /// <summary>
        /// Source of every property value; it is never null, because the constructor, Retrieve and
        /// Clone each fall back to a new OrderView.
        /// </summary>
        private OrderView _orderView;
        /// <summary>
        /// Operation lines kept apart from the view; only Save reads them, passing them to
        /// UpdateOrderOperations, and the constructor, Retrieve and Clone never fill them.
        /// </summary>
        private OrderOperationView[] _operations;

        #endregion

        #region Properties

        internal static string LastSavedObjectIdToSelect
        {
            get { return _lastSavedObjectIdToSelect; }
            set { _lastSavedObjectIdToSelect = value; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// A null view is replaced by a new empty OrderView, so the getters can dereference it
        /// without checks.
        /// </summary>
        public Order(IWindowManager windowManagerOwner, LoginView login, OrderView orderView)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            _orderView = (orderView != null) ? orderView : new OrderView();
        }

        #endregion

        #region Class Properties

        /// <summary>
        /// Read-only here; the id only ever comes from the wrapped view.
        /// </summary>
        public string Id
        {
            get
            {
                return _orderView.Id;
            }
        }

        /// <summary>
        /// Every settable property from here through CountryId follows one pattern: compare with
        /// the current value, and only on a difference write into the view and call
        /// OnPropertyChanged with the property's own name. Strings compare by value, so assigning
        /// an equal string raises nothing, while null and an empty string count as different.
        /// </summary>
        public string B2CCustomerId
        {
            get
            {
                return _orderView.B2CCustomerId;
            }
            set
            {
                if (value != B2CCustomerId)
                {
                    _orderView.B2CCustomerId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("B2CCustomerId"));
                }
            }
        }

        public string B2BCustomerId
        {
            get
            {
                return _orderView.B2BCustomerId;
            }
            set
            {
                if (value != B2BCustomerId)
                {
                    _orderView.B2BCustomerId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerId"));
                }
            }
        }

        public string Voucher
        {
            get
            {
                return _orderView.Voucher;
            }
            set
            {
                if (value != Voucher)
                {
                    _orderView.Voucher = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Voucher"));
                }
            }
        }

        public OrderStatusEnum Status
        {
            get
            {
                return _orderView.Status;
            }
            set
            {
                if (value != Status)
                {
                    _orderView.Status = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Status"));
                }
            }
        }

        public DateTime RegistrationDate
        {
            get
            {
                return _orderView.RegistrationDate;
            }
            set
            {
                if (value != RegistrationDate)
                {
                    _orderView.RegistrationDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("RegistrationDate"));
                }
            }
        }

        public string InternalReference
        {
            get
            {
                return _orderView.InternalReference;
            }
            set
            {
                if (value != InternalReference)
                {
                    _orderView.InternalReference = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("InternalReference"));
                }
            }
        }

        public string ExternalReference
        {
            get
            {
                return _orderView.ExternalReference;
            }
            set
            {
                if (value != ExternalReference)
                {
                    _orderView.ExternalReference = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ExternalReference"));
                }
            }
        }

        public string Comment
        {
            get
            {
                return _orderView.Comment;
            }
            set
            {
                if (value != Comment)
                {
                    _orderView.Comment = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Comment"));
                }
            }
        }

        public DateTime IssuingDate
        {
            get
            {
                return _orderView.IssuingDate;
            }
            set
            {
                if (value != IssuingDate)
                {
                    _orderView.IssuingDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("IssuingDate"));
                }
            }
        }

        public string SourceId
        {
            get
            {
                return _orderView.SourceId;
            }
            set
            {
                if (value != SourceId)
                {
                    _orderView.SourceId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("SourceId"));
                }
            }
        }

        public string RejectionReasonId
        {
            get
            {
                return _orderView.RejectionReasonId;
            }
            set
            {
                if (value != RejectionReasonId)
                {
                    _orderView.RejectionReasonId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("RejectionReasonId"));
                }
            }
        }

        public string LocationId
        {
            get
            {
                return _orderView.LocationId;
            }
            set
            {
                if (value != LocationId)
                {
                    _orderView.LocationId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("LocationId"));
                }
            }
        }

        public DateTime OrderDate
        {
            get
            {
                return _orderView.OrderDate;
            }
            set
            {
                if (value != OrderDate)
                {
                    _orderView.OrderDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("OrderDate"));
                }
            }
        }

        public DateTime DeliveryDate
        {
            get
            {
                return _orderView.DeliveryDate;
            }
            set
            {
                if (value != DeliveryDate)
                {
                    _orderView.DeliveryDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("DeliveryDate"));
                }
            }
        }

        public bool DeliveryDateUnknown
        {
            get
            {
                return _orderView.DeliveryDateUnknown;
            }
            set
            {
                if (value != DeliveryDateUnknown)
                {
                    _orderView.DeliveryDateUnknown = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("DeliveryDateUnknown"));
                }
            }
        }

        public OrderConformityStatusEnum ConformityStatus
        {
            get
            {
                return _orderView.ConformityStatus;
            }
            set
            {
                if (value != _orderView.ConformityStatus)
                {
                    _orderView.ConformityStatus = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ConformityStatus"));
                }
            }
        }

        public OrderDeliveryModeEnum DeliveryMode
        {
            get
            {
                return _orderView.DeliveryMode;
            }
            set
            {
                if (value != DeliveryMode)
                {
                    _orderView.DeliveryMode = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("DeliveryMode"));
                }
            }
        }

        public string DeliveryContactId
        {
            get
            {
                return _orderView.DeliveryContactId;
            }
            set
            {
                if (value != _orderView.DeliveryContactId)
                {
                    _orderView.DeliveryContactId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("DeliveryContactId"));
                }
            }
        }

        public string Address1
        {
            get
            {
                return _orderView.Address1;
            }
            set
            {
                if (value != Address1)
                {
                    _orderView.Address1 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Address1"));
                }
            }
        }

        public string Address2
        {
            get
            {
                return _orderView.Address2;
            }
            set
            {
                if (value != Address2)
                {
                    _orderView.Address2 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Address2"));
                }
            }
        }

        public string Address3
        {
            get
            {
                return _orderView.Address3;
            }
            set
            {
                if (value != Address3)
                {
                    _orderView.Address3 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Address3"));
                }
            }
        }

        public string Address4
        {
            get
            {
                return _orderView.Address4;
            }
            set
            {
                if (value != Address4)
                {
                    _orderView.Address4 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Address4"));
                }
            }
        }

        public string ZipCode
        {
            get
            {
                return _orderView.ZipCode;
            }
            set
            {
                if (value != ZipCode)
                {
                    _orderView.ZipCode = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ZipCode"));
                }
            }
        }

        public string Town
        {
            get
            {
                return _orderView.Town;
            }
            set
            {
                if (value != Town)
                {
                    _orderView.Town = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Town"));
                }
            }
        }

        public string CountryId
        {
            get
            {
                return _orderView.CountryId;
            }
            set
            {
                if (value != CountryId)
                {
                    _orderView.CountryId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CountryId"));
                }
            }
        }
        
        /// <summary>
        /// Read-only: the total is taken from the view as it stands, and nothing in this class
        /// changes it.
        /// </summary>
        public decimal TotalAmount
        {
            get
            {
                return _orderView.TotalAmount;
            }
        }

        /// <summary>
        /// Unlike the other properties, setting this raises neither PropertyChanged nor
        /// OnSaveRequired; the array is stored as given.
        /// </summary>
        public OrderOperationView[] Operations
        {
            get
            {
                return _operations;
            }
            set
            {
                _operations = value;
            }
        }

        #endregion

        #region Implementation of StorableObject

        /// <summary>
        /// The order's Id string serves as the storable object's key.
        /// </summary>
        public override object UniqueId
        {
            get { return Id; }
        }

        /// <summary>
        /// Asks the service to duplicate the wrapped view and wraps the copy in a new Order with
        /// the same owner window and login. If the service returns null, the clone starts from an
        /// empty OrderView. In either case the clone's Operations are null.
        /// </summary>
        public override object Clone()
        {
            OrderView orderView = (OrderView)OrderServiceManager.MyInstance.DuplicateObject(_login, _orderView);
            if (orderView == null)
            {
                orderView = new OrderView();
            }
            return new Order(_windowManagerOwner, _login, orderView);
        }

        /// <summary>
        /// Saves in a fixed order: the Update right is checked on the order's short view, then the
        /// operations are written, and the order itself is written only if they passed. A null
        /// ValidationView counts as success at each step. For example, if the right is granted but
        /// the operations fail, UpdateObject is never called and objectValidation stays null.
        /// </summary>
        public override void Save()
        {
            ValidationView vv = OrderServiceManager.MyInstance.GetObjectRight(_login, OrderViewToShortView(_orderView), ObjectFunctionEnum.Update);
            ValidationView objectValidation = null;
            ValidationView operationValidation = null;

            if (vv == null || vv.Value)
            {
                operationValidation = OrderServiceManager.MyInstance.UpdateOrderOperations(_login, _orderView, _operations);

                if (operationValidation == null || operationValidation.Value)
                {
                    objectValidation = OrderServiceManager.MyInstance.UpdateObject(_login, _orderView);
                }
            }

            // pour la vue, on force toutes les propriétés à être changées
            PropertyInfo[] pis = typeof (Order).GetProperties();
            // Every public property of Order, Id, UniqueId, TotalAmount and Operations included,
            // gets a change notification, and each one also goes through OnSaveRequired inside
            // OnPropertyChanged.
            foreach (PropertyInfo pi in pis)
            {
                OnPropertyChanged(new PropertyChangedEventArgs(pi.Name));
            }

            // Messages appear as right check, object update, operation update, which is not the
            // order the calls were made in; a step that was skipped passes its still-null
            // variable.
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, vv);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, objectValidation);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, operationValidation);

            // l'objet n'est retenu que si aucune validation n'a échoué
            if ((vv == null || vv.Value)
                && (objectValidation == null || objectValidation.Value)
                && (operationValidation == null || operationValidation.Value))
            {
                // Id is read after UpdateObject from the same view object that was passed to it.
                LastSavedObjectIdToSelect = Id;
            }
        }

        /// <summary>
        /// Checks the Delete right and shows its message at once, before any removal. RemoveObject
        /// runs only when that result is null or true, and its own result is shown afterwards.
        /// Unlike Save, this neither sets LastSavedObjectIdToSelect nor raises property changes.
        /// </summary>
        public override void Delete()
        {
            ValidationView vv = OrderServiceManager.MyInstance.GetObjectRight(_login, OrderViewToShortView(_orderView), ObjectFunctionEnum.Delete);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, vv);

            ValidationView objectValidation = null;
            if (vv == null || vv.Value)
            {
                objectValidation = OrderServiceManager.MyInstance.RemoveObject(_login, _orderView);
            }
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, objectValidation);
        }

        /// <summary>
        /// Reloads the full view by the current Id and replaces the wrapped view with it. When the
        /// service finds nothing, it falls back to an empty OrderView, so after a failed load Id is
        /// the empty view's. Operations are left as they were, and no PropertyChanged is raised.
        /// </summary>
        public override void Retrieve()
        {
            _orderView = (OrderView) OrderServiceManager.MyInstance.GetFullView(_login, Id);

            if (_orderView == null)
            {
                _orderView = new OrderView();
            }
        }

        #endregion

        #region Events

        /// <summary>
        /// Raised by OnPropertyChanged with one property's name, and once for each public property
        /// at the end of Save.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        #endregion

        #region Class methods

        /// <summary>
        /// Writes the conformity status and rejection reason straight into the given item, then
        /// calls OnSaveRequired. No PropertyChanged is raised, and a null item throws before
        /// anything is written.
        /// </summary>
        public void UpdateOperationItem(OrderOperationItemView operationItem, OrderConformityStatusEnum conformityStatus, string rejectionReasonId)
        {
            operationItem.ConformityStatus = conformityStatus;
            operationItem.RejectionReasonId = rejectionReasonId;
            OnSaveRequired(EventArgs.Empty);
        }

        /// <summary>
        /// Notifies any subscribers first and then always calls OnSaveRequired, even when nobody is
        /// subscribed; the property setters and Save reach both steps through this method.
        /// </summary>
        protected void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }
            OnSaveRequired(EventArgs.Empty);
        }

        /// <summary>
        /// Returns a textual representation of the Order.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return _orderView.StringRepresentation;
        }

        /// <summary>
        /// Builds a new, separate OrderView from the order's current property values. Operations
        /// are not carried over, and StringRepresentation comes from the order's ToString, which is
        /// the wrapped view's own StringRepresentation. A null order gives null.
        /// </summary>
        internal static OrderView OrderToOrderView(Order order)
        {
            if (order == null)
            {
                return null;
            }

            OrderView retVal = new OrderView();
            retVal.Address1 = order.Address1;
            retVal.Address2 = order.Address2;
            retVal.Address3 = order.Address3;
            retVal.Address4 = order.Address4;
            retVal.B2BCustomerId = order.B2BCustomerId;
            retVal.B2CCustomerId = order.B2CCustomerId;
            retVal.Comment = order.Comment;
            retVal.CountryId = order.CountryId;
            retVal.DeliveryDate = order.DeliveryDate;
            retVal.DeliveryDateUnknown = order.DeliveryDateUnknown;
            retVal.ExternalReference = order.ExternalReference;
            retVal.DeliveryMode = order.DeliveryMode;
            retVal.ConformityStatus = order.ConformityStatus;
            retVal.Id = order.Id;
            retVal.InternalReference = order.InternalReference;
            retVal.IssuingDate = order.IssuingDate;
            retVal.LocationId = order.LocationId;
            retVal.OrderDate = order.OrderDate;
            retVal.RegistrationDate = order.RegistrationDate;
            retVal.RejectionReasonId = order.RejectionReasonId;
            retVal.SourceId = order.SourceId;
            retVal.Status = order.Status;
            retVal.StringRepresentation = order.ToString();
            retVal.Town = order.Town;
            retVal.TotalAmount = order.TotalAmount;
            retVal.Voucher = order.Voucher;
            retVal.ZipCode = order.ZipCode;
            retVal.DeliveryContactId = order.DeliveryContactId;
            return retVal;
        }

        /// <summary>
        /// Used by Save and Delete for the rights checks: Id comes from the view, InternalReference
        /// becomes ShortName, and the text comes from the view's own ToString. A null view gives
        /// null.
        /// </summary>
        internal static ShortView OrderViewToShortView(OrderView order)
        {
            if (order == null)
            {
                return null;
            }

            var retVal = new ShortView();
            retVal.Id = order.Id;
            retVal.ShortName = order.InternalReference;
            retVal.StringRepresentation = order.ToString();
            return retVal;
        }

        /// <summary>
        /// Same mapping taken from an Order; here the text is the wrapped view's
        /// StringRepresentation rather than the result of the view's ToString.
        /// </summary>
        internal static ShortView OrderToShortView(Order order)
        {
            if (order == null)
            {
                return null;
            }

            var retVal = new ShortView();
            retVal.Id = order.Id;
            retVal.ShortName = order.InternalReference;
            retVal.StringRepresentation = order.ToString();
            return retVal;
        }

        #endregion
    }
}
