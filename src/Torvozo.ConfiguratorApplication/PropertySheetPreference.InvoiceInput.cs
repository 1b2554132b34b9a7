/*
 * Event handlers that copy the state of the invoice controls on the preference property sheet into
 * the bound Preference object, plus the sheet's disposal. Each handler returns early when
 * Preference is null; otherwise it writes one control value into one Preference property. The
 * controls come in pairs: one with an S prefix that writes the SInvoice... or S... property, and
 * one without that writes the unprefixed property. Within each pair, the addressee and
 * overwrite-address settings are kept consistent, so overwrite can be on only while addressee is
 * on. Dispose detaches the touch screen extension from the sheet's input controls before releasing
 * its components.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using Torvozo.ConfiguratorServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Application;
using Torvozo.ConfiguratorPresentationLayer;

using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using PropertySheetControl = Torvozo.Application.PropertySheetControl;

namespace Torvozo.ConfiguratorApplication
{
    internal partial class PropertySheetPreference: PropertySheetControl
    {
        #region Event
        /// <summary>
        /// Every handler in this region starts with the same null check, so a control change made
        /// while no preference is bound is ignored rather than dereferencing null.
        /// </summary>
        private void checkBoxDuplicateTicket_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.DuplicateTicket = this.checkBoxDuplicateTicket.Checked;
        }

        private void checkBoxSAutomaticInvoice_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            // The S-prefixed and unprefixed checkboxes write to separate properties and do not
            // affect each other. The only cross-links are the addressee and overwrite handlers
            // further down.
            this.Preference.SAutomaticInvoice = this.checkBoxSAutomaticInvoice.Checked;
        }

        private void checkBoxSInvoiceKeyCardSerial_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.SInvoiceKeycardSerial = this.checkBoxSInvoiceKeyCardSerial.Checked;
        }

        private void checkBoxSInvoiceShowOnCreditInformation_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.SInvoiceShowOnCreditInformation = this.checkBoxSInvoiceShowOnCreditInformation.Checked;
        }

        private void checkBoxTurnoverDisplay_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.TurnoverDisplay = this.checkBoxTurnoverDisplay.Checked;
        }

        private void checkBoxSInvoiceConfirmation_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            // The value is read from checkBoxSConfirmation, whose name differs from this handler's
            // name, so renaming either control means updating this line.
            this.Preference.SInvoiceConfirmation = this.checkBoxSConfirmation.Checked;
        }

        private void checkBoxInvoiceConfirmation_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.InvoiceConfirmation = this.checkBoxConfirmation.Checked;
        }

        private void groupBoxOwner_Resize(object sender, EventArgs e)
        {
            // Resize and Layout both route to the same helper, so the mandatory panel is updated
            // on either event. The cast assumes the handler is attached to a Control.
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
        }

        private void groupBoxOwner_Layout(object sender, LayoutEventArgs e)
        {
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
        }

        private void numericBoxNumberOfCopy_ValueChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }
            try
            {
                // The decimal-to-int cast truncates toward zero, so 2.7 becomes 2 and 0.4 becomes
                // 0. A value outside the int range makes the cast throw OverflowException, which
                // lands in the catch below.
                int value = (int)this.numericBoxNumberOfCopy.Value;

                // Zero is rejected. For example, if the stored quantity is 2 and the user enters 0
                // (or 0.4), the box is reset to 2 and InvoiceQuantity is left unchanged. The
                // int.MinValue and int.MaxValue comparisons only match those two exact extremes.
                if (value == 0 || value <= int.MinValue || value >= int.MaxValue)
                {
                    this.numericBoxNumberOfCopy.Value = this.Preference.InvoiceQuantity;
                }
                else
                {
                    this.Preference.InvoiceQuantity = value;
                }
            }
            catch
            {
                // Any exception while reading or converting the value restores the control from
                // the stored quantity, so the box and the preference do not drift apart.
                this.numericBoxNumberOfCopy.Value = this.Preference.InvoiceQuantity;
            }
        }

        private void checkBoxAutomaticInvoice_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.AutomaticInvoice = this.checkBoxAutomaticInvoice.Checked;
        }

        private void checkBoxInvoiceKeyCardSerial_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.InvoiceKeycardSerial = this.checkBoxInvoiceKeyCardSerial.Checked;
        }

        private void checkBoxInvoiceShowOnCreditInformation_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.InvoiceShowOnCreditInformation = this.checkBoxInvoiceShowOnCreditInformation.Checked;
        }

        private void checkBoxSCorporateName_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.SInvoiceCorporateName = this.checkBoxSCorporateName.Checked;
        }

        private void checkBoxCorporateName_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.InvoiceCorporateName = this.checkBoxCorporateName.Checked;
        }

        private void checkBoxSCompanyLogo_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.SInvoiceCompanyLogo = this.checkBoxSCompanyLogo.Checked;
        }

        private void checkBoxCompanyLogo_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.InvoiceCompanyLogo = this.checkBoxCompanyLogo.Checked;
        }

        private void checkBoxSCompanyAddress_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.SInvoiceCompanyAddress = this.checkBoxSCompanyAddress.Checked;
        }

        private void checkBoxCompanyAddress_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.InvoiceCompanyAddress = this.checkBoxCompanyAddress.Checked;
        }

        private void checkBoxSCompanySIRET_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.SInvoiceCompanySIRET = this.checkBoxSCompanySIRET.Checked;
        }

        private void checkBoxCompanySIRET_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.InvoiceCompanySIRET = this.checkBoxCompanySIRET.Checked;
        }

        private void checkBoxSTaxId_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.SInvoiceTaxId = this.checkBoxSTaxId.Checked;
        }

        private void checkBoxTaxId_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.InvoiceTaxId = this.checkBoxTaxId.Checked;
        }

        private void checkBoxSAddressee_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.SInvoiceAddressee = this.checkBoxSAddressee.Checked;

            // Clearing addressee also clears overwrite-address. The preference is cleared before
            // the checkbox, so when the overwrite handler checks SInvoiceAddressee it already sees
            // false and returns without writing. The stored value is still correct because it was
            // set here.
            if (this.Preference.SInvoiceAddressee == false && this.Preference.SInvoiceOverwriteAddress == true)
            {
                this.Preference.SInvoiceOverwriteAddress = false;
                this.checkBoxSOverwrite.Checked = false;
            }
        }

        private void checkBoxAddressee_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            this.Preference.InvoiceAddressee = this.checkBoxAddressee.Checked;

            // This is the same rule as the S-prefixed pair: without an addressee,
            // overwrite-address is switched off both in the preference and on screen.
            if (this.Preference.InvoiceAddressee == false && this.Preference.InvoiceOverwriteAddress == true)
            {
                this.Preference.InvoiceOverwriteAddress = false;
                this.checkBoxOverwrite.Checked = false;
            }
        }

        private void checkBoxSOverwrite_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            // While addressee is off, overwrite cannot be switched on. A checked box is reset to
            // unchecked, and the method returns without touching SInvoiceOverwriteAddress, which
            // keeps its current value.
            if (this.Preference.SInvoiceAddressee == false)
            {
                if (this.checkBoxSOverwrite.Checked == true)
                {
                    this.checkBoxSOverwrite.Checked = false;
                }

                return;
            }

            // This line is reached only while SInvoiceAddressee is true, so the checkbox state is
            // stored as given.
            this.Preference.SInvoiceOverwriteAddress = this.checkBoxSOverwrite.Checked;
        }

        private void checkBoxOverwrite_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            // The unprefixed pair follows the same guard: with InvoiceAddressee off, the box is
            // forced back to unchecked and InvoiceOverwriteAddress is not written.
            if (this.Preference.InvoiceAddressee == false)
            {
                if (this.checkBoxOverwrite.Checked == true)
                {
                    this.checkBoxOverwrite.Checked = false;
                }

                return;
            }

            this.Preference.InvoiceOverwriteAddress = this.checkBoxOverwrite.Checked;
        }

        private void dateTimeStartRideDate_ValueChanged(object sender, EventArgs e)
        {
            if (this.Preference == null)
            {
                return;
            }

            // The picker's value is copied straight into RideStartDate, with no range check.
            this.Preference.RideStartDate = this.dateTimePickerStartRide.Value;
        }
        #endregion Event

        #region IContainer
        /// <summary>
        /// The touch screen extension is removed from input controls across the whole sheet,
        /// including ones outside the invoice section. This runs whether or not disposing is true,
        /// unlike the components disposal below.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            TouchScreenExtension.Remove(this.oneToOneOwner);
            TouchScreenExtension.Remove(this.oneToOnePriceCategory);
            TouchScreenExtension.Remove(this.oneToOneProduct);
            TouchScreenExtension.Remove(this.oneToOneBeginningOfTransactionAction);
            TouchScreenExtension.Remove(this.oneToOneDayChangePreference);
            TouchScreenExtension.Remove(this.dateTimePickerDayChangeTime);
            TouchScreenExtension.Remove(this.numericBoxQuantityValidation);
            TouchScreenExtension.Remove(this.dateTimePickerCancellationPeriod);
            TouchScreenExtension.Remove(this.oneToOnePadsCashDesk);
            TouchScreenExtension.Remove(this.oneToOnePadsShiftHistory);
            TouchScreenExtension.Remove(this.oneToOnePadsFavorite);
            TouchScreenExtension.Remove(this.oneToOnePadsPayment);
            TouchScreenExtension.Remove(this.numericBoxSNumberOfCopy);
            TouchScreenExtension.Remove(this.numericBoxNumberOfCopy);
            TouchScreenExtension.Remove(this.oneToOneB2BCustomer);

            // components is disposed only on the explicit disposing path and only when it was
            // created, following the standard Dispose(bool) pattern.
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            // The base class is disposed last, after this class has released its own registrations
            // and components.
            base.Dispose(disposing);
        }
        #endregion IContainer
    }
}
