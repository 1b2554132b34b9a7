using System.Windows.Forms;

namespace Torvozo.CRMApplication
{
    partial class PropertySheetOrder
    {
        private void tabControl_Selecting(object sender, TabControlCancelEventArgs e)
        {
            var cursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            if (e.TabPage == tabPageOperations && !_orderOperationsAreLoaded)
            {
                UpdateOrderOperations();
            }

            this.Cursor = cursor;
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // The controls first: under Mono a tool strip lays itself out again while its items
            // go, and reads their images, which are disposed below.
            base.Dispose(disposing);
            if (disposing)
            {
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.dateTimePickerDeliveryDate);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.dateTimePickerOrderDate);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.oneToOneRelationB2BCustomer);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.oneToOneRelationCountry);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.oneToOneRelationLocation);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.oneToOneRelationRejectionReason);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.oneToOneRelationSource);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxAddress1);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxAddress2);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxAddress3);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxAddress4);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.oneToOneB2CCustomer);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxComment);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxExternalRef);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxIssuingDate);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxOrderId);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxRegistrationDate);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxStatus);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxTown);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxVoucher);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxZipCode);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.oneToOneRelationDeliveryContact);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.oneToOneRelationDeliveryMode);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.reportViewer);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.treeViewItems);
                if (_createdToolStripMenuItem.Count > 0)
                {
                    foreach (ToolStripMenuItem menuItem in _createdToolStripMenuItem)
                    {
                        menuItem.Click -= SetConformityInvalidWithReason_Click;
                        menuItem.Dispose();
                    }

                    _createdToolStripMenuItem.Clear();
                }

                if (_padTreeView != null)
                {
                    _padTreeView.Dispose();
                    _padTreeView = null;
                }

                if (_editOperationsImage != null)
                {
                    _editOperationsImage.Dispose();
                    _editOperationsImage = null;
                }

                if (_editB2CCustomerImage != null)
                {
                    _editB2CCustomerImage.Dispose();
                    _editB2CCustomerImage = null;
                }

                if (_setConformityImage != null)
                {
                    _setConformityImage.Dispose();
                    _setConformityImage = null;
                }

                if (_imgProduct != null)
                {
                    _imgProduct.Dispose();
                    _imgProduct = null;
                }

                if (_imgPackage != null)
                {
                    _imgPackage.Dispose();
                    _imgPackage = null;
                }

                if (_imgProduced != null)
                {
                    _imgProduced.Dispose();
                    _imgProduced = null;
                }

                if (_imgOrder != null)
                {
                    _imgOrder.Dispose();
                    _imgOrder = null;
                }

                if (_imgTicket != null)
                {
                    _imgTicket.Dispose();
                    _imgTicket = null;
                }

                if (_imgBlank != null)
                {
                    _imgBlank.Dispose();
                    _imgBlank = null;
                }

                if (_setConformityCheckedImage != null)
                {
                    _setConformityCheckedImage.Dispose();
                    _setConformityCheckedImage = null;
                }

                if (_setConformityUncheckedImage != null)
                {
                    _setConformityUncheckedImage.Dispose();
                    _setConformityUncheckedImage = null;
                }

                if (_setConformityInvalidImage != null)
                {
                    _setConformityInvalidImage.Dispose();
                    _setConformityInvalidImage = null;
                }

                if (_setConformityBlockedImage != null)
                {
                    _setConformityBlockedImage.Dispose();
                    _setConformityBlockedImage = null;
                }

                if (_iconOrder != null)
                {
                    _iconOrder.Dispose();
                    _iconOrder = null;
                }

                if (_iconTicket != null)
                {
                    _iconTicket.Dispose();
                    _iconTicket = null;
                }

                if (this.timerCheckingReport != null)
                {
                    this.timerCheckingReport.Stop();
                    this.timerCheckingReport.Dispose();
                }

                if (this.reportViewer.ReportDocument != null)
                {
                    try
                    {
                        this.reportViewer.ReportDocument = null;
                    }
                    catch { }
                    try
                    {
                        this.reportViewer.Dispose();
                    }
                    catch { }
                }

                if (this.Order != null)
                    this.Order.PropertyChanged -= Order_PropertyChanged;

                this.oneToOneRelationDeliveryContact.SelectedObjectChanged -= oneToOneRelationDeliveryContact_SelectedObjectChanged;
                this.oneToOneB2CCustomer.SelectedObjectChanged -= oneToOneB2CCustomer_SelectedObjectChanged;

                if (components != null)
                {
                    components.Dispose();
                }
            }
        }
    }
}
