/*
 * Hosts an object pad (an ObjectPadControl grid) in a secondary dialog window and supplies a
 * do-nothing base implementation of IObjectPadManager that concrete pads override. ObjectPadForm
 * takes a manager, hands it to the hosted control and copies the manager's accept-button text and
 * type display into the window header. When the window closes, the DialogResult set by
 * Close(SaveOption), or a Yes/No/Cancel question, decides whether the control's open property
 * sheets are saved, discarded, or the close is cancelled. ObjectPadManager returns neutral
 * defaults, raises change events through protected On… helpers, and runs refreshes through a
 * lazily created AbortableTask.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Windows.Forms;
using TorvoZo.Resources;
using System.ComponentModel;
using TorvoZo.Windows.Forms.Properties;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Adds nothing to ObjectPadControl; both constructors pass their arguments straight to the
	/// base.
	/// </summary>
	[Obsolete("From V02.02.00: Use ObjectPadControl instead")]
	public class ControlObjectPad : ObjectPadControl
	{
		#region Construction

		public ControlObjectPad() : base() { }

		public ControlObjectPad(IObjectPadManager pObjectPadManager, bool applyFilter)
			: base(pObjectPadManager, applyFilter) { }

		#endregion
	}

	/// <summary>
	/// Dialog wrapper whose content area is a single ObjectPadControl created in
	/// InitializeComponent.
	/// </summary>
	public class ObjectPadForm : SecondaryWindowForm
	{
		#region Construction

		public ObjectPadForm()
			: this(null) { }

		public ObjectPadForm(IObjectPadManager objectPadManager)
		{
			// Must run before the ObjectPadManager setter below, which dereferences
			// controlObjectPad.
			InitializeComponent();

			this.ObjectPadManager = objectPadManager;
		}

		#endregion

		#region IObjectPadManager

		public IObjectPadManager ObjectPadManager
		{
			get { return controlObjectPad.ObjectPadManager; }
			// Assigning the manager always refilters the grid, even when the value is null; the
			// button and header are only touched for a non-null manager, so assigning null leaves
			// the previous caption and title in place.
			set
			{
				controlObjectPad.ObjectPadManager = value;
				controlObjectPad.FilterGrid();

				if (controlObjectPad.ObjectPadManager != null)
				{
					// Falls back to buttonOK when no AcceptButton is assigned; AutoSize lets a
					// longer manager-supplied caption fit.
					Button button = this.AcceptButton == null ? this.buttonOK : (Button)this.AcceptButton;
					button.AutoSize = true;
					if (!string.IsNullOrEmpty(controlObjectPad.ObjectPadManager.AcceptButtonText))
					{
						button.Text = controlObjectPad.ObjectPadManager.AcceptButtonText;
					}

					// Manager is the header manager of the base window. Each of these lines reads
					// MyTypeDisplay again, so the manager must return a non-null TypeDisplay
					// whenever a Manager exists.
					if (Manager != null)
					{
						Manager.TitleText = controlObjectPad.ObjectPadManager.MyTypeDisplay.PluralText;
						Manager.TitleIcon = controlObjectPad.ObjectPadManager.MyTypeDisplay.Icon;
						Manager.DefinitionImage = controlObjectPad.ObjectPadManager.MyTypeDisplay.Image;
						Manager.DefinitionText = controlObjectPad.ObjectPadManager.MyTypeDisplay.GlossaryDefinition;
					}
				}
			}
		}

		#endregion

		#region SecondaryWindowForm Members

		/// <summary>
		/// Exposes the hosted pad as the window's content control.
		/// </summary>
		public override UserControl UserControl
		{
			get { return controlObjectPad; }
		}

		#endregion

		#region Windows Form Designer generated code
		private System.ComponentModel.IContainer components;
		private ObjectPadControl controlObjectPad;

		/// <summary>
		/// Only the designer container is disposed here; the hosted control belongs to
		/// panelUserControl and is released through the base disposal.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout: the pad is added to panelUserControl and sized from the form's
		/// resources, and its manager starts out null until the constructor assigns one.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ObjectPadForm));
			this.controlObjectPad = new TorvoZo.Windows.Forms.ObjectPadControl();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.panelHeader.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelUserControl.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelHeader
			// 
			this.panelHeader.Size = new System.Drawing.Size(592, 26);
			// 
			// panelMain
			// 
			this.panelMain.Size = new System.Drawing.Size(592, 301);
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.controlObjectPad);
			resources.ApplyResources(this.panelUserControl, "panelUserControl");
			// 
			// controlObjectPad
			// 
			resources.ApplyResources(this.controlObjectPad, "controlObjectPad");
			this.controlObjectPad.Name = "controlObjectPad";
			this.controlObjectPad.ObjectPadManager = null;
			// 
			// ObjectPadForm
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.Name = "ObjectPadForm";
			this.ShowUserControlHeader = false;
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.panelHeader.ResumeLayout(false);
			this.panelHeader.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelUserControl.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		/// <summary>
		/// Encodes the caller's save choice in DialogResult so that OnClosing can act on it:
		/// WithSave becomes OK, WithoutSave becomes Cancel and WithQuestion becomes None, which
		/// makes OnClosing ask the user. Any other value leaves DialogResult unchanged.
		/// </summary>
		public void Close(SaveOption saveOption)
		{
			switch (saveOption)
			{
				case SaveOption.WithSave:
					DialogResult = DialogResult.OK;
					break;
				case SaveOption.WithoutSave:
					DialogResult = DialogResult.Cancel;
					break;
				case SaveOption.WithQuestion:
					DialogResult = DialogResult.None;
					break;
			}

			this.Close();
		}

		/// <summary>
		/// Runs after the base handlers and only when the pad reports unsaved changes. Decision
		/// table: OK or Yes saves the property sheets, Cancel or No discards them, and anything
		/// else cancels the close.
		/// </summary>
		protected override void OnClosing(CancelEventArgs e)
		{
			base.OnClosing(e);

			if (controlObjectPad.SaveIsRequired)
			{
				// Zero means no answer. It stays zero unless the question is shown, so only the
				// None case can reach the Yes/No branches.
				StandardMessageBoxButtons standardMessageBoxButtons = 0;

				if (DialogResult == DialogResult.None)
				{
					// The caption is the header title when a Manager exists, otherwise a localized
					// inventory caption.
					standardMessageBoxButtons = StandardMessageBox.Show(this,
						 Localization.GetText(Properties.Resources.FormObjectPad_SaveBeforeClose, "ObjectPadForm_SaveBeforeClose"),
					    (Manager != null) ? Manager.TitleText : Properties.Resources.ControlObjectPad_Inventory,
						 MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, string.Empty);
				}

				// Example: Close(SaveOption.WithQuestion) sets None; if the user answers Yes, the
				// sheets are saved and the window closes.
				if ((DialogResult == DialogResult.OK) ||
					((DialogResult == DialogResult.None) && (standardMessageBoxButtons == StandardMessageBoxButtons.StandardYes)))
				{
					controlObjectPad.ClosePropertySheets(SaveOption.WithSave);
				}
				else if ((DialogResult == DialogResult.Cancel) ||
					((DialogResult == DialogResult.None) && (standardMessageBoxButtons == StandardMessageBoxButtons.StandardNo)))
				{
					controlObjectPad.ClosePropertySheets(SaveOption.WithoutSave);
				}
				else
				{
					// Reached when the user picks Cancel or dismisses the question, and also for a
					// DialogResult other than OK, Cancel or None (for example Abort): the window
					// stays open with its unsaved changes.
					e.Cancel = true;
				}
			}
		}
	}

	/// <summary>
	/// Adds nothing to ObjectPadForm; both constructors forward to it.
	/// </summary>
	[Obsolete("From V02.02.00: Use ObjectPadForm instead")]
	public class FormObjectPad : ObjectPadForm
	{
		#region Construction

		public FormObjectPad() : base() { }

		public FormObjectPad(IObjectPadManager pObjectPadManager)
			: base(pObjectPadManager) { }

		#endregion
	}

	/// <summary>
    /// Provides the standard features of an abstract super class for any object pad.
	/// </summary>
	public class ObjectPadManager : IObjectPadManager
	{
		/// <summary>
		/// Written only inside MyTypeDisplay when VisualObject is non-null; otherwise it stays
		/// null.
		/// </summary>
		private TypeDisplay _myTypeDisplay;
		/// <summary>
		/// Created on first read of AbortableTask and reused afterwards.
		/// </summary>
		private AbortableTask _abortableTask;

		[Obsolete("From V02.02.00: Use MyTypeDisplay instead.")]
		public virtual IVisualObject VisualObject
		{
			// Returns null here, so the base MyTypeDisplay also returns null unless a subclass
			// overrides one of the two.
			get { return null; }
		}

		/// <summary>
		/// Overridden.
		/// </summary>
		public virtual TypeDisplay MyTypeDisplay
		{
			get
			{
				// Each read builds a fresh TypeDisplay from the visual object's type texts, icon,
				// image and glossary definition and caches it; VisualObject is evaluated twice per
				// read.
				if (VisualObject != null)
				{
					IVisualObject visualObject = this.VisualObject;
					_myTypeDisplay = new TypeDisplay(typeof(ObjectPadManager),
						visualObject.TypeSingularText, visualObject.TypePluralText,
						visualObject.TypeIcon, visualObject.TypeImage, visualObject.TypeGlossaryDefiniton);
				}
				return _myTypeDisplay;
			}
		}

		/// <summary>
		/// Overridden.
		/// </summary>
		public virtual TypeDisplay[] HandledTypes
		{
			get { return null; }
		}

		/// <summary>
		/// Overridden.
		/// </summary>
		public virtual int TotalObjectsNumber
		{
			get { return 0; }
		}

		/// <summary>
		/// Overridden.
		/// </summary>
		public virtual int FilteredObjectsNumber
		{
			get { return 0; }
		}

		public virtual int CurrentPage
		{
			get { return 0; }
		}

		public virtual int TotalPagesNumber
		{
			get { return 0; }
		}

		/// <summary>
        /// Overridden. Default timout for <see cref="AbortableTask">long-lasting tasks</see> is set to 5 seconds.
		/// </summary>
		public virtual int ObjectTableCancelRefreshTimeout
		{
			// Passed as the timeout to AbortableTask.DoAbortableWork in DoRefresh, and only used
			// when ObjectTableCancelRefreshEnabled is true.
			get { return 5; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="AllowMassiveEdition"/> is false.
		/// </summary>
		public virtual bool AllowMassiveEdition
		{
			get { return false; }
		}

		/// <summary>Property is obsolete. Please use <see ref="AllowMassiveEdition"/> instead!</summary>
		[Obsolete("From V02.03.03: Use AllowMassiveEdition property instead!")]
		public virtual bool IsMassiveEditionAllowed
		{
			// Forwards to AllowMassiveEdition, so overriding the newer property also changes this
			// one.
			get { return AllowMassiveEdition; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="AllowAdditionalFilters"/> is false.
		/// </summary>
		public virtual bool AllowAdditionalFilters
		{
			get { return false; }
		}

		/// <summary>Property is obsolete. Please use <see ref="AllowAdditionalFilters"/> instead!</summary>
		[Obsolete("From V02.03.03: Use AllowAdditionalFilters property instead!")]
		public virtual bool IsAdditionalFiltersAllowed
		{
			get { return AllowAdditionalFilters; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="AllowAdvancedFilters"/> is false.
		/// </summary>
		public virtual bool AllowAdvancedFilters
		{
			get { return false; }
		}

		/// <summary>Property is obsolete. Please use <see ref="AllowAdvancedFilters"/> instead!</summary>
		[Obsolete("From V02.03.03: Use AllowAdvancedFilters property instead!")]
		public virtual bool IsAdvancedFilterAllowed
		{
			get { return AllowAdvancedFilters; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="AllowNavigation"/> is false.
		/// </summary>
		public virtual bool AllowNavigation
		{
			get { return false; }
		}

		/// <summary>Property is obsolete. Please use <see ref="AllowNavigation"/> instead!</summary>
		[Obsolete("From V02.03.03: Use AllowNavigation property instead!")]
		public virtual bool IsNavigationAllowed
		{
			get { return AllowNavigation; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="AllowMultiSort"/> is true.
		/// </summary>
		public virtual bool AllowMultiSort
		{
			get { return true; }
		}

		public virtual DataTable ObjectTable
		{
			get { return null; }
		}

		public virtual string ObjectIdProperty
		{
			get { return null; }
		}

		public virtual List<OneToOneRelationStruct> AdditionalReports
		{
			get { return null; }
		}

		public virtual IAdvancedFilter[] AdvancedFilters
		{
			get { return null; }
		}

		public virtual IObjectPadManager AdvancedFilterPadManager
		{
			get { return null; }
		}

		/// <summary>
		/// The base setter discards the value and only raises FocusedIdChanged; overrides that
		/// store the id should still raise the event.
		/// </summary>
		public virtual object FocusedId
		{
			get { return null; }
			set { OnFocusedIdChanged(EventArgs.Empty); }
		}

		public virtual IStorableObject FocusedObject
		{
			get { return null; }
		}

		public virtual object[] SelectedIds
		{
			get { return null; }
			// Same pattern: the value is ignored and only SelectedIdsChanged is raised.
			set { OnSelectedIdsChanged(EventArgs.Empty); }
		}

		public virtual object[] BoldIds
		{
			get { return null; }
			// Same pattern for the bold ids; only BoldIdsChanged is raised.
			set { OnBoldIdsChanged(EventArgs.Empty); }
		}

		public virtual ColumnFilter[] DefaultColumnFilters
		{
			get { return null; }
		}

		public virtual AdditionalFilter[] DefaultAdditionalFilters
		{
			get { return null; }
		}

		public virtual IAdvancedFilter DefaultAdvancedFilter
		{
			get { return null; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="OpenEnabled"/> is true.
		/// </summary>
		public virtual bool OpenEnabled
		{
			get { return true; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="AddEnabled"/> is true.
		/// </summary>
		public virtual bool AddEnabled
		{
			get { return true; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="DuplicateEnabled"/> is true.
		/// </summary>
		public virtual bool DuplicateEnabled
		{
			get { return true; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="DeleteEnabled"/> is true.
		/// </summary>
		public virtual bool DeleteEnabled
		{
			get { return true; }
		}

		/// <summary>
		/// Overridden.
		/// </summary>
		public virtual string AcceptButtonText
		{
			get { return null; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="ObjectTableCancelRefreshEnabled"/> is false.
		/// </summary>
		public virtual bool ObjectTableCancelRefreshEnabled
		{
			get { return false; }
		}

		/// <summary>
		/// Overridden.
		/// </summary>
		public virtual FormWindowState PropertySheetWindowState
		{
			get { return FormWindowState.Normal; }
		}

		/// <summary>
		/// Overridden.
		/// </summary>
		public virtual Point PropertySheetLocation
		{
			get { return Point.Empty; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="AllowGridReport"/> is false.
		/// </summary>
		public virtual bool AllowGridReport
		{
			get { return false; }
		}

		/// <summary>
		/// Overridden. Default value of <see cref="AllowReportSheet"/> is false.
		/// </summary>
		public virtual bool AllowReportSheet
		{
			get { return false; }
		}

		public virtual event EventHandler TotalObjectsNumberChanged;

		/// <summary>
		/// Each On… helper checks for subscribers before invoking, so raising an event with no
		/// handlers does nothing.
		/// </summary>
		protected virtual void OnTotalObjectsNumberChanged(EventArgs e)
		{
			if (TotalObjectsNumberChanged != null)
			{
				TotalObjectsNumberChanged(this, e);
			}
		}

		public virtual event EventHandler ObjectTableChanged;

		protected virtual void OnObjectTableChanged(EventArgs e)
		{
			if (ObjectTableChanged != null)
			{
				ObjectTableChanged(this, e);
			}
		}

		public virtual event EventHandler ObjectTableRefreshing;

		protected virtual void OnObjectTableRefreshing(EventArgs e)
		{
			if (ObjectTableRefreshing != null)
			{
				ObjectTableRefreshing(this, e);
			}
		}

		public virtual event EventHandler ObjectTableRefreshed;

		/// <summary>
		/// Raises ObjectTableRefreshed despite the helper's name.
		/// </summary>
		protected virtual void OnObjectTableRefreshedChanged(EventArgs e)
		{
			if (ObjectTableRefreshed != null)
			{
				ObjectTableRefreshed(this, e);
			}
		}

		public virtual event EventHandler AdvancedFiltersChanged;

		protected virtual void OnAdvancedFiltersChanged(EventArgs e)
		{
			if (AdvancedFiltersChanged != null)
			{
				AdvancedFiltersChanged(this, e);
			}
		}

		public virtual event EventHandler AdvancedFilterPadManagerChanged;

		protected virtual void OnAdvancedFilterPadManagerChanged(EventArgs e)
		{
			if (AdvancedFilterPadManagerChanged != null)
			{
				AdvancedFilterPadManagerChanged(this, e);
			}
		}

		public virtual event EventHandler FocusedIdChanged;

		protected virtual void OnFocusedIdChanged(EventArgs e)
		{
			if (FocusedIdChanged != null)
			{
				FocusedIdChanged(this, e);
			}
		}

		public virtual event EventHandler SelectedIdsChanged;

		protected virtual void OnSelectedIdsChanged(EventArgs e)
		{
			if (SelectedIdsChanged != null)
			{
				SelectedIdsChanged(this, e);
			}
		}

		public virtual event EventHandler BoldIdsChanged;

		protected virtual void OnBoldIdsChanged(EventArgs e)
		{
			if (BoldIdsChanged != null)
			{
				BoldIdsChanged(this, e);
			}
		}

		public virtual PropertySheetControl GetPropertySheetControl(object id, out Size propertySheetSize)
		{
			// The out size is always empty and no control is returned.
			propertySheetSize = new Size();
			return null;
		}

		public virtual IStorableObject GetObject(object id)
		{
			return null;
		}

		public virtual FilterDialogBase GetFilterDialog(string columnName)
		{
			return null;
		}

		public virtual UserControl GetAdditionalFiltersControl()
		{
			return null;
		}

		public virtual AdditionalFilter[] GetUpdatedAdditionalFilters()
		{
			return null;
		}

		public virtual string GetAdditionalFiltersString(AdditionalFilter[] additionalFilters)
		{
			// Ignores its argument and returns the same localized text for any set of filters,
			// including null.
			return Localization.GetText(Properties.Resources.ObjectPadManager_AdditionalFiltersSpecified, "ObjectPadManager_AdditionalFiltersSpecified");
		}

		/// <summary>
		/// Reports no cancellation and delegates to the single-argument overload, so overriding
		/// that overload covers both entry points.
		/// </summary>
		public virtual void ApplyFilter(IAdvancedFilter advancedFilter, out bool cancelledByUser)
		{
			cancelledByUser = false;
			ApplyFilter(advancedFilter);
		}

		public virtual void ApplyFilter(IAdvancedFilter advancedFilter)
		{

		}

		/// <summary>
		/// Drops additionalFilters and chains down to the column-filter overloads. A subclass that
		/// overrides only ApplyFilter(ColumnFilter[]) therefore receives every column-filter call,
		/// with cancelledByUser set to false.
		/// </summary>
		public virtual void ApplyFilter(ColumnFilter[] columnFilters, AdditionalFilter[] additionalFilters,
			 out bool cancelledByUser)
		{
			ApplyFilter(columnFilters, out cancelledByUser);
		}

		public virtual void ApplyFilter(ColumnFilter[] columnFilters, out bool cancelledByUser)
		{
			cancelledByUser = false;
			ApplyFilter(columnFilters);
		}

		public virtual void ApplyFilter(ColumnFilter[] columnFilters)
		{

		}

		/// <summary>
		/// No-op; the hosted control may still call it, so overriding is how sorting takes effect.
		/// </summary>
		public virtual void ApplySort(ColumnSort[] columnSortObjects)
		{

		}

		/// <summary>
		/// No-op by default; subclasses would typically wrap their reload in DoRefresh.
		/// </summary>
		public virtual void RefreshData()
		{
			
		}

        public virtual ReportDocument GetReportSheet(object objectId)
		{
			return null;
		}

        public virtual ReportDocument GetGridReport()
		{
			return null;
		}

		public virtual ReportDocument GetAdditionalReport(OneToOneRelationStruct additionalReport)
		{
			return null;
		}

		public virtual ColumnDisplay[] GetColumnsToDisplay()
		{
			return null;
		}

		public virtual ColumnSort[] GetDefaultColumnsToSort()
		{
			return null;
		}

		public virtual IStorableObject AddNewObject(Type objectType)
		{
			return null;
		}

		/// <summary>
		/// The paging methods do nothing by default, matching the zero page counts and
		/// AllowNavigation returning false.
		/// </summary>
		public virtual void GoToFirstPage()
		{
			
		}
		public virtual void GoToPreviousPage()
		{
			
		}

		public virtual void GoToNextPage()
		{

		}

		public virtual void GoToLastPage()
		{

		}

        /// <summary>
        /// Plain auto-property with no default value, so it starts as null.
        /// </summary>
        public virtual string WaitingMessage { get; set; }

        /// <summary>
        /// Creates the task on first access and then returns the same instance, so every refresh
        /// shares one AbortableTask.
        /// </summary>
        public AbortableTask AbortableTask
        {
            get
            {
                if (_abortableTask == null)
                {
                    _abortableTask = new AbortableTask();
                }
                return _abortableTask;
            }
        }

        /// <summary>
        /// When cancellable refresh is enabled, the delegate runs through AbortableTask with
        /// ObjectTableCancelRefreshTimeout (5 by default) and the returned flag becomes
        /// cancelledByUser. Otherwise the delegate runs directly on the calling thread and
        /// cancelledByUser is always false.
        /// </summary>
        protected virtual void DoRefresh(AbortableTask.Worker refreshDelegate, out bool cancelledByUser)
        {
            if (ObjectTableCancelRefreshEnabled)
            {
                cancelledByUser = AbortableTask.DoAbortableWork(refreshDelegate, this.ObjectTableCancelRefreshTimeout);
            }
            else
            {
                refreshDelegate();
                cancelledByUser = false;
            }
        }
	}

	/// <summary>
	/// Plain property bag: the clicked report, object name, type and value, and the link value.
	/// NewReportDocument is a separate settable slot that the parameterless constructor leaves
	/// null.
	/// </summary>
	public class HyperLinkClickEventArgs : EventArgs
	{
		public HyperLinkClickEventArgs()
		{ }

		public ReportDocument ReportDocument { get; set; }
		public string ObjectName { get; set; }
		public ObjectType ObjectType { get; set; }
		public string ObjectValue { get; set; }
		public string HyperLinkValue { get; set; }
		public ReportDocument NewReportDocument { get; set; }
	}
}
