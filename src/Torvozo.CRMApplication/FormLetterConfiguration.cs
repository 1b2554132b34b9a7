/*
 * Lets the user edit letter, label and mail templates, printers, automatic production triggers,
 * data export and production journal settings, all held by an ILetterConfigWindowManager. Values
 * flow both ways. Manager_PropertyChanged maps the manager's PropertyChanged events onto controls,
 * and the controls' change handlers write straight back to the manager. The constructor localizes
 * captions and fills both printer lists before assigning Manager, whose setter moves the event
 * hooks and pushes an "AllProperties" refresh. When the window closes with OK, the manager
 * validates the settings, and the first invalid one keeps the window open with its field focused.
 * Dispose unregisters the touch-screen controls and detaches the manager.
 */
using System;
using System.IO;
using System.Drawing;
using System.Drawing.Printing;
using System.ComponentModel;
using System.Windows.Forms;
using TorvoZo.Windows.CrystalReports;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using Torvozo.Application;
using Torvozo.Services;
using Torvozo.Services.LetterReceiptService;
using Torvozo.Services.LetterReceiptService.Data;
using Torvozo.Internationalization;
using Torvozo.InternationalizationService;
using Torvozo.Services.PlantProductTypeService;

using Torvozo.CRMServices;
using Torvozo.Helpers;
using TorvoZo.Windows.Forms.CrystalReportControls;

namespace Torvozo.CRMApplication
{
	/// <summary>
	/// Configuration window for letters, labels, mails, data export and journal.
	/// </summary>
	internal class FormLetterConfiguration : SecondaryWindowForm
	{
		/// <summary>
		/// Shared by every FindMessage call, so all captions, dialog titles and the folder browser
		/// description of this window come from one domain. Changing it retargets all of them
		/// together.
		/// </summary>
		private const int _cLocalizationDomain = 24;

        /// <summary>
        /// Member order matters: each value's integer is the message number passed to the
        /// localization lookup.
        /// </summary>
        private enum LocalizationEnum
        {
            /// <summary>
            /// First member, so it maps to message number 0. Letters is 1, Printer is 2, and so on
            /// down the list.
            /// </summary>
            LettersLabelsTemplatesTabPage,
            Letters,
            Printer,
            DeliveryLetterTemplate,
            NonconformityLetterTemplate,
            Labels,
            LabelsTemplate,
            /// <summary>
            /// Message number 7. It is shared by all five default-template buttons: delivery
            /// letter, nonconformity letter, label, delivery mail and nonconformity mail.
            /// </summary>
            TORVOZOTemplate,
            /// <summary>
            /// Message number 8. It is used both for the Automatic Production tab caption and for
            /// the automatic data export check box.
            /// </summary>
            AutomaticProduction,
            AfterProduction,
            AtTheEndOfBatch,
            AtConformityChecking,
            DeliveryLetter,
            NoConformityLetter,
            Label,
            DataExport,
            OneFilePerDay,
            OneFilePerDayAndBatch,
            /// <summary>
            /// Used twice: as the export folder field caption with a colon, and without a colon as
            /// the folder browser description in GetFilePathName.
            /// </summary>
            ExportFolder,
            ExportTabPage,
            ExportProductionData,
            AutomaticPrinting,
            ProductionJournal,
            DeliveryMailTemplate,
            Mail,
            MailTemplatesTabPage,
            NonConformityMailTemplate,
            DeliveryMail,
            NoConformityMail,
            DeliveryMailSubject,
            /// <summary>
            /// Last member, message number 30. A text added after it leaves the numbers of all
            /// existing members unchanged.
            /// </summary>
            NonConformityMailSubject
        }

        /// <summary>
        /// Backing field of Manager. It is null until the constructor assigns a manager and again
        /// after Dispose, which is why each handler that writes to the manager checks Manager
        /// first.
        /// </summary>
        private ILetterConfigWindowManager _manager;

