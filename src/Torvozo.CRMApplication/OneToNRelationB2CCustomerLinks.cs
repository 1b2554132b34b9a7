using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using TorvoZo.Windows.Forms;
using Torvozo.CRMServices;
using Torvozo.Services;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// The customers linked to one customer: the groups it belongs to (Parents) or the members of
    /// the group (Children), as the customer services list them for the same limitations as the
    /// parents and children pads. Deleting a row removes the link.
    /// </summary>
    internal class OneToNRelationB2CCustomerLinks : OneToNRelation
    {
        public enum ManagedLinkTypeEnum
        {
            Parents,
            Children
        }

        private LoginView _login;
        private IWindowManager _windowManagerOwner;
        private BasicB2CCustomer _b2cCustomer;
        private ManagedLinkTypeEnum _managedLinkType;
        private bool _forceReadOnly;
        private bool _forceDisabledActions;

        public OneToNRelationB2CCustomerLinks()
        {
            DeleteClicking += new CancelEventHandler(OneToNRelationB2CCustomerLinks_DeleteClicking);
        }

        public void InitializeGeneralContextOfUsing(LoginView login, IWindowManager windowManagerOwner)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;
        }

        public void InitializeSpecificContextOfUsing(BasicB2CCustomer b2cCustomer, ManagedLinkTypeEnum managedLinkType, bool forceDisabledActions, bool forceReadOnly)
        {
            _b2cCustomer = b2cCustomer;
            _managedLinkType = managedLinkType;
            _forceReadOnly = forceReadOnly;
            UpdateActions(forceDisabledActions);
        }

        public void UpdateActions(bool forceDisabledActions)
        {
            _forceDisabledActions = forceDisabledActions;
            AllowAdd = !(_forceReadOnly || _forceDisabledActions);
            Enabled = !_forceReadOnly;
        }

        /// <summary>
        /// Reloads the linked customers: the key column of every page the customer services give for
        /// the limitation, each row shown by its short view.
        /// </summary>
        public void UpdateList()
        {
            List<OneToNRelationStruct> links = new List<OneToNRelationStruct>();
            if (_b2cCustomer != null && !String.IsNullOrEmpty(_b2cCustomer.Id))
            {
                B2CCustomerLimitationEnum limitation = (_managedLinkType == ManagedLinkTypeEnum.Parents) ? B2CCustomerLimitationEnum.SourceObjectId : B2CCustomerLimitationEnum.Children;
                B2CCustomerServiceManager.MyInstance.SetLimitation(_login, new B2CCustomerLimitationView(limitation, _b2cCustomer.Id));
                string keyColumn = null;
                ColumnToDisplayView[] columns = B2CCustomerServiceManager.MyInstance.GetColumnsToDisplay();
                if (columns != null)
                {
                    foreach (ColumnToDisplayView column in columns)
                    {
                        if (column.IsKey)
                        {
                            keyColumn = column.Id;
                        }
                    }
                }
                int pages = B2CCustomerServiceManager.MyInstance.GetPagesQuantity(_login);
                for (int page = 1; keyColumn != null && page <= pages; page++)
                {
                    DataTable table = B2CCustomerServiceManager.MyInstance.GetDataTable(_login, page);
                    if (table == null)
                    {
                        break;
                    }
                    foreach (DataRow row in table.Rows)
                    {
                        ShortView linked = B2CCustomerServiceManager.MyInstance.GetShortView(_login, Convert.ToString(row[keyColumn]));
                        if (linked != null)
                        {
                            links.Add(new OneToNRelationStruct(linked, linked.ToString()));
                        }
                    }
                }
                B2CCustomerServiceManager.MyInstance.SetLimitation(_login, null);
            }
            FillListView(links.ToArray());
        }

        private void OneToNRelationB2CCustomerLinks_DeleteClicking(object sender, CancelEventArgs e)
        {
            ShortView customer = BasicB2CCustomer.BasicB2CCustomerToShortView(_b2cCustomer);
            foreach (object selected in SelectedObjects)
            {
                ShortView linked = selected as ShortView;
                if (linked == null)
                {
                    continue;
                }
                ValidationView validationView = (_managedLinkType == ManagedLinkTypeEnum.Parents)
                    ? B2CCustomerLinkServiceManager.MyInstance.RemoveChildLink(_login, linked, customer)
                    : B2CCustomerLinkServiceManager.MyInstance.RemoveChildLink(_login, customer, linked);
                if (validationView != null && !validationView.Value)
                {
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, validationView);
                    e.Cancel = true;
                }
            }
        }
    }
}
