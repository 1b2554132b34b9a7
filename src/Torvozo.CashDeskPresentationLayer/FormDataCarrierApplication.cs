/*
 * Shows and edits the state of an IDataCarrierApplicationWindowManager in a dialog with start and
 * end date pickers, a free-text message box and a predefined-message list. Data flows both ways.
 * The manager's PropertyChanged notifications drive Manager_PropertyChanged, which copies values
 * and bounds into the controls, and the controls' change events write user input back into the
 * manager, clamping dates to the pickers' bounds. Assigning Manager subscribes to it and replays
 * every property through the name "AllProperties", so the form is in sync as soon as a manager is
 * set. Dispose detaches the touch-screen helpers and finally clears Manager, which unsubscribes
 * the handler.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    public partial class FormDataCarrierApplication : SecondaryWindowForm
    {
        #region nested types

        /// <summary>
        /// Ordinals are text numbers in localization domain 20: StartDate is 0, EndDate 1 and
        /// Message 2.
        /// </summary>
        private enum LocalizationEnum
        {
            StartDate,
            EndDate,
            Message
        }

        #endregion

        private const int _cLocalizationDomain = 20;
        private IDataCarrierApplicationWindowManager _manager;

        /// <summary>
        /// The parameterless form creates its own manager.
        /// </summary>
        public FormDataCarrierApplication(): this(new DataCarrierApplicationWindowManager())
        {
        }

        /// <summary>
        /// InitializeComponent wires the control events while Manager is still null, so every
        /// handler must tolerate a null manager. Labels are localized only at run time, and the
        /// Message text serves as the label for both the text box and the list.
        /// </summary>
        public FormDataCarrierApplication(IDataCarrierApplicationWindowManager manager)
        {
            InitializeComponent();

            if (!DesignMode)
            {
                labelStartDate.Text = FindMessage(LocalizationEnum.StartDate) + LocalizedText.Colon;
                labelEndDate.Text = FindMessage(LocalizationEnum.EndDate) + LocalizedText.Colon;
                labelMessage.Text = FindMessage(LocalizationEnum.Message) + LocalizedText.Colon;
                lblList.Text = FindMessage(LocalizationEnum.Message) + LocalizedText.Colon;
            }

            Manager = manager;
        }

        public IDataCarrierApplicationWindowManager Manager
        {
            get { return _manager; }
            // Unsubscribes from the previous manager before swapping so that it stops driving this
            // form, then also hands the new one to the base form.
            set
            {
                if (Manager != null)
                {
                    Manager.PropertyChanged -= Manager_PropertyChanged;
                }

                _manager = value;
                base.Manager = _manager;

                if (Manager != null)
                {
                    Manager.PropertyChanged += Manager_PropertyChanged;
                    
                    // Replays all properties so the controls reflect the new manager immediately
                    // instead of waiting for a change.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }


        /// <summary>
        /// Puts focus on the start date picker once the form is first displayed.
        /// </summary>
        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            dateTimePickerStartDate.Select();
        }


        /// <summary>
        /// Each block refreshes only the controls tied to the named property, while "AllProperties"
        /// runs them all in order. Bounds are set before Value because a DateTimePicker rejects a
        /// Value outside MinDate and MaxDate with ArgumentOutOfRangeException. Setting Value can
        /// raise ValueChanged, which writes the value back into the manager and re-enters this
        /// method.
        /// </summary>
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "MinStartDate" || e.PropertyName == "AllProperties")
            {
                dateTimePickerStartDate.MinDate = Manager.MinStartDate;
            }

            if (e.PropertyName == "MaxStartDate" || e.PropertyName == "AllProperties")
            {
                dateTimePickerStartDate.MaxDate = Manager.MaxStartDate;
            }


            if (e.PropertyName == "StartDate" || e.PropertyName == "AllProperties")
            {
                dateTimePickerStartDate.Value = Manager.StartDate;
            }

            if (e.PropertyName == "MinEndDate" || e.PropertyName == "AllProperties")
            {
                dateTimePickerEndDate.MinDate = Manager.MinEndDate;
            }

            if (e.PropertyName == "MaxEndDate" || e.PropertyName == "AllProperties")
            {
                dateTimePickerEndDate.MaxDate = Manager.MaxEndDate;
            }

            if (e.PropertyName == "EndDate" || e.PropertyName == "AllProperties")
            {
                dateTimePickerEndDate.Value = Manager.EndDate;
            }

            if (e.PropertyName == "Message" || e.PropertyName == "AllProperties")
            {
                // The free-text row shows when there is no list or when values outside it are
                // allowed. With three messages and ValueOutSideListAllowed false, for example, it
                // is hidden and only the list remains. MaxLength raises no notification of its
                // own, so its limit reaches the text box only here.
                panelTextBox.Visible = ((Manager.Messages == null) || (Manager.Messages.Length == 0)) || Manager.ValueOutSideListAllowed;
                textBoxMessage.MaxLength = Manager.MaxLength;
                textBoxMessage.Text = Manager.Message;
            }

            if (e.PropertyName == "Messages" || e.PropertyName == "AllProperties")
            {
                panelOneToOne.Visible = Manager.Messages != null && Manager.Messages.Length != 0;

                // When outside values are allowed, both rows show and the list's own label is
                // hidden because the text-box label above already names the row. Otherwise the
                // text box is hidden and the list moves up into its place, from 86 to 56 in the
                // designer layout.
                if (Manager.ValueOutSideListAllowed)
                    lblList.Visible = false;
                else
                    panelOneToOne.Top = panelTextBox.Top;

                // The manager's selection is captured before refilling and put back afterwards, so
                // the refill cannot leave the list with a different choice.
                OneToOneRelationStruct selectedObject = Manager.SelectedMessage;
                oneToOneMessage.FillValuesList(Manager.Messages);

                oneToOneMessage.SelectedObject = selectedObject;
            }

            if (e.PropertyName == "SelectedMessage" || e.PropertyName == "AllProperties")
            {
                oneToOneMessage.SelectedObject = Manager.SelectedMessage;
            }

            // Attaches date pads to both pickers and a keyboard pad to the text box when the
            // touch-screen option is on, and detaches all four controls otherwise.
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                {
                    TouchScreenExtension.Add(dateTimePickerStartDate, PresentationLayerHelper.PadDateTime);
                    TouchScreenExtension.Add(dateTimePickerEndDate, PresentationLayerHelper.PadDateTime);
                    TouchScreenExtension.Add(textBoxMessage, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(oneToOneMessage);
                }
                else
                {
                    TouchScreenExtension.Remove(dateTimePickerStartDate);
                    TouchScreenExtension.Remove(dateTimePickerEndDate);
                    TouchScreenExtension.Remove(textBoxMessage);
                    TouchScreenExtension.Remove(oneToOneMessage);
                }
            }
        }

        /// <summary>
        /// Clamps the picked date to the picker's bounds before storing it in the manager; for
        /// example, with MaxDate on the 10th, a value of the 12th is stored as the 10th.
        /// </summary>
        private void dateTimePickerStartDate_ValueChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                DateTime value = dateTimePickerStartDate.Value;

                if (value < dateTimePickerStartDate.MinDate)
                {
                    Manager.StartDate = dateTimePickerStartDate.MinDate;
                }
                else if (value > dateTimePickerStartDate.MaxDate)
                {
                    Manager.StartDate = dateTimePickerStartDate.MaxDate;
                }
                else
                {
                    Manager.StartDate = value;
                }
            }
        }

        /// <summary>
        /// Same clamping for the end date; start and end are not checked against each other here.
        /// </summary>
        private void dateTimePickerEndDate_ValueChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                DateTime value = dateTimePickerEndDate.Value;

                if (value < dateTimePickerEndDate.MinDate)
                {
                    Manager.EndDate = dateTimePickerEndDate.MinDate;
                }
                else if (value > dateTimePickerEndDate.MaxDate)
                {
                    Manager.EndDate = dateTimePickerEndDate.MaxDate;
                }
                else
                {
                    Manager.EndDate = value;
                }
            }
        }

        /// <summary>
        /// Every keystroke updates the manager, whose notification then sets the same text back
        /// into the box.
        /// </summary>
        private void textBoxMessage_TextChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                Manager.Message = textBoxMessage.Text;
            }
        }

        /// <summary>
        /// Also copies the chosen entry's text into Message, so picking from the list overwrites
        /// any typed text.
        /// </summary>
        private void oneToOneMessage_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                Manager.SelectedMessage = (OneToOneRelationStruct)oneToOneMessage.SelectedObject;
                Manager.Message = Manager.SelectedMessage.ToString();
            }
        }

        #region private interface
        /// <summary>
        /// Resolves text number (int)localizationNumber in domain 20.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #endregion

        /// <summary>
        /// An explicit disposal removes the touch-screen helpers and the designer components. In
        /// both paths Manager is cleared after the base dispose, which unsubscribes from
        /// PropertyChanged so the manager no longer references this form through the event.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                TouchScreenExtension.Remove(dateTimePickerStartDate);

                TouchScreenExtension.Remove(dateTimePickerEndDate);

                TouchScreenExtension.Remove(textBoxMessage);

                TouchScreenExtension.Remove(oneToOneMessage);

                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
            Manager = null;
        }
    }
}