        /// <summary>
        /// Clase per efectuar la consulta de l'idioma i retornar el text de la traducció
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // The entries are looked up by their position in LocalizationEnum inside domain
            // _cLocalizationDomain. Inserting or reordering members changes which text each
            // control shows.
            return LocalizedText.MyInstance.GetLocalizedText
                (MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        
		/// <summary>
		/// The parameterless constructor creates its own LetterConfigWindowManager. Pass a manager
		/// to the other constructor to supply a different one.
		/// </summary>
		public FormLetterConfiguration()
            :this(new LetterConfigWindowManager())
        {
        }

        /// <summary>
        /// Name of the system default printer. The printer loop in the constructor finds it once,
        /// and only the LetterPrinter and LabelPrinter blocks of Manager_PropertyChanged read it. A
        /// change of system default while the window is open is not picked up.
        /// </summary>
        private string _defaultPrinter = string.Empty;
        /// <summary>
		/// Constructor.
		/// </summary>
		public FormLetterConfiguration(ILetterConfigWindowManager manager)
		{
            // InitializeComponent must run first, because it creates every control used below and
            // wires their change handlers. Any handler that fires before Manager is assigned finds
            // it null and writes nothing.
            InitializeComponent();

            // Localized texts are loaded only at run time. The designer keeps the hard-coded
            // English texts set in InitializeComponent.
            if (!this.DesignMode)
            {
                // The localized colon is appended to field captions, but not to group, tab, check
                // box or button texts.
                string colon = LocalizedText.Colon;
                //
                //This tag "Letters/Labels Templates"
                //
                this.tabPageLLTemplates.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.LettersLabelsTemplatesTabPage);
                this.labelLetterPrinter.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.Printer) + colon;

                this.groupBoxLetterProduction.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.Letters);
                this.labelLetterPrinter.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.Printer) + colon;
                this.labelRLetterTemplate.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.DeliveryLetterTemplate) + colon;
                // The same TORVOZOTemplate text labels all five default-template buttons, so one
                // button's caption cannot be translated apart from the others.
                this.buttonDefaultRLetter.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.TORVOZOTemplate);
                this.labelNCLetterTemplate.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.NonconformityLetterTemplate) + colon;
                this.buttonDefaultNCLetter.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.TORVOZOTemplate);

                this.groupBoxLabelProduction.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.Labels);
                this.labelLabelPrinter.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.Printer) + colon;
                this.labelLabelTemplate.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.LabelsTemplate) + colon;
                this.buttonDefaultLabel.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.TORVOZOTemplate);

                //
                //This tag "Mail Templates"
                //
                this.tabPageMailTemplate.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.MailTemplatesTabPage);

                this.groupBoxMail.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.Mail);
                this.labelRMailTemplate.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.DeliveryMailTemplate) + colon;
                this.labelRMailSubject.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.DeliveryMailSubject) + colon;
                this.buttonDefaultRMail.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.TORVOZOTemplate);
                this.labelNCMailTemplate.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.NonConformityMailTemplate) + colon;
                this.labelNCMailSubject.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.NonConformityMailSubject) + colon;
                this.buttonDefaultNCMail.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.TORVOZOTemplate);

                //
                //This tag "Automatic Production"
                //
                this.tabPageProduction.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.AutomaticProduction);

                // The three production groups reuse the same check box captions, so one
                // translation of DeliveryLetter, NoConformityLetter, Label and the mail texts
                // serves the After, At the end and Checking columns alike.
                this.groupBoxAfter.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.AfterProduction);
                this.checkBoxAfterRLetter.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.DeliveryLetter);
                this.checkBoxAfterNCLetter.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.NoConformityLetter);
                this.checkBoxAfterLabel.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.Label);
                this.checkBoxAfterRMail.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.DeliveryMail);
                this.checkBoxAfterNCMail.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.NoConformityMail);

                this.groupBoxAtTheEnd.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.AtTheEndOfBatch);
                this.checkBoxAtTheEndRLetter.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.DeliveryLetter);
                this.checkBoxAtTheEndNCLetter.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.NoConformityLetter);
                this.checkBoxAtTheEndLabel.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.Label);

                this.groupBoxChecking.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.AtConformityChecking);
                this.checkBoxCheckingNCLetter.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.NoConformityLetter);
                this.checkBoxCheckingNCMail.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.NoConformityMail);
                this.checkBoxCheckingLabel.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.Label);

                //
                //This tag "Export"
                //
                this.tabPageDataExport.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.ExportTabPage);

                this.groupBoxDataExport.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.ExportProductionData);
                this.labelDataExport.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.DataExport) + colon;

                // The data export check box reuses the AutomaticProduction text, which is the same
                // text as the Automatic Production tab caption.
                this.checkBoxAutoDataExport.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.AutomaticProduction);
                this.radioButtonPerDay.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.OneFilePerDay);
                this.radioButtonPerDayBatch.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.OneFilePerDayAndBatch);
                this.labelFileRepository.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.ExportFolder) + colon;

                //
                //This tag "Journal"
                //
                this.labelProductionJournal.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.ProductionJournal) + colon;

                // The check box, not the label, carries the on/off value. It is bound to
                // ProduceIssuingReport in Manager_PropertyChanged and in
                // checkBoxAutoProduction_CheckedChanged.
                this.checkBoxAutoProduction.Text
                    = FormLetterConfiguration.FindMessage(LocalizationEnum.AutomaticPrinting);
            }

            // A single PrinterSettings instance is reused to test each installed printer. If no
            // printer is the system default, _defaultPrinter stays empty and an empty stored
            // printer selects nothing.
            PrinterSettings settings = new PrinterSettings();
            // Any existing items are dropped, so each combo lists exactly the names returned by
            // InstalledPrinters, in that order. A stored printer name can be selected only if it
            // is installed on this machine.
            this.comboBoxLetterPrinter.Items.Clear();
            this.comboBoxLabelPrinter.Items.Clear();
            // Both combos are filled before Manager is assigned below, because the first refresh
            // selects items by printer name.
            foreach (string printerName in System.Drawing.Printing.PrinterSettings.InstalledPrinters)
            {
                // Both combos receive the same list, so letters and labels may go to the same
                // printer or to different ones.
                this.comboBoxLetterPrinter.Items.Add(printerName);
                this.comboBoxLabelPrinter.Items.Add(printerName);
                // Assigning PrinterName retargets the shared settings object, so IsDefaultPrinter
                // on the next line answers for this printer only. If several names report as
                // default, the last one in the list is kept.
                settings.PrinterName = printerName;
                if (settings.IsDefaultPrinter)
                {
                    this._defaultPrinter = printerName;
                }
            }
			// Assigned through the property, not the field, so the setter attaches the events and
			// fills every control from the manager. A null manager is accepted, and the controls
			// then keep their designer values.
			Manager = manager;
		}

		/// <summary>
		/// Public access to the manager. The getter returns the field, and the setter moves the
		/// event subscriptions and refreshes the form.
		/// </summary>
		public ILetterConfigWindowManager Manager
		{
			get { return this._manager; }
			set
			{
                // The handlers are detached from the previous manager before it is replaced, so it
                // no longer raises events into this form. A null value only detaches.
                if (this.Manager != null)
				{
                    // Removal works with a freshly created delegate, because delegates compare
                    // equal when they wrap the same method on the same instance.
                    this.Manager.CloseWindowRequired -=
                        new EventHandler(this.Manager_CloseWindowRequired);
                    this.Manager.PropertyChanged -=
                        new PropertyChangedEventHandler(this.Manager_PropertyChanged);
				}

				// The field is replaced before the refresh below runs, because
				// Manager_PropertyChanged reads every value through this.Manager.
				this._manager = value;
				// The base form keeps its own reference to the manager, and it is updated together
				// with this one.
				base.Manager = this._manager; // Secondary Window Manager

				if (this.Manager != null)
				{
					// Attached before the initial refresh. Values that control handlers write back
					// during that refresh can therefore already raise PropertyChanged into the
					// form.
					this.Manager.CloseWindowRequired +=
                        new EventHandler(this.Manager_CloseWindowRequired);
					this.Manager.PropertyChanged +=
						new PropertyChangedEventHandler(this.Manager_PropertyChanged);

					// A full refresh is pushed right after attaching, so all controls show the new
					// manager's values without waiting for its first change.
					this.Manager_PropertyChanged
						(this.Manager, new PropertyChangedEventArgs("AllProperties"));
				}
			}
		}

        /// <summary>
        /// Runs once the form first becomes visible. base.OnShown is called first, so Shown
        /// subscribers run before focus moves.
        /// </summary>
        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);

            // The designer selects the first tab, which holds textBoxRLetterTemplate, so the box
            // is normally visible and enabled here. The checks skip the focus step when it is not.
            if (this.textBoxRLetterTemplate.CanSelect)
            {
                this.textBoxRLetterTemplate.Select();
            }
            // The first template field is focused once the window is visible. Focus set before
            // OnShown does not take effect.
            if (this.textBoxRLetterTemplate.CanFocus)
            {
                this.textBoxRLetterTemplate.Focus();
            }
        }

        /// <summary>
        /// base.OnClosing runs first and raises the Closing event. This override then sets e.Cancel
        /// itself whenever the result is OK.
        /// </summary>
        protected override void OnClosing(CancelEventArgs e)
        {
            base.OnClosing(e);

            // With no manager there is nothing to copy or validate, and the close goes ahead.
            if (this.Manager != null)
            {
                // The form's DialogResult is copied to the manager before validation, so the
                // manager knows whether the window is being accepted or cancelled. Only OK
                // triggers the validity check below.
                this.Manager.DialogResult = this.DialogResult;
            }
            // Check input data
            if ((this.Manager != null) && (this.Manager.DialogResult == DialogResult.OK))
            {
                // The previous cursor is restored after validation. An exception from
                // IsLetterConfigurationValid would leave the wait cursor showing.
                Cursor oldCursor = this.Cursor;
                // The wait cursor shows for as long as IsLetterConfigurationValid runs.
                this.Cursor = Cursors.WaitCursor;
                // Only the first invalid setting reported is handled. Its tab is brought to the
                // front and its field is focused, and closing is cancelled so the user can correct
                // it and try again.
                switch (this.Manager.IsLetterConfigurationValid())
                {
                    // Maps to comboBoxLetterPrinter on tabPageLLTemplates. Each case below follows
                    // the same three steps: show the field's tab, focus the field, cancel the
                    // close.
                    case LetterConfigurationValidityEnum.LetterPrinterIsNotValid:
                        // The tab is switched only when it is not already showing. A control on a
                        // hidden tab page cannot be selected or focused.
                        if (!ReferenceEquals(this.tabControl.SelectedTab, this.tabPageLLTemplates))
                        {
                            this.tabControl.SelectedTab = this.tabPageLLTemplates;
                            if (this.tabPageLLTemplates.CanSelect)
                            {
                                this.tabPageLLTemplates.Select();
                            }
                            if (this.tabPageLLTemplates.CanFocus)
                            {
                                this.tabPageLLTemplates.Focus();
                            }
                        }
                        if (this.comboBoxLetterPrinter.CanSelect)
                        {
                            this.comboBoxLetterPrinter.Select();
                        }
                        if (this.comboBoxLetterPrinter.CanFocus)
                        {
                            this.comboBoxLetterPrinter.Focus();
                        }
                        // Cancelling keeps the window open with its current values. The user can
                        // correct the field and close again, which repeats the whole check.
                        e.Cancel = true;
                        break;
                    
                    // The manager calls it the reservation letter, while the captions call it the
                    // delivery letter. This case focuses textBoxRLetterTemplate, which is labelled
                    // with DeliveryLetterTemplate.
                    case LetterConfigurationValidityEnum.ReservationLetterTemplateIsNotValid:
                        if (!ReferenceEquals(this.tabControl.SelectedTab, this.tabPageLLTemplates))
                        {
                            this.tabControl.SelectedTab = this.tabPageLLTemplates;
                            if (this.tabPageLLTemplates.CanSelect)
                            {
                                this.tabPageLLTemplates.Select();
                            }
                            if (this.tabPageLLTemplates.CanFocus)
                            {
                                this.tabPageLLTemplates.Focus();
                            }
                        }
                        if (this.textBoxRLetterTemplate.CanSelect)
                        {
                            this.textBoxRLetterTemplate.Select();
                        }
                        if (this.textBoxRLetterTemplate.CanFocus)
                        {
                            this.textBoxRLetterTemplate.Focus();
                        }
                        e.Cancel = true;
                        break;

                    // Focuses textBoxNCLetterTemplate, the nonconformity letter field below the
                    // delivery letter on the same tab.
                    case LetterConfigurationValidityEnum.NonconformityLetterTemplateIsNotValid:
                        if (!ReferenceEquals(this.tabControl.SelectedTab, this.tabPageLLTemplates))
                        {
                            this.tabControl.SelectedTab = this.tabPageLLTemplates;
                            if (this.tabPageLLTemplates.CanSelect)
                            {
                                this.tabPageLLTemplates.Select();
                            }
                            if (this.tabPageLLTemplates.CanFocus)
                            {
                                this.tabPageLLTemplates.Focus();
                            }
                        }
                        if (this.textBoxNCLetterTemplate.CanSelect)
                        {
                            this.textBoxNCLetterTemplate.Select();
                        }
                        if (this.textBoxNCLetterTemplate.CanFocus)
                        {
                            this.textBoxNCLetterTemplate.Focus();
                        }
                        e.Cancel = true;
                        break;

                    // The label printer sits in the Labels group of the same tab, so only the
                    // focused control differs from the letter printer case.
                    case LetterConfigurationValidityEnum.LabelPrinterIsNotValid:
                        if (!ReferenceEquals(this.tabControl.SelectedTab, this.tabPageLLTemplates))
                        {
                            this.tabControl.SelectedTab = this.tabPageLLTemplates;
                            if (this.tabPageLLTemplates.CanSelect)
                            {
                                this.tabPageLLTemplates.Select();
                            }
                            if (this.tabPageLLTemplates.CanFocus)
                            {
                                this.tabPageLLTemplates.Focus();
                            }
                        }
                        if (this.comboBoxLabelPrinter.CanSelect)
                        {
                            this.comboBoxLabelPrinter.Select();
                        }
                        if (this.comboBoxLabelPrinter.CanFocus)
                        {
                            this.comboBoxLabelPrinter.Focus();
                        }
                        e.Cancel = true;
                        break;

                    // Focuses textBoxLabelTemplate, the template path inside panelLabel in the
                    // Labels group.
                    case LetterConfigurationValidityEnum.LabelTemplateIsNotValid:
                        if (!ReferenceEquals(this.tabControl.SelectedTab, this.tabPageLLTemplates))
                        {
                            this.tabControl.SelectedTab = this.tabPageLLTemplates;
                            if (this.tabPageLLTemplates.CanSelect)
                            {
                                this.tabPageLLTemplates.Select();
                            }
                            if (this.tabPageLLTemplates.CanFocus)
                            {
                                this.tabPageLLTemplates.Focus();
                            }
                        }
                        if (this.textBoxLabelTemplate.CanSelect)
                        {
                            this.textBoxLabelTemplate.Select();
                        }
                        if (this.textBoxLabelTemplate.CanFocus)
                        {
                            this.textBoxLabelTemplate.Focus();
                        }
                        e.Cancel = true;
                        break;


                    // Mail templates are on tabPageMailTemplate, so this case and the next one
                    // switch to that tab instead. No case here targets either subject box.
                    case LetterConfigurationValidityEnum.ReservationMailTemplateIsNotValid:
                        if (!ReferenceEquals(this.tabControl.SelectedTab, this.tabPageMailTemplate))
                        {
                            this.tabControl.SelectedTab = this.tabPageMailTemplate;
                            if (this.tabPageMailTemplate.CanSelect)
                            {
                                this.tabPageMailTemplate.Select();
                            }
                            if (this.tabPageMailTemplate.CanFocus)
                            {
                                this.tabPageMailTemplate.Focus();
                            }
                        }
                        if (this.textBoxRMailTemplate.CanSelect)
                        {
                            this.textBoxRMailTemplate.Select();
                        }
                        if (this.textBoxRMailTemplate.CanFocus)
                        {
                            this.textBoxRMailTemplate.Focus();
                        }
                        e.Cancel = true;
                        break;

                    // Focuses textBoxNCMailTemplate inside panelNCMail, the second template on the
                    // mail tab.
                    case LetterConfigurationValidityEnum.NonconformityMailTemplateIsNotValid:
                        if (!ReferenceEquals(this.tabControl.SelectedTab, this.tabPageMailTemplate))
                        {
                            this.tabControl.SelectedTab = this.tabPageMailTemplate;
                            if (this.tabPageMailTemplate.CanSelect)
                            {
                                this.tabPageMailTemplate.Select();
                            }
                            if (this.tabPageMailTemplate.CanFocus)
                            {
                                this.tabPageMailTemplate.Focus();
                            }
                        }
                        if (this.textBoxNCMailTemplate.CanSelect)
                        {
                            this.textBoxNCMailTemplate.Select();
                        }
                        if (this.textBoxNCMailTemplate.CanFocus)
                        {
                            this.textBoxNCMailTemplate.Focus();
                        }
                        e.Cancel = true;
                        break;

                    // An invalid export folder switches to tabPageDataExport and focuses
                    // textBoxDataExport, the path field inside panelDataExport.
                    case LetterConfigurationValidityEnum.FilePathDataExportIsNotValid:
                        if (!ReferenceEquals(this.tabControl.SelectedTab, this.tabPageDataExport))
                        {
                            this.tabControl.SelectedTab = this.tabPageDataExport;
                            if (this.tabPageDataExport.CanSelect)
                            {
                                this.tabPageDataExport.Select();
                            }
                            if (this.tabPageDataExport.CanFocus)
                            {
                                this.tabPageDataExport.Focus();
                            }
                        }
                        if (this.textBoxDataExport.CanSelect)
                        {
                            this.textBoxDataExport.Select();
                        }
                        if (this.textBoxDataExport.CanFocus)
                        {
                            this.textBoxDataExport.Focus();
                        }
                        e.Cancel = true;
                        break;
                    // Any other result, including a valid configuration, lets the window close.
                    default:
                        e.Cancel = false;
                        break;
                }
                // Reached after every case's break, including the ones that cancel the close.
                this.Cursor = oldCursor;
            }
        }
		#region events of manager

        /// <summary>
        /// Close event.
        /// </summary>
        private void Manager_CloseWindowRequired(object sender, EventArgs e)
        {
            // Closing on the manager's request still goes through OnClosing. With a DialogResult
            // of OK, invalid settings cancel this close.
            this.Close();
        }

        /// <summary>
		/// Event action associated to all managers events.
		/// </summary>
		private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
            // "AllProperties" is the name the Manager setter raises to refresh every control at
            // once. Each block also reacts to its own property name so a single change updates
            // only that control.
            if (e.PropertyName == "LetterPrinter" || e.PropertyName == "AllProperties")
			{
                // An empty stored printer falls back to the system default printer found in the
                // constructor. The combo is a DropDownList, so a name that is not installed
                // selects nothing. The SelectedValueChanged handler then writes either that name
                // or an empty string back to the manager.
                if (String.IsNullOrEmpty(Manager.LetterPrinter))
                    this.comboBoxLetterPrinter.SelectedItem = this._defaultPrinter;
                else
                    this.comboBoxLetterPrinter.SelectedItem = this.Manager.LetterPrinter;
			}
			// Assigning a different Text raises textBoxRLetterTemplate_TextChanged, which writes
			// the same string straight back to ReservationLetterTemplate. The text box blocks
			// below work the same way.
			if (e.PropertyName == "ReservationLetterTemplate" || e.PropertyName == "AllProperties")
			{
				this.textBoxRLetterTemplate.Text = this.Manager.ReservationLetterTemplate;
			}
            // The nonconformity letter box is wired to textBoxNLetterTemplate_TextChanged, so its
            // echo goes to NonconformityLetterTemplate.
            if (e.PropertyName == "NonconformityLetterTemplate" || e.PropertyName == "AllProperties")
            {
                this.textBoxNCLetterTemplate.Text = this.Manager.NonconformityLetterTemplate;
            }
            if (e.PropertyName == "NonconformityMailTemplate" || e.PropertyName == "AllProperties")
            {
                this.textBoxNCMailTemplate.Text = this.Manager.NonconformityMailTemplate;
            }
            // The subject box has no default or browse button, so its only sources are the manager
            // and the user's typing.
            if (e.PropertyName == "NonconformityMailSubject" || e.PropertyName == "AllProperties")
            {
                this.textBoxNCMailSubject.Text = this.Manager.NonconformityMailSubject;
            }
            // Same fallback as the letter printer. The selection change raises
            // comboBoxLabelPrinter_SelectedValueChanged, which stores the shown name, so an empty
            // stored label printer can come back from the handler as the default printer's name.
            if (e.PropertyName == "LabelPrinter" || e.PropertyName == "AllProperties")
            {
                if (String.IsNullOrEmpty(Manager.LabelPrinter))
                    this.comboBoxLabelPrinter.SelectedItem = this._defaultPrinter;
                else
				    this.comboBoxLabelPrinter.SelectedItem = this.Manager.LabelPrinter;
            }
            if (e.PropertyName == "LabelTemplate" || e.PropertyName == "AllProperties")
            {
                this.textBoxLabelTemplate.Text = this.Manager.LabelTemplate;
            }
            // Feeds textBoxRMailTemplate, whose TextChanged handler stores the value back as
            // ReservationMailTemplate.
            if (e.PropertyName == "ReservationMailTemplate" || e.PropertyName == "AllProperties")
            {
                this.textBoxRMailTemplate.Text = this.Manager.ReservationMailTemplate;
            }
            if (e.PropertyName == "ReservationMailSubject" || e.PropertyName == "AllProperties")
            {
                this.textBoxRMailSubject.Text = this.Manager.ReservationMailSubject;
            }
            // Setting Checked runs that box's CheckedChanged handler when the state changes. The
            // handler writes the same mode and flag back and, when ticking, unticks the partner
            // box.
            if (e.PropertyName == "ProduceReservationLetter" || e.PropertyName == "AllProperties")
			{
				// One Produce flag and one mode are mapped onto a pair of checkboxes. Only the box
				// matching the current mode is set, and the other box keeps whatever state it had.
				// An unknown mode updates no box.
				switch (this.Manager.ReservationLetterProductionMode)
				{
					// Example: mode AfterEachReservation with Produce true ticks
					// checkBoxAfterRLetter. Its handler then unticks checkBoxAtTheEndRLetter, so a
					// box left ticked from an earlier mode is cleared.
					case AutomaticLetterLabelProductionMode.AfterEachReservation:
						this.checkBoxAfterRLetter.Checked = this.Manager.ProduceReservationLetter;
						break;

					case AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch:
						this.checkBoxAtTheEndRLetter.Checked = this.Manager.ProduceReservationLetter;
						break;

					default:
						break;
				}
			}

            if (e.PropertyName == "ProduceNonconformityLetter" || e.PropertyName == "AllProperties")
            {
                // The manager's NonConformityLetterProductionMode selects which of the three
                // letter boxes gets the Produce flag.
                switch (this.Manager.NonConformityLetterProductionMode)
                {
                    // Example: mode AfterEachReservation with Produce true ticks the After box.
                    // Its handler unticks the end-of-batch and checking boxes, and the unticked
                    // checking box then unticks and disables the checking label box.
                    case AutomaticLetterLabelProductionMode.AfterEachReservation:
                        this.checkBoxAfterNCLetter.Checked = this.Manager.ProduceNonconformityLetter;
                        break;

                    case AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch:
                        this.checkBoxAtTheEndNCLetter.Checked = this.Manager.ProduceNonconformityLetter;
                        break;
                    // Ticking or unticking the checking box here runs
                    // checkBoxCheckingNCLetter_CheckedChanged, which also sets the Enabled state
                    // of checkBoxCheckingLabel. The line after the switch repeats that for the
                    // modes that leave this box alone.
                    case AutomaticLetterLabelProductionMode.AtConformityChecking:
                        this.checkBoxCheckingNCLetter.Checked = this.Manager.ProduceNonconformityLetter;
                        break;

                    default:
                        break;
                }
                // The label-at-checking box follows the checking letter box. After a switch on the
                // mode, only one of the three letter boxes was set, so this reads whichever state
                // the checking box holds now.
                this.checkBoxCheckingLabel.Enabled = this.checkBoxCheckingNCLetter.Checked;
            }

            // The plain label has no checking box, so AtConformityChecking and any other mode
            // update nothing here.
            if (e.PropertyName == "ProduceLabel" || e.PropertyName == "AllProperties")
            {
                switch (this.Manager.LabelProductionMode)
                {
                    case AutomaticLetterLabelProductionMode.AfterEachReservation:
                        this.checkBoxAfterLabel.Checked = this.Manager.ProduceLabel;
                        break;

                    case AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch:
                        this.checkBoxAtTheEndLabel.Checked = this.Manager.ProduceLabel;
                        break;

                    default:
                        break;
                }
            }

            if (e.PropertyName == "ProduceReservationMail" || e.PropertyName == "AllProperties")
			{
                // Only AfterEachReservation has a checkbox for the delivery mail. Any other mode
                // leaves the box untouched.
                switch (this.Manager.ReservationMailProductionMode)
				{
					case AutomaticLetterLabelProductionMode.AfterEachReservation:
                        this.checkBoxAfterRMail.Checked = this.Manager.ProduceReservationMail;
						break;

					default:
						break;
				}
			}

            // The nonconformity mail has one box for each of its two modes. Any other mode leaves
            // both boxes untouched.
            if (e.PropertyName == "ProduceNonconformityMail" || e.PropertyName == "AllProperties")
			{
                switch (this.Manager.NonconformityMailProductionMode)
				{
					case AutomaticLetterLabelProductionMode.AfterEachReservation:
                        this.checkBoxAfterNCMail.Checked = this.Manager.ProduceNonconformityMail;
						break;

                    case AutomaticLetterLabelProductionMode.AtConformityChecking:
                        this.checkBoxCheckingNCMail.Checked = this.Manager.ProduceNonconformityMail;
                        break;

					default:
						break;
				}
			}

            // ProduceNonconformityLabel writes to the same After and AtTheEnd label boxes as
            // ProduceLabel. When both run in one "AllProperties" pass, this block runs last, so
            // its value wins for those two boxes.
            if (e.PropertyName == "ProduceNonconformityLabel" || e.PropertyName == "AllProperties")
            {
                switch (this.Manager.NonConformityLabelProductionMode)
                {
                    case AutomaticLetterLabelProductionMode.AfterEachReservation:
                        // The handler is detached around the assignment, so ticking this box here
                        // does not write LabelProductionMode and ProduceLabel, which belong to the
                        // plain label. Only the box's visible state changes.
                        this.checkBoxAfterLabel.CheckedChanged -= new EventHandler(this.checkBoxAfterLabel_CheckedChanged);
                        this.checkBoxAfterLabel.Checked = this.Manager.ProduceNonconformityLabel;
                        this.checkBoxAfterLabel.CheckedChanged += new EventHandler(this.checkBoxAfterLabel_CheckedChanged);
                        break;

                    case AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch:
                        // Same suppression for the end-of-batch label box. Without it, the handler
                        // could untick checkBoxAfterLabel and rewrite ProduceLabel.
                        this.checkBoxAtTheEndLabel.CheckedChanged -= new EventHandler(this.checkBoxAtTheEndLabel_CheckedChanged);
                        this.checkBoxAtTheEndLabel.Checked = this.Manager.ProduceNonconformityLabel;
                        this.checkBoxAtTheEndLabel.CheckedChanged += new EventHandler(this.checkBoxAtTheEndLabel_CheckedChanged);
                        break;

                    case AutomaticLetterLabelProductionMode.AtConformityChecking:
                        // This box is not suppressed, because checkBoxCheckingLabel_CheckedChanged
                        // writes only NonConformityLabelProductionMode and
                        // ProduceNonconformityLabel, the same pair being loaded here.
                        this.checkBoxCheckingLabel.Checked = this.Manager.ProduceNonconformityLabel;
                        break;

                    default:
                        break;
                }
            }

            // The export check box stores only its own flag. It neither enables nor disables the
            // folder or split-mode controls.
            if (e.PropertyName == "ProduceDataExport" || e.PropertyName == "AllProperties")
			{
                this.checkBoxAutoDataExport.Checked = this.Manager.ProduceDataExport;
			}

			if (e.PropertyName == "DataExportProductionMode" || e.PropertyName == "AllProperties")
			{
                // Both radio buttons are set explicitly, because each handler writes the mode back
                // to the manager and forces the other button to match. An unknown mode leaves both
                // unchanged.
                switch (this.Manager.DataExportProductionMode)
				{
                    case AutomaticDataExportProductionMode.OneFilePerDay:
						this.radioButtonPerDay.Checked = true;
						this.radioButtonPerDayBatch.Checked = false;
						break;

                    case AutomaticDataExportProductionMode.OneFilePerDayAndBatch:
						this.radioButtonPerDayBatch.Checked = true;
						this.radioButtonPerDay.Checked = false;
						break;

					default:
						break;
				}
			}

			// Assigning a different path raises textBoxDataExport_TextChanged, which stores it
			// back unchanged.
			if (e.PropertyName == "FilePathDataExport" || e.PropertyName == "AllProperties")
			{
                this.textBoxDataExport.Text = this.Manager.FilePathDataExport;
			}

			// Loads the journal tab's single setting. Its handler writes ProduceIssuingReport back
			// when the state changes.
			if (e.PropertyName == "ProduceIssuingReport" || e.PropertyName == "AllProperties")
			{
                this.checkBoxAutoProduction.Checked = this.Manager.ProduceIssuingReport;
			}

			if (e.PropertyName == "EnabledControls" || e.PropertyName == "AllProperties")
			{
				// EnabledControls is a flag set. The two split-mode buttons are enabled only while
				// the AutomaticDataExportProduction bit is present. Other controls are not
				// affected here.
				this.radioButtonPerDay.Enabled = ((this.Manager.EnabledControls
                    & Controls4LetterConfigurationWindowEnum.AutomaticDataExportProduction) != 0);
				// Example: if EnabledControls holds only other flags, the AND gives 0, and both
				// buttons are disabled while keeping their checked state.
				this.radioButtonPerDayBatch.Enabled = ((this.Manager.EnabledControls
                    & Controls4LetterConfigurationWindowEnum.AutomaticDataExportProduction) != 0);
			}

			if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
			{
                // Printer combos are registered without a pad keyboard, and text boxes with
                // PresentationLayerHelper.PadKeyboard. Dispose removes the same ten controls, so
                // any control added here must also be removed in Dispose.
                if (this.Manager.UseTouchScreenExtension) //Touch screen
				{
                    TouchScreenExtension.Add(this.comboBoxLabelPrinter);
                    TouchScreenExtension.Add(this.comboBoxLetterPrinter);
                    TouchScreenExtension.Add(this.textBoxDataExport,
                        PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(this.textBoxLabelTemplate,
                        PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(this.textBoxNCMailTemplate,
                        PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(this.textBoxNCMailSubject,
                        PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(this.textBoxNCLetterTemplate,
                        PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(this.textBoxRLetterTemplate,
                        PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(this.textBoxRMailTemplate,
                        PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(this.textBoxRMailSubject,
                        PresentationLayerHelper.PadKeyboard);
				}
				else
				{
                    // This branch also runs on the first refresh when the flag is false, so
                    // controls can be removed here without having been added.
                    TouchScreenExtension.Remove(this.comboBoxLabelPrinter);
                    TouchScreenExtension.Remove(this.comboBoxLetterPrinter);
                    TouchScreenExtension.Remove(this.textBoxDataExport);
                    TouchScreenExtension.Remove(this.textBoxLabelTemplate);
                    TouchScreenExtension.Remove(this.textBoxNCLetterTemplate);
                    TouchScreenExtension.Remove(this.textBoxNCMailTemplate);
                    TouchScreenExtension.Remove(this.textBoxNCMailSubject);
                    TouchScreenExtension.Remove(this.textBoxRLetterTemplate);
                    TouchScreenExtension.Remove(this.textBoxRMailTemplate);
                    TouchScreenExtension.Remove(this.textBoxRMailSubject);
				}
			}
		}

		#endregion

		#region events to ui controls

        /// <summary>
        /// Event of changed printer name
        /// </summary>
        private void comboBoxLetterPrinter_SelectedValueChanged(object sender, EventArgs e)
        {
            // Setting SelectedItem from Manager_PropertyChanged also lands here. The name loaded
            // from the manager, or the default printer used as fallback, is then written back.
            if (this.Manager != null)
            {
                // A null selection is written as an empty string, never as null, so the load path
                // treats it as "use the default printer".
                if (this.comboBoxLetterPrinter.SelectedItem != null)
                    this.Manager.LetterPrinter = this.comboBoxLetterPrinter.SelectedItem.ToString();
                else
                    this.Manager.LetterPrinter = string.Empty;
            }
        }

        /// <summary>
        /// Event of changed template text
        /// </summary>
        private void textBoxRLetterTemplate_TextChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // Stored on every keystroke with no check. The path is validated only when the
                // window closes with OK.
                this.Manager.ReservationLetterTemplate = this.textBoxRLetterTemplate.Text;
            }
        }

        /// <summary>
        /// Event of clicked button
        /// </summary>
        private void buttonExploreRLetter_Click(object sender, EventArgs e)
        {
            // The dialog title is the localized caption without its colon. A picked file replaces
            // the text, and textBoxRLetterTemplate_TextChanged then stores it in the manager.
            this.textBoxRLetterTemplate.Text
                = this.GetTemplateName(FindMessage(LocalizationEnum.DeliveryLetterTemplate), this.textBoxRLetterTemplate.Text);
        }

        /// <summary>
        /// Event of click button "Default"
        /// </summary>
        private void buttonDefaultRLetter_Click(object sender, EventArgs e)
        {
            // The manager supplies the default path. Writing it to the text box, not to the
            // manager directly, keeps the field and the manager in step through TextChanged.
            if (this.Manager != null)
            {
                this.textBoxRLetterTemplate.Text
                    = this.Manager.GetReservationLetterDefaultTemplate();
            }
        }
        /// <summary>
        /// Event of changed template text
        /// </summary>
        private void textBoxNLetterTemplate_TextChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // Wired in InitializeComponent to textBoxNCLetterTemplate, even though the handler
                // name is shorter.
                this.Manager.NonconformityLetterTemplate = this.textBoxNCLetterTemplate.Text;
            }
        }

        /// <summary>
        /// Event of clicked button
        /// </summary>
        private void buttonExploreNLetter_Click(object sender, EventArgs e)
        {
            // Same browse flow as the delivery letter, titled with the nonconformity letter
            // caption.
            this.textBoxNCLetterTemplate.Text
                = this.GetTemplateName(FindMessage(LocalizationEnum.NonconformityLetterTemplate),
                this.textBoxNCLetterTemplate.Text);
        }

        /// <summary>
        /// Event of click button "Default"
        /// </summary>
        private void buttonDefaultNCLetter_Click(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // Replaces the field with the manager's nonconformity letter default, which
                // TextChanged then stores.
                this.textBoxNCLetterTemplate.Text
                    = this.Manager.GetNonConformityLetterDefaultTemplate();
            }
        }

        /// <summary>
        /// Event of changed printer name
        /// </summary>
        private void comboBoxLabelPrinter_SelectedValueChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // Same rule as the letter printer: no selection is stored as an empty string,
                // never as null.
                if (this.comboBoxLabelPrinter.SelectedItem != null)
                    this.Manager.LabelPrinter = this.comboBoxLabelPrinter.SelectedItem.ToString();
                else
                    this.Manager.LabelPrinter = string.Empty;
            }
        }

        /// <summary>
        /// Event of changed template text
        /// </summary>
        private void textBoxLabel_TextChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // Stored on every keystroke. An invalid label template is reported at close as
                // LabelTemplateIsNotValid.
                this.Manager.LabelTemplate = this.textBoxLabelTemplate.Text;
            }
        }

        /// <summary>
        /// Event of clicked button
        /// </summary>
        private void buttonExploreLabel_Click(object sender, EventArgs e)
        {
            // Browse for the label template, titled with the LabelsTemplate caption. A cancelled
            // dialog leaves the text unchanged.
            this.textBoxLabelTemplate.Text = this.GetTemplateName(FindMessage(LocalizationEnum.LabelsTemplate), this.textBoxLabelTemplate.Text);
        }

        /// <summary>
        /// Event of click button "Default"
        /// </summary>
        private void buttonDefaultLabel_Click(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // The manager's label default goes through the text box, so its TextChanged
                // handler stores it.
                this.textBoxLabelTemplate.Text = this.Manager.GetLabelDefaultTemplate();
            }
        }

        #region RMail Events
        /// <summary>
        /// Event of changed template text
        /// </summary>
        private void textBoxRMailTemplate_TextChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // Stored on every keystroke as ReservationMailTemplate, the path behind the
                // delivery mail caption.
                this.Manager.ReservationMailTemplate = this.textBoxRMailTemplate.Text;
            }
        }

        /// <summary>
        /// Event of changed mail subject text
        /// </summary>
        private void textBoxRMailSubject_TextChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // The subject is free text stored exactly as typed, and no default button feeds
                // it.
                this.Manager.ReservationMailSubject = this.textBoxRMailSubject.Text;
            }
        }

        /// <summary>
        /// Event of clicked button
        /// </summary>
        private void buttonExploreRMail_Click(object sender, EventArgs e)
        {
            // Mail templates use the same .dot browse dialog as the letters, titled with the
            // DeliveryMailTemplate caption.
            this.textBoxRMailTemplate.Text = this.GetTemplateName(FindMessage(LocalizationEnum.DeliveryMailTemplate), this.textBoxRMailTemplate.Text);
        }

        /// <summary>
        /// Event of click button "Default"
        /// </summary>
        private void buttonDefaultRMail_Click(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // The manager's delivery mail default goes through the text box, so TextChanged
                // stores it.
                this.textBoxRMailTemplate.Text = this.Manager.GetReservationMailDefaultTemplate();
            }
        }
        #endregion RMail Events

        #region NCMail Events
        /// <summary>
        /// Event of changed template text
        /// </summary>
        private void textBoxNCMailTemplate_TextChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // Stored on every keystroke. An invalid value is reported at close as
                // NonconformityMailTemplateIsNotValid.
                this.Manager.NonconformityMailTemplate = this.textBoxNCMailTemplate.Text;
            }
        }

        /// <summary>
        /// Event of changed mail subject text
        /// </summary>
        private void textBoxNCMailSubject_TextChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // Stored as typed, and no validation result targets this box.
                this.Manager.NonconformityMailSubject = this.textBoxNCMailSubject.Text;
            }
        }

        /// <summary>
        /// Event of clicked button
        /// </summary>
        private void buttonExploreNCMail_Click(object sender, EventArgs e)
        {
            // Browse for the nonconformity mail template. A cancelled dialog returns the current
            // text.
            this.textBoxNCMailTemplate.Text = this.GetTemplateName(FindMessage(LocalizationEnum.NonConformityMailTemplate), this.textBoxNCMailTemplate.Text);
        }

        /// <summary>
        /// Event of click button "Default"
        /// </summary>
        private void buttonDefaultNCMail_Click(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // The manager's nonconformity mail default goes through the text box, so
                // TextChanged stores it.
                this.textBoxNCMailTemplate.Text = this.Manager.GetNonconformityMailDefaultTemplate();
            }
        }
        #endregion NCMail Events

        /// <summary>
        /// Event of changed production mode.
        /// </summary>
        private void checkBoxAfterRLetter_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                if (this.checkBoxAfterRLetter.Checked)
                {
                    // The mode is written first, so by the time ProduceReservationLetter changes,
                    // the manager already holds this box's timing.
                    this.Manager.ReservationLetterProductionMode
                        = AutomaticLetterLabelProductionMode.AfterEachReservation;
                    this.Manager.ProduceReservationLetter
                        = this.checkBoxAfterRLetter.Checked;
                    // This box and the "at the end" box form an exclusive pair. Unticking the
                    // other box re-enters its handler, which sees this box ticked and leaves
                    // ProduceReservationLetter true.
                    if (this.checkBoxAtTheEndRLetter.Checked)
                    {
                        this.checkBoxAtTheEndRLetter.Checked = false;
                    }
                }
                else
                {
                    // Clearing happens only if the other box is also unticked. When ticking "at
                    // the end" unticks this box, production must stay on.
                    if (!this.checkBoxAtTheEndRLetter.Checked)
                    {
                        // Example: unticking this box while At the end is also unticked stores
                        // false, which turns delivery letter production off.
                        this.Manager.ProduceReservationLetter
                            = this.checkBoxAfterRLetter.Checked;
                    }
                }
            }
        }

        private void checkBoxAfterNCLetter_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                if (this.checkBoxAfterNCLetter.Checked)
                {
                    this.Manager.NonConformityLetterProductionMode
                        = AutomaticLetterLabelProductionMode.AfterEachReservation;
                    this.Manager.ProduceNonconformityLetter
                        = this.checkBoxAfterNCLetter.Checked;
                    // Example: with Checking ticked, ticking this box stores AfterEachReservation
                    // and true, then unticks Checking. Checking's handler sees this box ticked,
                    // keeps the flag true, and unticks and disables the checking label box.
                    if (this.checkBoxAtTheEndNCLetter.Checked)
                        this.checkBoxAtTheEndNCLetter.Checked = false;
                    if (this.checkBoxCheckingNCLetter.Checked)
                        this.checkBoxCheckingNCLetter.Checked = false;
                }
                else
                {
                    // The Produce flag is cleared only when none of the three nonconformity letter
                    // boxes is ticked. Unticking one box as a side effect of ticking another must
                    // not switch production off, because the newly ticked box has already set the
                    // flag to true.
                    if (!this.checkBoxAtTheEndNCLetter.Checked
                        && !this.checkBoxCheckingNCLetter.Checked)
                        this.Manager.ProduceNonconformityLetter
                            = this.checkBoxAfterNCLetter.Checked;
                }
            }
        }

        private void checkBoxAfterLabel_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                if (this.checkBoxAfterLabel.Checked)
                {
                    // Only the After and At the end label boxes share LabelProductionMode. The
                    // checking label box drives a separate mode and is not unticked here.
                    this.Manager.LabelProductionMode
                        = AutomaticLetterLabelProductionMode.AfterEachReservation;
                    this.Manager.ProduceLabel
                        = this.checkBoxAfterLabel.Checked;
                    if (this.checkBoxAtTheEndLabel.Checked)
                    {
                        this.checkBoxAtTheEndLabel.Checked = false;
                    }
                }
                else
                {
                    // Example: ticking At the end unticks this box through At the end's handler.
                    // At the end is already ticked then, so ProduceLabel stays true.
                    if (!this.checkBoxAtTheEndLabel.Checked)
                    {
                        this.Manager.ProduceLabel
                            = this.checkBoxAfterLabel.Checked;
                    }
                }
            }
        }
        #region Mails events
        private void checkBoxAfterRMail_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // The delivery mail has no partner box, so ticking sets the mode and the flag
                // without unticking anything.
                if (this.checkBoxAfterRMail.Checked)
                {
                    this.Manager.ReservationMailProductionMode
                        = AutomaticLetterLabelProductionMode.AfterEachReservation;
                    this.Manager.ProduceReservationMail
                        = this.checkBoxAfterRMail.Checked;
                }
                else
                {
                    // This test is always true inside the else branch, so unticking always clears
                    // ProduceReservationMail.
                    if (!this.checkBoxAfterRMail.Checked)
                    {
                        this.Manager.ProduceReservationMail
                            = this.checkBoxAfterRMail.Checked;
                    }
                }
            }
        }
        private void checkBoxAfterNCMail_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                if (this.checkBoxAfterNCMail.Checked)
                {
                    this.Manager.NonconformityMailProductionMode
                        = AutomaticLetterLabelProductionMode.AfterEachReservation;
                    this.Manager.ProduceNonconformityMail
                        = this.checkBoxAfterNCMail.Checked;
                    // The nonconformity mail can be produced after each reservation or at
                    // checking, but not both. Unticking the other box here leaves
                    // ProduceNonconformityMail true, because this box is still ticked.
                    if (this.checkBoxCheckingNCMail.Checked)
                        this.checkBoxCheckingNCMail.Checked = false;
                }
                else
                {
                    // Example: unticking this box while Checking is ticked keeps
                    // ProduceNonconformityMail true, under the AtConformityChecking mode set by
                    // that box.
                    if (!this.checkBoxCheckingNCMail.Checked)
                    {
                        this.Manager.ProduceNonconformityMail
                            = this.checkBoxAfterNCMail.Checked;
                    }
                }
            }
        }
        #endregion Mails events

        /// <summary>
        /// Event of changed production mode.
        /// </summary>
        private void checkBoxAtTheEndRLetter_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                if (this.checkBoxAtTheEndRLetter.Checked)
                {
                    // Example: ticking this box while After is ticked stores AtTheEndOfTheBatch
                    // and true, then unticks After. After's handler sees this box ticked and
                    // writes nothing.
                    this.Manager.ReservationLetterProductionMode
                        = AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch;
                    this.Manager.ProduceReservationLetter
                        = this.checkBoxAtTheEndRLetter.Checked;
                    if (this.checkBoxAfterRLetter.Checked)
                    {
                        this.checkBoxAfterRLetter.Checked = false;
                    }
                }
                else
                {
                    // Reached when this box is unticked. With After also unticked, false is stored
                    // and delivery letter production stops.
                    if (!this.checkBoxAfterRLetter.Checked)
                    {
                        this.Manager.ProduceReservationLetter
                            = this.checkBoxAtTheEndRLetter.Checked;
                    }
                }
            }
        }

        private void checkBoxAtTheEndNCLetter_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                if (this.checkBoxAtTheEndNCLetter.Checked)
                {
                    // Mirror of the After handler for the nonconformity letter, with
                    // AtTheEndOfTheBatch as the mode.
                    this.Manager.NonConformityLetterProductionMode
                        = AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch;
                    this.Manager.ProduceNonconformityLetter
                        = this.checkBoxAtTheEndNCLetter.Checked;
                    if (this.checkBoxAfterNCLetter.Checked)
                        this.checkBoxAfterNCLetter.Checked = false;
                    if (this.checkBoxCheckingNCLetter.Checked)
                        this.checkBoxCheckingNCLetter.Checked = false;
                }
                else
                {
                    if (!this.checkBoxAfterNCLetter.Checked
                        && !this.checkBoxCheckingNCLetter.Checked)
                        this.Manager.ProduceNonconformityLetter
                            = this.checkBoxAtTheEndNCLetter.Checked;
                }
            }
        }

        private void checkBoxAtTheEndLabel_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                if (this.checkBoxAtTheEndLabel.Checked)
                {
                    // Mirror of checkBoxAfterLabel_CheckedChanged with AtTheEndOfTheBatch. It
                    // never touches the checking label box.
                    this.Manager.LabelProductionMode
                        = AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch;
                    this.Manager.ProduceLabel
                        = this.checkBoxAtTheEndLabel.Checked;
                    if (this.checkBoxAfterLabel.Checked)
                    {
                        this.checkBoxAfterLabel.Checked = false;
                    }
                }
                else
                {
                    if (!this.checkBoxAfterLabel.Checked)
                    {
                        this.Manager.ProduceLabel
                            = this.checkBoxAtTheEndLabel.Checked;
                    }
                }
            }
        }

        private void checkBoxCheckingNCLetter_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                if (this.checkBoxCheckingNCLetter.Checked)
                {
                    // Third member of the nonconformity letter trio. Besides the usual
                    // exclusivity, it decides whether the checking label box can be used.
                    this.Manager.NonConformityLetterProductionMode
                        = AutomaticLetterLabelProductionMode.AtConformityChecking;
                    this.Manager.ProduceNonconformityLetter
                        = this.checkBoxCheckingNCLetter.Checked;
                    if (this.checkBoxAfterNCLetter.Checked)
                        this.checkBoxAfterNCLetter.Checked = false;
                    if (this.checkBoxAtTheEndNCLetter.Checked)
                        this.checkBoxAtTheEndNCLetter.Checked = false;
                }
                else
                {
                    if (!this.checkBoxAfterNCLetter.Checked
                        && !this.checkBoxAtTheEndNCLetter.Checked)
                        this.Manager.ProduceNonconformityLetter
                            = this.checkBoxCheckingNCLetter.Checked;
                    // Unticking the nonconformity letter at checking also unticks the label at
                    // checking, whose handler then sets ProduceNonconformityLabel to false.
                    if (this.checkBoxCheckingLabel.Checked)
                        this.checkBoxCheckingLabel.Checked = false;
                }
            }
            // Runs even when Manager is null, so the label-at-checking box is usable only while
            // the nonconformity letter is set to be produced at conformity checking. The same rule
            // is applied when the form loads from the manager.
            this.checkBoxCheckingLabel.Enabled = this.checkBoxCheckingNCLetter.Checked;
        }

        private void checkBoxCheckingLabel_CheckedChanged(object sender, EventArgs e)
        {
            // This handler has no exclusivity logic: the label at checking can coexist with the
            // label after each reservation or at the end of the batch, which both drive the
            // separate LabelProductionMode.
            if (this.Manager != null)
            {
                // The mode is set to AtConformityChecking whether the box is ticked or unticked.
                // Only the Produce flag carries the on/off state.
                this.Manager.NonConformityLabelProductionMode
                    = AutomaticLetterLabelProductionMode.AtConformityChecking;
                this.Manager.ProduceNonconformityLabel
                    = this.checkBoxCheckingLabel.Checked;
            }
        }

        private void checkBoxCheckingNCMail_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                if (this.checkBoxCheckingNCMail.Checked)
                {
                    // Mirror of the After mail handler with AtConformityChecking as the mode.
                    // Ticking here unticks the After mail box.
                    this.Manager.NonconformityMailProductionMode
                        = AutomaticLetterLabelProductionMode.AtConformityChecking;
                    this.Manager.ProduceNonconformityMail
                        = this.checkBoxCheckingNCMail.Checked;
                    if (this.checkBoxAfterNCMail.Checked)
                        this.checkBoxAfterNCMail.Checked = false;
                }
                else
                {
                    // The Produce flag is cleared only when the after-reservation mail box is
                    // unticked as well.
                    if (!this.checkBoxAfterNCMail.Checked)
                        this.Manager.ProduceNonconformityMail
                            = this.checkBoxCheckingNCMail.Checked;
                }
            }
        }

        private void checkBoxDataExport_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // Only the flag is stored. The folder and the split mode remain editable whether
                // or not the box is ticked.
                this.Manager.ProduceDataExport = this.checkBoxAutoDataExport.Checked;
            }
        }

        private void radioButtonPerDay_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // CheckedChanged fires on both check and uncheck. On uncheck, the mode is set here
                // and then overwritten by the other button's handler, which runs while this one
                // forces it to be checked.
                this.Manager.DataExportProductionMode
                    = AutomaticDataExportProductionMode.OneFilePerDay;
                // The two radio buttons are kept mutually exclusive by hand, because the button
                // unchecked here raises its own CheckedChanged. The inequality test stops that
                // from flipping back and looping.
                if (this.radioButtonPerDayBatch.Checked
                    != this.radioButtonPerDay.Checked)
                {
                    this.radioButtonPerDayBatch.Checked
                        = !this.radioButtonPerDay.Checked;
                }
            }
        }

        private void radioButtonPerDayBatch_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // The same pairing as radioButtonPerDay_CheckedChanged. Whichever handler runs
                // last leaves its mode in the manager.
                this.Manager.DataExportProductionMode
                    = AutomaticDataExportProductionMode.OneFilePerDayAndBatch;
                if (this.radioButtonPerDay.Checked
                    != this.radioButtonPerDayBatch.Checked)
                {
                    this.radioButtonPerDay.Checked
                        = !this.radioButtonPerDayBatch.Checked;
                }
            }
        }

        private void textBoxDataExport_TextChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // Stored on every keystroke. An invalid folder is reported at close as
                // FilePathDataExportIsNotValid, which focuses this box.
                this.Manager.FilePathDataExport = this.textBoxDataExport.Text;
            }
        }

        private void buttonExploreDataExport_Click(object sender, EventArgs e)
        {
            // A cancelled folder dialog returns the current text, so the box and the manager stay
            // unchanged.
            this.textBoxDataExport.Text
                = this.GetFilePathName(this.textBoxDataExport.Text);
        }

        /// <summary>
        /// This returns the chosen .dot file, or saveFileName unchanged when the dialog is
        /// cancelled, so the text box keeps its previous value. The dialog always starts in the
        /// user's Personal folder and ignores the current value.
        /// </summary>
        private string GetTemplateName(string title, string saveFileName)
        {
            using (OpenFileDialog openFileDialog = new OpenFileDialog())
            {
                // Single selection, so FileName holds exactly one path.
                openFileDialog.Multiselect = false;
                // Only .dot files are listed, since the filter has a single entry.
                openFileDialog.Filter = "Template Files (*.dot)|*.dot";
                openFileDialog.InitialDirectory
                    = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                openFileDialog.Title = title;
                // RestoreDirectory puts the process's current directory back after the dialog
                // closes, so browsing does not change where relative paths resolve.
                openFileDialog.RestoreDirectory = true;

                // Passing this form as owner makes the dialog modal to it.
                if (openFileDialog.ShowDialog(this) == DialogResult.OK)
                {
                    return openFileDialog.FileName;
                }
            }
            // On cancel, the caller assigns the same text back, and a TextBox raises no
            // TextChanged for an identical string.
            return saveFileName;
        }

        /// <summary>
        /// This returns the chosen folder, or saveSelectPath when cancelled. The dialog starts at
        /// the Personal folder rather than the current path, and cannot create new folders.
        /// </summary>
        private string GetFilePathName(string saveSelectPath)
        {
            using (FolderBrowserDialog folderBrowser = new FolderBrowserDialog())
            {
                folderBrowser.ShowNewFolderButton = false;
                folderBrowser.SelectedPath
                    = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                // The description reuses the ExportFolder caption, without the colon added to the
                // label.
                folderBrowser.Description
                    = FindMessage(LocalizationEnum.ExportFolder);

                if (folderBrowser.ShowDialog(this) == DialogResult.OK)
                {
                    // SelectedPath is the folder the user confirmed, which may differ from the
                    // starting folder set above.
                    return folderBrowser.SelectedPath;
                }
            }
            return saveSelectPath;
        }

        private void checkBoxAutoProduction_CheckedChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                // The only setting on the journal tab. It is stored as soon as the box changes.
                this.Manager.ProduceIssuingReport
                    = this.checkBoxAutoProduction.Checked;
            }
        }
		#endregion
		#region disposable

		/// <summary>
		/// Releases ui resources.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
            // This unregisters every control that the touch screen branch may have added, whether
            // or not it was registered, before the components are disposed.
            if (disposing)
            {
                TouchScreenExtension.Remove(this.comboBoxLabelPrinter);
                TouchScreenExtension.Remove(this.comboBoxLetterPrinter);
                TouchScreenExtension.Remove(this.textBoxDataExport);
                TouchScreenExtension.Remove(this.textBoxLabelTemplate);
                TouchScreenExtension.Remove(this.textBoxNCLetterTemplate);
                TouchScreenExtension.Remove(this.textBoxNCMailTemplate);
                TouchScreenExtension.Remove(this.textBoxNCMailSubject);
                TouchScreenExtension.Remove(this.textBoxRLetterTemplate);
                TouchScreenExtension.Remove(this.textBoxRMailTemplate);
                TouchScreenExtension.Remove(this.textBoxRMailSubject);
                // Managed members are touched only on the disposing path. A finalizer call goes
                // straight to base.Dispose.
                if (components != null) components.Dispose();
            }
            // The Manager reset that follows also runs when disposing is false, so the events are
            // unhooked on both paths.
            base.Dispose(disposing);

            // Setting Manager to null runs the setter, which unhooks the manager's events, so a
            // manager that outlives the form does not keep calling into it.
            this.Manager = null;
		}
		#endregion

		#region Windows Form Designer generated code

        /// <summary>
        /// Designer container. Dispose disposes it only when it is set.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.CheckBox checkBoxAutoDataExport;
        private System.Windows.Forms.Label labelRLetterTemplate;
        /// <summary>
        /// Focus target in OnShown and the field focused for ReservationLetterTemplateIsNotValid.
        /// </summary>
        private System.Windows.Forms.TextBox textBoxRLetterTemplate;
        private System.Windows.Forms.Button buttonDefaultRLetter;
        private System.Windows.Forms.Label labelFileRepository;
        private System.Windows.Forms.TextBox textBoxDataExport;
        private System.Windows.Forms.Panel panelDataExport;
        private System.Windows.Forms.Panel panelLetter;
        private System.Windows.Forms.Button buttonExploreRLetter;
        private System.Windows.Forms.Button buttonExploreDataExport;
        /// <summary>
        /// DropDownList combo that the constructor fills with installed printer names. Selection
        /// works by exact name.
        /// </summary>
        private System.Windows.Forms.ComboBox comboBoxLetterPrinter;
        private System.Windows.Forms.Label labelLetterPrinter;
        /// <summary>
        /// OnClosing switches SelectedTab to the page that holds an invalid field.
        /// </summary>
        private System.Windows.Forms.TabControl tabControl;
        /// <summary>
        /// Holds the Letters and Labels groups. Four of the validation results lead to this page.
        /// </summary>
        private System.Windows.Forms.TabPage tabPageLLTemplates;
        private System.Windows.Forms.GroupBox groupBoxLetterProduction;
        private System.Windows.Forms.TabPage tabPageProduction;
        private System.Windows.Forms.TabPage tabPageDataExport;
        private System.Windows.Forms.Label labelNCLetterTemplate;
        private System.Windows.Forms.TextBox textBoxNCLetterTemplate;
        private System.Windows.Forms.Button buttonExploreNCLetter;
        private System.Windows.Forms.GroupBox groupBoxDataExport;
        /// <summary>
        /// Paired with radioButtonPerDayBatch for DataExportProductionMode. Both are enabled only
        /// by the AutomaticDataExportProduction flag.
        /// </summary>
        private System.Windows.Forms.RadioButton radioButtonPerDay;
        private System.Windows.Forms.RadioButton radioButtonPerDayBatch;
        private System.Windows.Forms.Panel panelNCLetter;
        private System.Windows.Forms.Button buttonDefaultNCLetter;
        private System.Windows.Forms.Label labelDataExport;
        private System.Windows.Forms.Panel panelAtTheEnd;
        /// <summary>
        /// Loaded from either ProduceLabel or ProduceNonconformityLabel, depending on which mode
        /// names AfterEachReservation.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxAfterLabel;
        private System.Windows.Forms.Panel panelAfter;
        private System.Windows.Forms.CheckBox checkBoxAfterRLetter;
        private System.Windows.Forms.GroupBox groupBoxLabelProduction;
        private System.Windows.Forms.Panel panelLabel;
        private System.Windows.Forms.Button buttonDefaultLabel;
        private System.Windows.Forms.TextBox textBoxLabelTemplate;
        private System.Windows.Forms.Button buttonExploreLabel;
        private System.Windows.Forms.Label labelLabelTemplate;
        private System.Windows.Forms.ComboBox comboBoxLabelPrinter;
        private System.Windows.Forms.Label labelLabelPrinter;
        private System.Windows.Forms.CheckBox checkBoxAfterNCLetter;
        private System.Windows.Forms.CheckBox checkBoxAtTheEndRLetter;
        /// <summary>
        /// Loaded from either ProduceLabel or ProduceNonconformityLabel, depending on which mode
        /// names AtTheEndOfTheBatch.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxAtTheEndLabel;
        private System.Windows.Forms.CheckBox checkBoxAtTheEndNCLetter;
        private System.Windows.Forms.Panel panelChecking;
        /// <summary>
        /// Enabled only while checkBoxCheckingNCLetter is ticked. Unticking that box also unticks
        /// this one.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxCheckingLabel;
        private System.Windows.Forms.CheckBox checkBoxCheckingNCLetter;
        private System.Windows.Forms.GroupBox groupBoxAfter;
        private System.Windows.Forms.GroupBox groupBoxChecking;
        private System.Windows.Forms.GroupBox groupBoxAtTheEnd;
        /// <summary>
        /// No validation result leads to this tab or to the Automatic Production tab.
        /// </summary>
        private System.Windows.Forms.TabPage tabPageJournal;
        private System.Windows.Forms.Label labelProductionJournal;
        private System.Windows.Forms.CheckBox checkBoxAutoProduction;
        /// <summary>
        /// Places the After and At the end groups side by side in the first row, and the checking
        /// group across both columns below them.
        /// </summary>
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel;
        private System.Windows.Forms.CheckBox checkBoxAfterRMail;
        private System.Windows.Forms.TabPage tabPageMailTemplate;
        private System.Windows.Forms.GroupBox groupBoxMail;
        private System.Windows.Forms.Panel panelRMail;
        private System.Windows.Forms.Button buttonDefaultRMail;
        private System.Windows.Forms.TextBox textBoxRMailTemplate;
        private System.Windows.Forms.Button buttonExploreRMail;
        private System.Windows.Forms.Label labelRMailTemplate;
        private System.Windows.Forms.Panel panelNCMail;
        private System.Windows.Forms.Button buttonDefaultNCMail;
        private System.Windows.Forms.TextBox textBoxNCMailTemplate;
        private System.Windows.Forms.Button buttonExploreNCMail;
        private System.Windows.Forms.Label labelNCMailTemplate;
        /// <summary>
        /// Pairs with checkBoxAfterNCMail. At most one of the two is left ticked by their handlers.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxCheckingNCMail;
        private System.Windows.Forms.CheckBox checkBoxAfterNCMail;
        /// <summary>
        /// Free-text delivery mail subject, stored as ReservationMailSubject.
        /// </summary>
        private System.Windows.Forms.TextBox textBoxRMailSubject;
        private System.Windows.Forms.Label labelRMailSubject;
        /// <summary>
        /// Free-text nonconformity mail subject, stored as NonconformityMailSubject.
        /// </summary>
        private System.Windows.Forms.TextBox textBoxNCMailSubject;
        private System.Windows.Forms.Label labelNCMailSubject;

        /// <summary>
        /// Designer layout code. It resizes inherited members such as panelHeader, panelMain and
        /// panelUserControl, and places the tab control inside panelUserControl with five pages:
        /// Letters/Labels, Mails, Automatic Production, Data Export and Journal. It also subscribes
        /// every editing control to its change handler. The English texts set here are what the
        /// designer shows, and the constructor replaces most of them at run time. Layout is
        /// suspended for the whole build and resumed at the end, so the controls are arranged once.
        /// </summary>
        private void InitializeComponent()
        {
            this.checkBoxAutoDataExport = new System.Windows.Forms.CheckBox();
            this.labelRLetterTemplate = new System.Windows.Forms.Label();
            this.textBoxRLetterTemplate = new System.Windows.Forms.TextBox();
            this.buttonExploreRLetter = new System.Windows.Forms.Button();
            this.buttonDefaultRLetter = new System.Windows.Forms.Button();
            this.buttonExploreDataExport = new System.Windows.Forms.Button();
            this.textBoxDataExport = new System.Windows.Forms.TextBox();
            this.labelFileRepository = new System.Windows.Forms.Label();
            this.panelLetter = new System.Windows.Forms.Panel();
            this.panelDataExport = new System.Windows.Forms.Panel();
            this.comboBoxLetterPrinter = new System.Windows.Forms.ComboBox();
            this.labelLetterPrinter = new System.Windows.Forms.Label();
            this.tabControl = new System.Windows.Forms.TabControl();
            this.tabPageLLTemplates = new System.Windows.Forms.TabPage();
            this.groupBoxLabelProduction = new System.Windows.Forms.GroupBox();
            this.panelLabel = new System.Windows.Forms.Panel();
            this.buttonDefaultLabel = new System.Windows.Forms.Button();
            this.textBoxLabelTemplate = new System.Windows.Forms.TextBox();
            this.buttonExploreLabel = new System.Windows.Forms.Button();
            this.labelLabelTemplate = new System.Windows.Forms.Label();
            this.comboBoxLabelPrinter = new System.Windows.Forms.ComboBox();
            this.labelLabelPrinter = new System.Windows.Forms.Label();
            this.groupBoxLetterProduction = new System.Windows.Forms.GroupBox();
            this.panelNCLetter = new System.Windows.Forms.Panel();
            this.buttonDefaultNCLetter = new System.Windows.Forms.Button();
            this.textBoxNCLetterTemplate = new System.Windows.Forms.TextBox();
            this.buttonExploreNCLetter = new System.Windows.Forms.Button();
            this.labelNCLetterTemplate = new System.Windows.Forms.Label();
            this.tabPageMailTemplate = new System.Windows.Forms.TabPage();
            this.groupBoxMail = new System.Windows.Forms.GroupBox();
            this.textBoxNCMailSubject = new System.Windows.Forms.TextBox();
            this.labelNCMailSubject = new System.Windows.Forms.Label();
            this.textBoxRMailSubject = new System.Windows.Forms.TextBox();
            this.labelRMailSubject = new System.Windows.Forms.Label();
            this.panelNCMail = new System.Windows.Forms.Panel();
            this.buttonDefaultNCMail = new System.Windows.Forms.Button();
            this.textBoxNCMailTemplate = new System.Windows.Forms.TextBox();
            this.buttonExploreNCMail = new System.Windows.Forms.Button();
            this.panelRMail = new System.Windows.Forms.Panel();
            this.buttonDefaultRMail = new System.Windows.Forms.Button();
            this.textBoxRMailTemplate = new System.Windows.Forms.TextBox();
            this.buttonExploreRMail = new System.Windows.Forms.Button();
            this.labelNCMailTemplate = new System.Windows.Forms.Label();
            this.labelRMailTemplate = new System.Windows.Forms.Label();
            this.tabPageProduction = new System.Windows.Forms.TabPage();
            this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.groupBoxAfter = new System.Windows.Forms.GroupBox();
            this.panelAfter = new System.Windows.Forms.Panel();
            this.checkBoxAfterNCMail = new System.Windows.Forms.CheckBox();
            this.checkBoxAfterRMail = new System.Windows.Forms.CheckBox();
            this.checkBoxAfterNCLetter = new System.Windows.Forms.CheckBox();
            this.checkBoxAfterLabel = new System.Windows.Forms.CheckBox();
            this.checkBoxAfterRLetter = new System.Windows.Forms.CheckBox();
            this.groupBoxAtTheEnd = new System.Windows.Forms.GroupBox();
            this.panelAtTheEnd = new System.Windows.Forms.Panel();
            this.checkBoxAtTheEndLabel = new System.Windows.Forms.CheckBox();
            this.checkBoxAtTheEndNCLetter = new System.Windows.Forms.CheckBox();
            this.checkBoxAtTheEndRLetter = new System.Windows.Forms.CheckBox();
            this.groupBoxChecking = new System.Windows.Forms.GroupBox();
            this.panelChecking = new System.Windows.Forms.Panel();
            this.checkBoxCheckingNCMail = new System.Windows.Forms.CheckBox();
            this.checkBoxCheckingLabel = new System.Windows.Forms.CheckBox();
            this.checkBoxCheckingNCLetter = new System.Windows.Forms.CheckBox();
            this.tabPageDataExport = new System.Windows.Forms.TabPage();
            this.groupBoxDataExport = new System.Windows.Forms.GroupBox();
            this.labelDataExport = new System.Windows.Forms.Label();
            this.radioButtonPerDayBatch = new System.Windows.Forms.RadioButton();
            this.radioButtonPerDay = new System.Windows.Forms.RadioButton();
            this.tabPageJournal = new System.Windows.Forms.TabPage();
            this.labelProductionJournal = new System.Windows.Forms.Label();
            this.checkBoxAutoProduction = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.panelLetter.SuspendLayout();
            this.panelDataExport.SuspendLayout();
            this.tabControl.SuspendLayout();
            this.tabPageLLTemplates.SuspendLayout();
            this.groupBoxLabelProduction.SuspendLayout();
            this.panelLabel.SuspendLayout();
            this.groupBoxLetterProduction.SuspendLayout();
            this.panelNCLetter.SuspendLayout();
            this.tabPageMailTemplate.SuspendLayout();
            this.groupBoxMail.SuspendLayout();
            this.panelNCMail.SuspendLayout();
            this.panelRMail.SuspendLayout();
            this.tabPageProduction.SuspendLayout();
            this.tableLayoutPanel.SuspendLayout();
            this.groupBoxAfter.SuspendLayout();
            this.panelAfter.SuspendLayout();
            this.groupBoxAtTheEnd.SuspendLayout();
            this.panelAtTheEnd.SuspendLayout();
            this.groupBoxChecking.SuspendLayout();
            this.panelChecking.SuspendLayout();
            this.tabPageDataExport.SuspendLayout();
            this.groupBoxDataExport.SuspendLayout();
            this.tabPageJournal.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 455);
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(356, 52);
            // 
            // pictureBoxObjectImage
            // 
            this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 462);
            // 
            // panelHeader
            // 
            this.panelHeader.Size = new System.Drawing.Size(588, 26);
            this.panelHeader.TabIndex = 0;
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(588, 451);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.tabControl);
            this.panelUserControl.Size = new System.Drawing.Size(588, 425);
            this.panelUserControl.TabIndex = 1;
            // 
            // checkBoxAutoDataExport
            // 
            this.checkBoxAutoDataExport.AutoSize = true;
            this.checkBoxAutoDataExport.Location = new System.Drawing.Point(145, 45);
            this.checkBoxAutoDataExport.Name = "checkBoxAutoDataExport";
            this.checkBoxAutoDataExport.Size = new System.Drawing.Size(127, 17);
            this.checkBoxAutoDataExport.TabIndex = 2;
            this.checkBoxAutoDataExport.Text = "Automatic Production";
            this.checkBoxAutoDataExport.UseVisualStyleBackColor = true;
            this.checkBoxAutoDataExport.CheckedChanged += new System.EventHandler(this.checkBoxDataExport_CheckedChanged);
            // 
            // labelRLetterTemplate
            // 
            this.labelRLetterTemplate.AutoSize = true;
            this.labelRLetterTemplate.Location = new System.Drawing.Point(8, 51);
            this.labelRLetterTemplate.Name = "labelRLetterTemplate";
            this.labelRLetterTemplate.Size = new System.Drawing.Size(129, 13);
            this.labelRLetterTemplate.TabIndex = 2;
            this.labelRLetterTemplate.Text = "Delivery Letter Template:";
            // 
            // textBoxRLetterTemplate
            // 
            this.textBoxRLetterTemplate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxRLetterTemplate.Location = new System.Drawing.Point(0, 0);
            this.textBoxRLetterTemplate.Name = "textBoxRLetterTemplate";
            this.textBoxRLetterTemplate.Size = new System.Drawing.Size(327, 21);
            this.textBoxRLetterTemplate.TabIndex = 0;
            this.textBoxRLetterTemplate.TextChanged += new System.EventHandler(this.textBoxRLetterTemplate_TextChanged);
            // 
            // buttonExploreRLetter
            // 
            this.buttonExploreRLetter.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonExploreRLetter.BackColor = System.Drawing.SystemColors.Control;
            this.buttonExploreRLetter.Cursor = System.Windows.Forms.Cursors.Default;
            this.buttonExploreRLetter.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonExploreRLetter.ForeColor = System.Drawing.SystemColors.ControlText;
            this.buttonExploreRLetter.Location = new System.Drawing.Point(334, -1);
            this.buttonExploreRLetter.Name = "buttonExploreRLetter";
            this.buttonExploreRLetter.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.buttonExploreRLetter.Size = new System.Drawing.Size(30, 22);
            this.buttonExploreRLetter.TabIndex = 1;
            this.buttonExploreRLetter.Text = "...";
            this.buttonExploreRLetter.UseVisualStyleBackColor = true;
            this.buttonExploreRLetter.Click += new System.EventHandler(this.buttonExploreRLetter_Click);
            // 
            // buttonDefaultRLetter
            // 
            this.buttonDefaultRLetter.Location = new System.Drawing.Point(0, 29);
            this.buttonDefaultRLetter.Name = "buttonDefaultRLetter";
            this.buttonDefaultRLetter.Size = new System.Drawing.Size(139, 23);
            this.buttonDefaultRLetter.TabIndex = 2;
            this.buttonDefaultRLetter.Text = "Default Template";
            this.buttonDefaultRLetter.UseVisualStyleBackColor = true;
            this.buttonDefaultRLetter.Click += new System.EventHandler(this.buttonDefaultRLetter_Click);
            // 
            // buttonExploreDataExport
            // 
            this.buttonExploreDataExport.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonExploreDataExport.BackColor = System.Drawing.SystemColors.Control;
            this.buttonExploreDataExport.Cursor = System.Windows.Forms.Cursors.Default;
            this.buttonExploreDataExport.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonExploreDataExport.ForeColor = System.Drawing.SystemColors.ControlText;
            this.buttonExploreDataExport.Location = new System.Drawing.Point(386, -1);
            this.buttonExploreDataExport.Name = "buttonExploreDataExport";
            this.buttonExploreDataExport.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.buttonExploreDataExport.Size = new System.Drawing.Size(30, 22);
            this.buttonExploreDataExport.TabIndex = 1;
            this.buttonExploreDataExport.Text = "...";
            this.buttonExploreDataExport.UseVisualStyleBackColor = true;
            this.buttonExploreDataExport.Click += new System.EventHandler(this.buttonExploreDataExport_Click);
            // 
            // textBoxDataExport
            // 
            this.textBoxDataExport.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxDataExport.Location = new System.Drawing.Point(0, 0);
            this.textBoxDataExport.Name = "textBoxDataExport";
            this.textBoxDataExport.Size = new System.Drawing.Size(379, 21);
            this.textBoxDataExport.TabIndex = 0;
            this.textBoxDataExport.TextChanged += new System.EventHandler(this.textBoxDataExport_TextChanged);
            // 
            // labelFileRepository
            // 
            this.labelFileRepository.AutoSize = true;
            this.labelFileRepository.Location = new System.Drawing.Point(12, 23);
            this.labelFileRepository.Name = "labelFileRepository";
            this.labelFileRepository.Size = new System.Drawing.Size(82, 13);
            this.labelFileRepository.TabIndex = 0;
            this.labelFileRepository.Text = "File Repository:";
            // 
            // panelLetter
            // 
            this.panelLetter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelLetter.Controls.Add(this.textBoxRLetterTemplate);
            this.panelLetter.Controls.Add(this.buttonExploreRLetter);
            this.panelLetter.Controls.Add(this.buttonDefaultRLetter);
            this.panelLetter.Location = new System.Drawing.Point(196, 47);
            this.panelLetter.Name = "panelLetter";
            this.panelLetter.Size = new System.Drawing.Size(364, 52);
            this.panelLetter.TabIndex = 3;
            // 
            // panelDataExport
            // 
            this.panelDataExport.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelDataExport.Controls.Add(this.buttonExploreDataExport);
            this.panelDataExport.Controls.Add(this.textBoxDataExport);
            this.panelDataExport.Location = new System.Drawing.Point(145, 18);
            this.panelDataExport.Name = "panelDataExport";
            this.panelDataExport.Size = new System.Drawing.Size(416, 21);
            this.panelDataExport.TabIndex = 16;
            // 
            // comboBoxLetterPrinter
            // 
            this.comboBoxLetterPrinter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.comboBoxLetterPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxLetterPrinter.FormattingEnabled = true;
            this.comboBoxLetterPrinter.Location = new System.Drawing.Point(196, 20);
            this.comboBoxLetterPrinter.Name = "comboBoxLetterPrinter";
            this.comboBoxLetterPrinter.Size = new System.Drawing.Size(364, 21);
            this.comboBoxLetterPrinter.TabIndex = 1;
            this.comboBoxLetterPrinter.SelectedValueChanged += new System.EventHandler(this.comboBoxLetterPrinter_SelectedValueChanged);
            // 
            // labelLetterPrinter
            // 
            this.labelLetterPrinter.AutoSize = true;
            this.labelLetterPrinter.Location = new System.Drawing.Point(8, 23);
            this.labelLetterPrinter.Name = "labelLetterPrinter";
            this.labelLetterPrinter.Size = new System.Drawing.Size(43, 13);
            this.labelLetterPrinter.TabIndex = 0;
            this.labelLetterPrinter.Text = "Printer:";
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.tabPageLLTemplates);
            this.tabControl.Controls.Add(this.tabPageMailTemplate);
            this.tabControl.Controls.Add(this.tabPageProduction);
            this.tabControl.Controls.Add(this.tabPageDataExport);
            this.tabControl.Controls.Add(this.tabPageJournal);
            this.tabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl.Location = new System.Drawing.Point(0, 0);
            this.tabControl.Name = "tabControl";
            this.tabControl.Padding = new System.Drawing.Point(20, 8);
            this.tabControl.SelectedIndex = 0;
            this.tabControl.Size = new System.Drawing.Size(588, 425);
            this.tabControl.TabIndex = 0;
            // 
            // tabPageLLTemplates
            // 
            this.tabPageLLTemplates.BackColor = System.Drawing.SystemColors.Control;
            this.tabPageLLTemplates.Controls.Add(this.groupBoxLabelProduction);
            this.tabPageLLTemplates.Controls.Add(this.groupBoxLetterProduction);
            this.tabPageLLTemplates.Location = new System.Drawing.Point(4, 32);
            this.tabPageLLTemplates.Name = "tabPageLLTemplates";
            this.tabPageLLTemplates.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageLLTemplates.Size = new System.Drawing.Size(580, 389);
            this.tabPageLLTemplates.TabIndex = 0;
            this.tabPageLLTemplates.Text = "Letters/Labels Templates";
            // 
            // groupBoxLabelProduction
            // 
            this.groupBoxLabelProduction.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxLabelProduction.Controls.Add(this.panelLabel);
            this.groupBoxLabelProduction.Controls.Add(this.labelLabelTemplate);
            this.groupBoxLabelProduction.Controls.Add(this.comboBoxLabelPrinter);
            this.groupBoxLabelProduction.Controls.Add(this.labelLabelPrinter);
            this.groupBoxLabelProduction.Location = new System.Drawing.Point(5, 184);
            this.groupBoxLabelProduction.Name = "groupBoxLabelProduction";
            this.groupBoxLabelProduction.Size = new System.Drawing.Size(567, 116);
            this.groupBoxLabelProduction.TabIndex = 1;
            this.groupBoxLabelProduction.TabStop = false;
            this.groupBoxLabelProduction.Text = "Labels";
            // 
            // panelLabel
            // 
            this.panelLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelLabel.Controls.Add(this.buttonDefaultLabel);
            this.panelLabel.Controls.Add(this.textBoxLabelTemplate);
            this.panelLabel.Controls.Add(this.buttonExploreLabel);
            this.panelLabel.Location = new System.Drawing.Point(196, 49);
            this.panelLabel.Name = "panelLabel";
            this.panelLabel.Size = new System.Drawing.Size(365, 52);
            this.panelLabel.TabIndex = 3;
            // 
            // buttonDefaultLabel
            // 
            this.buttonDefaultLabel.Location = new System.Drawing.Point(0, 29);
            this.buttonDefaultLabel.Name = "buttonDefaultLabel";
            this.buttonDefaultLabel.Size = new System.Drawing.Size(139, 23);
            this.buttonDefaultLabel.TabIndex = 2;
            this.buttonDefaultLabel.Text = "Default Template";
            this.buttonDefaultLabel.UseVisualStyleBackColor = true;
            this.buttonDefaultLabel.Click += new System.EventHandler(this.buttonDefaultLabel_Click);
            // 
            // textBoxLabelTemplate
            // 
            this.textBoxLabelTemplate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxLabelTemplate.Location = new System.Drawing.Point(0, 0);
            this.textBoxLabelTemplate.Name = "textBoxLabelTemplate";
            this.textBoxLabelTemplate.Size = new System.Drawing.Size(328, 21);
            this.textBoxLabelTemplate.TabIndex = 0;
            this.textBoxLabelTemplate.TextChanged += new System.EventHandler(this.textBoxLabel_TextChanged);
            // 
            // buttonExploreLabel
            // 
            this.buttonExploreLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonExploreLabel.BackColor = System.Drawing.SystemColors.Control;
            this.buttonExploreLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.buttonExploreLabel.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonExploreLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.buttonExploreLabel.Location = new System.Drawing.Point(335, -1);
            this.buttonExploreLabel.Name = "buttonExploreLabel";
            this.buttonExploreLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.buttonExploreLabel.Size = new System.Drawing.Size(30, 22);
            this.buttonExploreLabel.TabIndex = 1;
            this.buttonExploreLabel.Text = "...";
            this.buttonExploreLabel.UseVisualStyleBackColor = true;
            this.buttonExploreLabel.Click += new System.EventHandler(this.buttonExploreLabel_Click);
            // 
            // labelLabelTemplate
            // 
            this.labelLabelTemplate.AutoSize = true;
            this.labelLabelTemplate.Location = new System.Drawing.Point(8, 52);
            this.labelLabelTemplate.Name = "labelLabelTemplate";
            this.labelLabelTemplate.Size = new System.Drawing.Size(88, 13);
            this.labelLabelTemplate.TabIndex = 2;
            this.labelLabelTemplate.Text = "Labels Template:";
            // 
            // comboBoxLabelPrinter
            // 
            this.comboBoxLabelPrinter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.comboBoxLabelPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxLabelPrinter.FormattingEnabled = true;
            this.comboBoxLabelPrinter.Location = new System.Drawing.Point(196, 20);
            this.comboBoxLabelPrinter.Name = "comboBoxLabelPrinter";
            this.comboBoxLabelPrinter.Size = new System.Drawing.Size(365, 21);
            this.comboBoxLabelPrinter.TabIndex = 1;
            this.comboBoxLabelPrinter.SelectedValueChanged += new System.EventHandler(this.comboBoxLabelPrinter_SelectedValueChanged);
            // 
            // labelLabelPrinter
            // 
            this.labelLabelPrinter.AutoSize = true;
            this.labelLabelPrinter.Location = new System.Drawing.Point(9, 23);
            this.labelLabelPrinter.Name = "labelLabelPrinter";
            this.labelLabelPrinter.Size = new System.Drawing.Size(43, 13);
            this.labelLabelPrinter.TabIndex = 0;
            this.labelLabelPrinter.Text = "Printer:";
            // 
            // groupBoxLetterProduction
            // 
            this.groupBoxLetterProduction.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxLetterProduction.Controls.Add(this.comboBoxLetterPrinter);
            this.groupBoxLetterProduction.Controls.Add(this.labelLetterPrinter);
            this.groupBoxLetterProduction.Controls.Add(this.panelLetter);
            this.groupBoxLetterProduction.Controls.Add(this.panelNCLetter);
            this.groupBoxLetterProduction.Controls.Add(this.labelNCLetterTemplate);
            this.groupBoxLetterProduction.Controls.Add(this.labelRLetterTemplate);
            this.groupBoxLetterProduction.Location = new System.Drawing.Point(5, 6);
            this.groupBoxLetterProduction.Name = "groupBoxLetterProduction";
            this.groupBoxLetterProduction.Size = new System.Drawing.Size(567, 172);
            this.groupBoxLetterProduction.TabIndex = 0;
            this.groupBoxLetterProduction.TabStop = false;
            this.groupBoxLetterProduction.Text = "Letters";
            // 
            // panelNCLetter
            // 
            this.panelNCLetter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelNCLetter.Controls.Add(this.buttonDefaultNCLetter);
            this.panelNCLetter.Controls.Add(this.textBoxNCLetterTemplate);
            this.panelNCLetter.Controls.Add(this.buttonExploreNCLetter);
            this.panelNCLetter.Location = new System.Drawing.Point(196, 105);
            this.panelNCLetter.Name = "panelNCLetter";
            this.panelNCLetter.Size = new System.Drawing.Size(364, 52);
            this.panelNCLetter.TabIndex = 5;
            // 
            // buttonDefaultNCLetter
            // 
            this.buttonDefaultNCLetter.Location = new System.Drawing.Point(0, 29);
            this.buttonDefaultNCLetter.Name = "buttonDefaultNCLetter";
            this.buttonDefaultNCLetter.Size = new System.Drawing.Size(139, 23);
            this.buttonDefaultNCLetter.TabIndex = 2;
            this.buttonDefaultNCLetter.Text = "Default Template";
            this.buttonDefaultNCLetter.UseVisualStyleBackColor = true;
            this.buttonDefaultNCLetter.Click += new System.EventHandler(this.buttonDefaultNCLetter_Click);
            // 
            // textBoxNCLetterTemplate
            // 
            this.textBoxNCLetterTemplate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxNCLetterTemplate.Location = new System.Drawing.Point(0, 0);
            this.textBoxNCLetterTemplate.Name = "textBoxNCLetterTemplate";
            this.textBoxNCLetterTemplate.Size = new System.Drawing.Size(327, 21);
            this.textBoxNCLetterTemplate.TabIndex = 0;
            this.textBoxNCLetterTemplate.TextChanged += new System.EventHandler(this.textBoxNLetterTemplate_TextChanged);
            // 
            // buttonExploreNCLetter
            // 
            this.buttonExploreNCLetter.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonExploreNCLetter.BackColor = System.Drawing.SystemColors.Control;
            this.buttonExploreNCLetter.Cursor = System.Windows.Forms.Cursors.Default;
            this.buttonExploreNCLetter.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonExploreNCLetter.ForeColor = System.Drawing.SystemColors.ControlText;
            this.buttonExploreNCLetter.Location = new System.Drawing.Point(334, 0);
            this.buttonExploreNCLetter.Name = "buttonExploreNCLetter";
            this.buttonExploreNCLetter.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.buttonExploreNCLetter.Size = new System.Drawing.Size(30, 22);
            this.buttonExploreNCLetter.TabIndex = 1;
            this.buttonExploreNCLetter.Text = "...";
            this.buttonExploreNCLetter.UseVisualStyleBackColor = true;
            this.buttonExploreNCLetter.Click += new System.EventHandler(this.buttonExploreNLetter_Click);
            // 
            // labelNCLetterTemplate
            // 
            this.labelNCLetterTemplate.AutoSize = true;
            this.labelNCLetterTemplate.Location = new System.Drawing.Point(8, 108);
            this.labelNCLetterTemplate.Name = "labelNCLetterTemplate";
            this.labelNCLetterTemplate.Size = new System.Drawing.Size(159, 13);
            this.labelNCLetterTemplate.TabIndex = 4;
            this.labelNCLetterTemplate.Text = "No Conformity Letter Template:";
            // 
            // tabPageMailTemplate
            // 
            this.tabPageMailTemplate.BackColor = System.Drawing.SystemColors.Control;
            this.tabPageMailTemplate.Controls.Add(this.groupBoxMail);
            this.tabPageMailTemplate.Location = new System.Drawing.Point(4, 32);
            this.tabPageMailTemplate.Name = "tabPageMailTemplate";
            this.tabPageMailTemplate.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageMailTemplate.Size = new System.Drawing.Size(580, 389);
            this.tabPageMailTemplate.TabIndex = 4;
            this.tabPageMailTemplate.Text = "Mails Templates";
            // 
            // groupBoxMail
            // 
            this.groupBoxMail.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxMail.Controls.Add(this.textBoxNCMailSubject);
            this.groupBoxMail.Controls.Add(this.labelNCMailSubject);
            this.groupBoxMail.Controls.Add(this.textBoxRMailSubject);
            this.groupBoxMail.Controls.Add(this.labelRMailSubject);
            this.groupBoxMail.Controls.Add(this.panelNCMail);
            this.groupBoxMail.Controls.Add(this.panelRMail);
            this.groupBoxMail.Controls.Add(this.labelNCMailTemplate);
            this.groupBoxMail.Controls.Add(this.labelRMailTemplate);
            this.groupBoxMail.Location = new System.Drawing.Point(6, 6);
            this.groupBoxMail.Name = "groupBoxMail";
            this.groupBoxMail.Size = new System.Drawing.Size(567, 197);
            this.groupBoxMail.TabIndex = 0;
            this.groupBoxMail.TabStop = false;
            this.groupBoxMail.Text = "Mail";
            // 
            // textBoxNCMailSubject
            // 
            this.textBoxNCMailSubject.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxNCMailSubject.Location = new System.Drawing.Point(195, 163);
            this.textBoxNCMailSubject.Name = "textBoxNCMailSubject";
            this.textBoxNCMailSubject.Size = new System.Drawing.Size(365, 21);
            this.textBoxNCMailSubject.TabIndex = 5;
            this.textBoxNCMailSubject.TextChanged += new System.EventHandler(this.textBoxNCMailSubject_TextChanged);
            // 
            // labelNCMailSubject
            // 
            this.labelNCMailSubject.AutoSize = true;
            this.labelNCMailSubject.Location = new System.Drawing.Point(9, 167);
            this.labelNCMailSubject.Name = "labelNCMailSubject";
            this.labelNCMailSubject.Size = new System.Drawing.Size(141, 13);
            this.labelNCMailSubject.TabIndex = 4;
            this.labelNCMailSubject.Text = "Nonconformity Mail Subject:";
            // 
            // textBoxRMailSubject
            // 
            this.textBoxRMailSubject.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxRMailSubject.Location = new System.Drawing.Point(195, 78);
            this.textBoxRMailSubject.Name = "textBoxRMailSubject";
            this.textBoxRMailSubject.Size = new System.Drawing.Size(365, 21);
            this.textBoxRMailSubject.TabIndex = 2;
            this.textBoxRMailSubject.TextChanged += new System.EventHandler(this.textBoxRMailSubject_TextChanged);
            // 
            // labelRMailSubject
            // 
            this.labelRMailSubject.AutoSize = true;
            this.labelRMailSubject.Location = new System.Drawing.Point(9, 82);
            this.labelRMailSubject.Name = "labelRMailSubject";
            this.labelRMailSubject.Size = new System.Drawing.Size(110, 13);
            this.labelRMailSubject.TabIndex = 1;
            this.labelRMailSubject.Text = "Delivery Mail Subject:";
            // 
            // panelNCMail
            // 
            this.panelNCMail.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelNCMail.Controls.Add(this.buttonDefaultNCMail);
            this.panelNCMail.Controls.Add(this.textBoxNCMailTemplate);
            this.panelNCMail.Controls.Add(this.buttonExploreNCMail);
            this.panelNCMail.Location = new System.Drawing.Point(195, 105);
            this.panelNCMail.Name = "panelNCMail";
            this.panelNCMail.Size = new System.Drawing.Size(365, 52);
            this.panelNCMail.TabIndex = 16;
            // 
            // buttonDefaultNCMail
            // 
            this.buttonDefaultNCMail.Location = new System.Drawing.Point(0, 29);
            this.buttonDefaultNCMail.Name = "buttonDefaultNCMail";
            this.buttonDefaultNCMail.Size = new System.Drawing.Size(139, 23);
            this.buttonDefaultNCMail.TabIndex = 2;
            this.buttonDefaultNCMail.Text = "Default Template";
            this.buttonDefaultNCMail.UseVisualStyleBackColor = true;
            this.buttonDefaultNCMail.Click += new System.EventHandler(this.buttonDefaultNCMail_Click);
            // 
            // textBoxNCMailTemplate
            // 
            this.textBoxNCMailTemplate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxNCMailTemplate.Location = new System.Drawing.Point(0, 0);
            this.textBoxNCMailTemplate.Name = "textBoxNCMailTemplate";
            this.textBoxNCMailTemplate.Size = new System.Drawing.Size(328, 21);
            this.textBoxNCMailTemplate.TabIndex = 0;
            this.textBoxNCMailTemplate.TextChanged += new System.EventHandler(this.textBoxNCMailTemplate_TextChanged);
            // 
            // buttonExploreNCMail
            // 
            this.buttonExploreNCMail.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonExploreNCMail.BackColor = System.Drawing.SystemColors.Control;
            this.buttonExploreNCMail.Cursor = System.Windows.Forms.Cursors.Default;
            this.buttonExploreNCMail.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonExploreNCMail.ForeColor = System.Drawing.SystemColors.ControlText;
            this.buttonExploreNCMail.Location = new System.Drawing.Point(335, -1);
            this.buttonExploreNCMail.Name = "buttonExploreNCMail";
            this.buttonExploreNCMail.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.buttonExploreNCMail.Size = new System.Drawing.Size(30, 22);
            this.buttonExploreNCMail.TabIndex = 1;
            this.buttonExploreNCMail.Text = "...";
            this.buttonExploreNCMail.UseVisualStyleBackColor = true;
            this.buttonExploreNCMail.Click += new System.EventHandler(this.buttonExploreNCMail_Click);
            // 
            // panelRMail
            // 
            this.panelRMail.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelRMail.Controls.Add(this.buttonDefaultRMail);
            this.panelRMail.Controls.Add(this.textBoxRMailTemplate);
            this.panelRMail.Controls.Add(this.buttonExploreRMail);
            this.panelRMail.Location = new System.Drawing.Point(195, 20);
            this.panelRMail.Name = "panelRMail";
            this.panelRMail.Size = new System.Drawing.Size(365, 52);
            this.panelRMail.TabIndex = 16;
            // 
            // buttonDefaultRMail
            // 
            this.buttonDefaultRMail.Location = new System.Drawing.Point(0, 29);
            this.buttonDefaultRMail.Name = "buttonDefaultRMail";
            this.buttonDefaultRMail.Size = new System.Drawing.Size(139, 23);
            this.buttonDefaultRMail.TabIndex = 2;
            this.buttonDefaultRMail.Text = "Default Template";
            this.buttonDefaultRMail.UseVisualStyleBackColor = true;
            this.buttonDefaultRMail.Click += new System.EventHandler(this.buttonDefaultRMail_Click);
            // 
            // textBoxRMailTemplate
            // 
            this.textBoxRMailTemplate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxRMailTemplate.Location = new System.Drawing.Point(0, 0);
            this.textBoxRMailTemplate.Name = "textBoxRMailTemplate";
            this.textBoxRMailTemplate.Size = new System.Drawing.Size(328, 21);
            this.textBoxRMailTemplate.TabIndex = 0;
            this.textBoxRMailTemplate.TextChanged += new System.EventHandler(this.textBoxRMailTemplate_TextChanged);
            // 
            // buttonExploreRMail
            // 
            this.buttonExploreRMail.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonExploreRMail.BackColor = System.Drawing.SystemColors.Control;
            this.buttonExploreRMail.Cursor = System.Windows.Forms.Cursors.Default;
            this.buttonExploreRMail.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonExploreRMail.ForeColor = System.Drawing.SystemColors.ControlText;
            this.buttonExploreRMail.Location = new System.Drawing.Point(335, -1);
            this.buttonExploreRMail.Name = "buttonExploreRMail";
            this.buttonExploreRMail.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.buttonExploreRMail.Size = new System.Drawing.Size(30, 22);
            this.buttonExploreRMail.TabIndex = 1;
            this.buttonExploreRMail.Text = "...";
            this.buttonExploreRMail.UseVisualStyleBackColor = true;
            this.buttonExploreRMail.Click += new System.EventHandler(this.buttonExploreRMail_Click);
            // 
            // labelNCMailTemplate
            // 
            this.labelNCMailTemplate.AutoSize = true;
            this.labelNCMailTemplate.Location = new System.Drawing.Point(9, 109);
            this.labelNCMailTemplate.Name = "labelNCMailTemplate";
            this.labelNCMailTemplate.Size = new System.Drawing.Size(149, 13);
            this.labelNCMailTemplate.TabIndex = 3;
            this.labelNCMailTemplate.Text = "Nonconformity Mail Template:";
            // 
            // labelRMailTemplate
            // 
            this.labelRMailTemplate.AutoSize = true;
            this.labelRMailTemplate.Location = new System.Drawing.Point(9, 24);
            this.labelRMailTemplate.Name = "labelRMailTemplate";
            this.labelRMailTemplate.Size = new System.Drawing.Size(118, 13);
            this.labelRMailTemplate.TabIndex = 0;
            this.labelRMailTemplate.Text = "Delivery Mail Template:";
            // 
            // tabPageProduction
            // 
            this.tabPageProduction.BackColor = System.Drawing.SystemColors.Control;
            this.tabPageProduction.Controls.Add(this.tableLayoutPanel);
            this.tabPageProduction.Location = new System.Drawing.Point(4, 32);
            this.tabPageProduction.Name = "tabPageProduction";
            this.tabPageProduction.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageProduction.Size = new System.Drawing.Size(580, 389);
            this.tabPageProduction.TabIndex = 1;
            this.tabPageProduction.Text = "Automatic Production";
            // 
            // tableLayoutPanel
            // 
            this.tableLayoutPanel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel.ColumnCount = 2;
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel.Controls.Add(this.groupBoxAfter, 0, 0);
            this.tableLayoutPanel.Controls.Add(this.groupBoxAtTheEnd, 1, 0);
            this.tableLayoutPanel.Controls.Add(this.groupBoxChecking, 0, 1);
            this.tableLayoutPanel.Location = new System.Drawing.Point(4, 6);
            this.tableLayoutPanel.Name = "tableLayoutPanel";
            this.tableLayoutPanel.RowCount = 2;
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 140F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel.Size = new System.Drawing.Size(572, 236);
            this.tableLayoutPanel.TabIndex = 0;
            // 
            // groupBoxAfter
            // 
            this.groupBoxAfter.Controls.Add(this.panelAfter);
            this.groupBoxAfter.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxAfter.Location = new System.Drawing.Point(3, 3);
            this.groupBoxAfter.Name = "groupBoxAfter";
            this.groupBoxAfter.Size = new System.Drawing.Size(280, 134);
            this.groupBoxAfter.TabIndex = 0;
            this.groupBoxAfter.TabStop = false;
            this.groupBoxAfter.Text = "After production of each reservation";
            // 
            // panelAfter
            // 
            this.panelAfter.Controls.Add(this.checkBoxAfterNCMail);
            this.panelAfter.Controls.Add(this.checkBoxAfterRMail);
            this.panelAfter.Controls.Add(this.checkBoxAfterNCLetter);
            this.panelAfter.Controls.Add(this.checkBoxAfterLabel);
            this.panelAfter.Controls.Add(this.checkBoxAfterRLetter);
            this.panelAfter.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelAfter.Location = new System.Drawing.Point(3, 17);
            this.panelAfter.Name = "panelAfter";
            this.panelAfter.Size = new System.Drawing.Size(274, 114);
            this.panelAfter.TabIndex = 22;
            // 
            // checkBoxAfterNCMail
            // 
            this.checkBoxAfterNCMail.AutoSize = true;
            this.checkBoxAfterNCMail.Location = new System.Drawing.Point(3, 71);
            this.checkBoxAfterNCMail.Name = "checkBoxAfterNCMail";
            this.checkBoxAfterNCMail.Size = new System.Drawing.Size(113, 17);
            this.checkBoxAfterNCMail.TabIndex = 3;
            this.checkBoxAfterNCMail.Text = "No conformity Mail";
            this.checkBoxAfterNCMail.UseVisualStyleBackColor = true;
            this.checkBoxAfterNCMail.CheckedChanged += new System.EventHandler(this.checkBoxAfterNCMail_CheckedChanged);
            // 
            // checkBoxAfterRMail
            // 
            this.checkBoxAfterRMail.AutoSize = true;
            this.checkBoxAfterRMail.Location = new System.Drawing.Point(3, 26);
            this.checkBoxAfterRMail.Name = "checkBoxAfterRMail";
            this.checkBoxAfterRMail.Size = new System.Drawing.Size(86, 17);
            this.checkBoxAfterRMail.TabIndex = 1;
            this.checkBoxAfterRMail.Text = "Delivery Mail";
            this.checkBoxAfterRMail.UseVisualStyleBackColor = true;
            this.checkBoxAfterRMail.CheckedChanged += new System.EventHandler(this.checkBoxAfterRMail_CheckedChanged);
            // 
            // checkBoxAfterNCLetter
            // 
            this.checkBoxAfterNCLetter.AutoSize = true;
            this.checkBoxAfterNCLetter.Location = new System.Drawing.Point(3, 49);
            this.checkBoxAfterNCLetter.Name = "checkBoxAfterNCLetter";
            this.checkBoxAfterNCLetter.Size = new System.Drawing.Size(122, 17);
            this.checkBoxAfterNCLetter.TabIndex = 2;
            this.checkBoxAfterNCLetter.Text = "No Conformity Letter";
            this.checkBoxAfterNCLetter.UseVisualStyleBackColor = true;
            this.checkBoxAfterNCLetter.CheckedChanged += new System.EventHandler(this.checkBoxAfterNCLetter_CheckedChanged);
            // 
            // checkBoxAfterLabel
            // 
            this.checkBoxAfterLabel.AutoSize = true;
            this.checkBoxAfterLabel.Location = new System.Drawing.Point(3, 94);
            this.checkBoxAfterLabel.Name = "checkBoxAfterLabel";
            this.checkBoxAfterLabel.Size = new System.Drawing.Size(52, 17);
            this.checkBoxAfterLabel.TabIndex = 4;
            this.checkBoxAfterLabel.Text = "Label";
            this.checkBoxAfterLabel.UseVisualStyleBackColor = true;
            this.checkBoxAfterLabel.CheckedChanged += new System.EventHandler(this.checkBoxAfterLabel_CheckedChanged);
            // 
            // checkBoxAfterRLetter
            // 
            this.checkBoxAfterRLetter.AutoSize = true;
            this.checkBoxAfterRLetter.Location = new System.Drawing.Point(3, 3);
            this.checkBoxAfterRLetter.Name = "checkBoxAfterRLetter";
            this.checkBoxAfterRLetter.Size = new System.Drawing.Size(94, 17);
            this.checkBoxAfterRLetter.TabIndex = 0;
            this.checkBoxAfterRLetter.Text = "Delivery Letter";
            this.checkBoxAfterRLetter.UseVisualStyleBackColor = true;
            this.checkBoxAfterRLetter.CheckedChanged += new System.EventHandler(this.checkBoxAfterRLetter_CheckedChanged);
            // 
            // groupBoxAtTheEnd
            // 
            this.groupBoxAtTheEnd.Controls.Add(this.panelAtTheEnd);
            this.groupBoxAtTheEnd.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxAtTheEnd.Location = new System.Drawing.Point(289, 3);
            this.groupBoxAtTheEnd.Name = "groupBoxAtTheEnd";
            this.groupBoxAtTheEnd.Size = new System.Drawing.Size(280, 134);
            this.groupBoxAtTheEnd.TabIndex = 1;
            this.groupBoxAtTheEnd.TabStop = false;
            this.groupBoxAtTheEnd.Text = "At the end of batch production";
            // 
            // panelAtTheEnd
            // 
            this.panelAtTheEnd.Controls.Add(this.checkBoxAtTheEndLabel);
            this.panelAtTheEnd.Controls.Add(this.checkBoxAtTheEndNCLetter);
            this.panelAtTheEnd.Controls.Add(this.checkBoxAtTheEndRLetter);
            this.panelAtTheEnd.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelAtTheEnd.Location = new System.Drawing.Point(3, 17);
            this.panelAtTheEnd.Name = "panelAtTheEnd";
            this.panelAtTheEnd.Size = new System.Drawing.Size(274, 114);
            this.panelAtTheEnd.TabIndex = 0;
            // 
            // checkBoxAtTheEndLabel
            // 
            this.checkBoxAtTheEndLabel.AutoSize = true;
            this.checkBoxAtTheEndLabel.Location = new System.Drawing.Point(3, 49);
            this.checkBoxAtTheEndLabel.Name = "checkBoxAtTheEndLabel";
            this.checkBoxAtTheEndLabel.Size = new System.Drawing.Size(52, 17);
            this.checkBoxAtTheEndLabel.TabIndex = 2;
            this.checkBoxAtTheEndLabel.Text = "Label";
            this.checkBoxAtTheEndLabel.UseVisualStyleBackColor = true;
            this.checkBoxAtTheEndLabel.CheckedChanged += new System.EventHandler(this.checkBoxAtTheEndLabel_CheckedChanged);
            // 
            // checkBoxAtTheEndNCLetter
            // 
            this.checkBoxAtTheEndNCLetter.AutoSize = true;
            this.checkBoxAtTheEndNCLetter.Location = new System.Drawing.Point(3, 26);
            this.checkBoxAtTheEndNCLetter.Name = "checkBoxAtTheEndNCLetter";
            this.checkBoxAtTheEndNCLetter.Size = new System.Drawing.Size(122, 17);
            this.checkBoxAtTheEndNCLetter.TabIndex = 1;
            this.checkBoxAtTheEndNCLetter.Text = "No Conformity Letter";
            this.checkBoxAtTheEndNCLetter.UseVisualStyleBackColor = true;
            this.checkBoxAtTheEndNCLetter.CheckedChanged += new System.EventHandler(this.checkBoxAtTheEndNCLetter_CheckedChanged);
            // 
            // checkBoxAtTheEndRLetter
            // 
            this.checkBoxAtTheEndRLetter.AutoSize = true;
            this.checkBoxAtTheEndRLetter.Location = new System.Drawing.Point(3, 3);
            this.checkBoxAtTheEndRLetter.Name = "checkBoxAtTheEndRLetter";
            this.checkBoxAtTheEndRLetter.Size = new System.Drawing.Size(94, 17);
            this.checkBoxAtTheEndRLetter.TabIndex = 0;
            this.checkBoxAtTheEndRLetter.Text = "Delivery Letter";
            this.checkBoxAtTheEndRLetter.UseVisualStyleBackColor = true;
            this.checkBoxAtTheEndRLetter.CheckedChanged += new System.EventHandler(this.checkBoxAtTheEndRLetter_CheckedChanged);
            // 
            // groupBoxChecking
            // 
            this.tableLayoutPanel.SetColumnSpan(this.groupBoxChecking, 2);
            this.groupBoxChecking.Controls.Add(this.panelChecking);
            this.groupBoxChecking.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxChecking.Location = new System.Drawing.Point(3, 143);
            this.groupBoxChecking.Name = "groupBoxChecking";
            this.groupBoxChecking.Size = new System.Drawing.Size(566, 90);
            this.groupBoxChecking.TabIndex = 2;
            this.groupBoxChecking.TabStop = false;
            this.groupBoxChecking.Text = "At conformity checking";
            // 
            // panelChecking
            // 
            this.panelChecking.Controls.Add(this.checkBoxCheckingNCMail);
            this.panelChecking.Controls.Add(this.checkBoxCheckingLabel);
            this.panelChecking.Controls.Add(this.checkBoxCheckingNCLetter);
            this.panelChecking.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelChecking.Location = new System.Drawing.Point(3, 17);
            this.panelChecking.Name = "panelChecking";
            this.panelChecking.Size = new System.Drawing.Size(560, 70);
            this.panelChecking.TabIndex = 0;
            // 
            // checkBoxCheckingNCMail
            // 
            this.checkBoxCheckingNCMail.AutoSize = true;
            this.checkBoxCheckingNCMail.Location = new System.Drawing.Point(3, 27);
            this.checkBoxCheckingNCMail.Name = "checkBoxCheckingNCMail";
            this.checkBoxCheckingNCMail.Size = new System.Drawing.Size(114, 17);
            this.checkBoxCheckingNCMail.TabIndex = 1;
            this.checkBoxCheckingNCMail.Text = "No Conformity Mail";
            this.checkBoxCheckingNCMail.UseVisualStyleBackColor = true;
            this.checkBoxCheckingNCMail.CheckedChanged += new System.EventHandler(this.checkBoxCheckingNCMail_CheckedChanged);
            // 
            // checkBoxCheckingLabel
            // 
            this.checkBoxCheckingLabel.AutoSize = true;
            this.checkBoxCheckingLabel.Location = new System.Drawing.Point(3, 50);
            this.checkBoxCheckingLabel.Name = "checkBoxCheckingLabel";
            this.checkBoxCheckingLabel.Size = new System.Drawing.Size(52, 17);
            this.checkBoxCheckingLabel.TabIndex = 2;
            this.checkBoxCheckingLabel.Text = "Label";
            this.checkBoxCheckingLabel.UseVisualStyleBackColor = true;
            this.checkBoxCheckingLabel.CheckedChanged += new System.EventHandler(this.checkBoxCheckingLabel_CheckedChanged);
            // 
            // checkBoxCheckingNCLetter
            // 
            this.checkBoxCheckingNCLetter.AutoSize = true;
            this.checkBoxCheckingNCLetter.Location = new System.Drawing.Point(3, 3);
            this.checkBoxCheckingNCLetter.Name = "checkBoxCheckingNCLetter";
            this.checkBoxCheckingNCLetter.Size = new System.Drawing.Size(122, 17);
            this.checkBoxCheckingNCLetter.TabIndex = 0;
            this.checkBoxCheckingNCLetter.Text = "No Conformity Letter";
            this.checkBoxCheckingNCLetter.UseVisualStyleBackColor = true;
            this.checkBoxCheckingNCLetter.CheckedChanged += new System.EventHandler(this.checkBoxCheckingNCLetter_CheckedChanged);
            // 
            // tabPageDataExport
            // 
            this.tabPageDataExport.BackColor = System.Drawing.SystemColors.Control;
            this.tabPageDataExport.Controls.Add(this.groupBoxDataExport);
            this.tabPageDataExport.Location = new System.Drawing.Point(4, 32);
            this.tabPageDataExport.Name = "tabPageDataExport";
            this.tabPageDataExport.Size = new System.Drawing.Size(580, 389);
            this.tabPageDataExport.TabIndex = 2;
            this.tabPageDataExport.Text = "Data Export";
            // 
            // groupBoxDataExport
            // 
            this.groupBoxDataExport.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxDataExport.Controls.Add(this.labelDataExport);
            this.groupBoxDataExport.Controls.Add(this.radioButtonPerDayBatch);
            this.groupBoxDataExport.Controls.Add(this.panelDataExport);
            this.groupBoxDataExport.Controls.Add(this.radioButtonPerDay);
            this.groupBoxDataExport.Controls.Add(this.labelFileRepository);
            this.groupBoxDataExport.Controls.Add(this.checkBoxAutoDataExport);
            this.groupBoxDataExport.Location = new System.Drawing.Point(6, 6);
            this.groupBoxDataExport.Name = "groupBoxDataExport";
            this.groupBoxDataExport.Size = new System.Drawing.Size(567, 120);
            this.groupBoxDataExport.TabIndex = 0;
            this.groupBoxDataExport.TabStop = false;
            this.groupBoxDataExport.Text = "Data export for external production";
            // 
            // labelDataExport
            // 
            this.labelDataExport.AutoSize = true;
            this.labelDataExport.Location = new System.Drawing.Point(12, 46);
            this.labelDataExport.Name = "labelDataExport";
            this.labelDataExport.Size = new System.Drawing.Size(69, 13);
            this.labelDataExport.TabIndex = 1;
            this.labelDataExport.Text = "Data Export:";
            // 
            // radioButtonPerDayBatch
            // 
            this.radioButtonPerDayBatch.AutoSize = true;
            this.radioButtonPerDayBatch.Location = new System.Drawing.Point(166, 91);
            this.radioButtonPerDayBatch.Name = "radioButtonPerDayBatch";
            this.radioButtonPerDayBatch.Size = new System.Drawing.Size(150, 17);
            this.radioButtonPerDayBatch.TabIndex = 4;
            this.radioButtonPerDayBatch.TabStop = true;
            this.radioButtonPerDayBatch.Text = "One file per day and batch";
            this.radioButtonPerDayBatch.UseVisualStyleBackColor = true;
            this.radioButtonPerDayBatch.CheckedChanged += new System.EventHandler(this.radioButtonPerDayBatch_CheckedChanged);
            // 
            // radioButtonPerDay
            // 
            this.radioButtonPerDay.AutoSize = true;
            this.radioButtonPerDay.Location = new System.Drawing.Point(166, 68);
            this.radioButtonPerDay.Name = "radioButtonPerDay";
            this.radioButtonPerDay.Size = new System.Drawing.Size(99, 17);
            this.radioButtonPerDay.TabIndex = 3;
            this.radioButtonPerDay.TabStop = true;
            this.radioButtonPerDay.Text = "One file per day";
            this.radioButtonPerDay.UseVisualStyleBackColor = true;
            this.radioButtonPerDay.CheckedChanged += new System.EventHandler(this.radioButtonPerDay_CheckedChanged);
            // 
            // tabPageJournal
            // 
            this.tabPageJournal.BackColor = System.Drawing.SystemColors.Control;
            this.tabPageJournal.Controls.Add(this.labelProductionJournal);
            this.tabPageJournal.Controls.Add(this.checkBoxAutoProduction);
            this.tabPageJournal.Location = new System.Drawing.Point(4, 32);
            this.tabPageJournal.Name = "tabPageJournal";
            this.tabPageJournal.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageJournal.Size = new System.Drawing.Size(580, 389);
            this.tabPageJournal.TabIndex = 3;
            this.tabPageJournal.Text = "Journal";
            // 
            // labelProductionJournal
            // 
            this.labelProductionJournal.AutoSize = true;
            this.labelProductionJournal.Location = new System.Drawing.Point(8, 12);
            this.labelProductionJournal.Name = "labelProductionJournal";
            this.labelProductionJournal.Size = new System.Drawing.Size(100, 13);
            this.labelProductionJournal.TabIndex = 0;
            this.labelProductionJournal.Text = "Production Journal:";
            // 
            // checkBoxAutoProduction
            // 
            this.checkBoxAutoProduction.AutoSize = true;
            this.checkBoxAutoProduction.Location = new System.Drawing.Point(175, 11);
            this.checkBoxAutoProduction.Name = "checkBoxAutoProduction";
            this.checkBoxAutoProduction.Size = new System.Drawing.Size(111, 17);
            this.checkBoxAutoProduction.TabIndex = 1;
            this.checkBoxAutoProduction.Text = "Automatic Printing";
            this.checkBoxAutoProduction.UseVisualStyleBackColor = true;
            this.checkBoxAutoProduction.CheckedChanged += new System.EventHandler(this.checkBoxAutoProduction_CheckedChanged);
            // 
            // FormLetterConfiguration
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(588, 511);
            this.Name = "FormLetterConfiguration";
            this.Text = "FormTransactionConfiguration";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelLetter.ResumeLayout(false);
            this.panelLetter.PerformLayout();
            this.panelDataExport.ResumeLayout(false);
            this.panelDataExport.PerformLayout();
            this.tabControl.ResumeLayout(false);
            this.tabPageLLTemplates.ResumeLayout(false);
            this.groupBoxLabelProduction.ResumeLayout(false);
            this.groupBoxLabelProduction.PerformLayout();
            this.panelLabel.ResumeLayout(false);
            this.panelLabel.PerformLayout();
            this.groupBoxLetterProduction.ResumeLayout(false);
            this.groupBoxLetterProduction.PerformLayout();
            this.panelNCLetter.ResumeLayout(false);
            this.panelNCLetter.PerformLayout();
            this.tabPageMailTemplate.ResumeLayout(false);
            this.groupBoxMail.ResumeLayout(false);
            this.groupBoxMail.PerformLayout();
            this.panelNCMail.ResumeLayout(false);
            this.panelNCMail.PerformLayout();
            this.panelRMail.ResumeLayout(false);
            this.panelRMail.PerformLayout();
            this.tabPageProduction.ResumeLayout(false);
            this.tableLayoutPanel.ResumeLayout(false);
            this.groupBoxAfter.ResumeLayout(false);
            this.panelAfter.ResumeLayout(false);
            this.panelAfter.PerformLayout();
            this.groupBoxAtTheEnd.ResumeLayout(false);
            this.panelAtTheEnd.ResumeLayout(false);
            this.panelAtTheEnd.PerformLayout();
            this.groupBoxChecking.ResumeLayout(false);
            this.panelChecking.ResumeLayout(false);
            this.panelChecking.PerformLayout();
            this.tabPageDataExport.ResumeLayout(false);
            this.groupBoxDataExport.ResumeLayout(false);
            this.groupBoxDataExport.PerformLayout();
            this.tabPageJournal.ResumeLayout(false);
            this.tabPageJournal.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

		#endregion
	}
}
