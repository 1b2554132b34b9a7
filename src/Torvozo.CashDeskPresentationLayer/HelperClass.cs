/*
 * Turns a window-request event args object into a modal dialog owned by ownerForm. A
 * SecondaryWindowEventArgs without a control is mapped to a SecondaryWindowForm subclass according
 * to the runtime type of its manager. One carrying a control and an ICustomizedWindowManager wraps
 * that control in FormCustomized. DataCarrierViewWindowEventArgs build a FormDataCarrierView. The
 * dialog result is stored on the form's manager, and a SecondaryWindowEventArgs request that
 * matches no branch is passed to PresentationLayerHelper.OnSecondaryWindowRequired. The owner's
 * cursor is a wait cursor while work runs, the default cursor while the dialog is open, and is
 * restored at the end.
 */
namespace Torvozo.CashDeskPresentationLayer
{
	using System;
	using System.Windows.Forms;
	using Torvozo.PresentationLayer;
	using TorvoZo.Windows.Forms;

	public static class HelperClass
	{
		#region Public methods

		/// <summary>
		/// Returns without doing anything when either argument is null.
		/// </summary>
		public static void OnWindowRequired(Form ownerForm, EventArgs windowRequiredEventArgs)
		{
			if (ownerForm == null || windowRequiredEventArgs == null)
			{
				return;
			}

			Cursor restoreCursor = ownerForm.Cursor;
			ownerForm.Cursor = Cursors.WaitCursor;
			try
			{
				bool handleUserControl = false;
				SecondaryWindowForm secondaryWindowForm = null;
				// Both casts are tried, but the swea branches are tested first, so dcvwea is used
				// only when neither swea branch applies.
				SecondaryWindowEventArgs swea = windowRequiredEventArgs as SecondaryWindowEventArgs;
				DataCarrierViewWindowEventArgs dcvwea = windowRequiredEventArgs as DataCarrierViewWindowEventArgs;
				// The interface checks below run in order and the first match wins, so a manager
				// implementing several of these interfaces gets the earliest form. A manager that
				// matches none leaves secondaryWindowForm null and reaches the fallback at the
				// bottom.
				if (swea != null && swea.Control == null)
				{
					if (swea.Manager is IAdditionalProductWindowManager)
					{
						secondaryWindowForm = new FormAdditionalProduct((IAdditionalProductWindowManager)swea.Manager);
					}
					else if (swea.Manager is ICoderMaintenanceWindowManager)
					{
						secondaryWindowForm = new FormCoderMaintenance((ICoderMaintenanceWindowManager)swea.Manager);
					}
					else if (swea.Manager is IPaymentsWindowManager)
					{
						secondaryWindowForm = new FormPayments((IPaymentsWindowManager)swea.Manager);
					}					
					else if (swea.Manager is IOnLineConfigurationWindowManager)
					{
						secondaryWindowForm = new FormOnLineConfiguration((IOnLineConfigurationWindowManager)swea.Manager);
					}
					else if (swea.Manager is IIssuingConfigurationWindowManager)
					{
						secondaryWindowForm = new FormIssuingConfiguration((IIssuingConfigurationWindowManager)swea.Manager);
					}
					else if (swea.Manager is IFiscalDeviceConfigurationWindowManager)
					{
						secondaryWindowForm = new FormFiscalDeviceConfiguration((IFiscalDeviceConfigurationWindowManager)swea.Manager);
					}					
					else if (swea.Manager is IShiftHistoryWindowManager)
					{
						secondaryWindowForm = new FormShiftHistory((IShiftHistoryWindowManager)swea.Manager);
					}
					else if (swea.Manager is IReportsWindowManager)
					{
						secondaryWindowForm = new FormReports((IReportsWindowManager)swea.Manager);
					}
					else if (swea.Manager is ITraceConfigurationWindowManager)
					{
						secondaryWindowForm = new FormTraceConfiguration((ITraceConfigurationWindowManager)swea.Manager);
					}
					else if (swea.Manager is ITraceWindowManager)
					{
						secondaryWindowForm = new FormTrace((ITraceWindowManager)swea.Manager);
					}
					else if (swea.Manager is IReceiptConfigurationWindowManager)
					{
						secondaryWindowForm = new FormReceiptConfiguration((IReceiptConfigurationWindowManager)swea.Manager);
					}
					else if (swea.Manager is IPaymentTerminalConfigurationWindowManager)
					{
						secondaryWindowForm = new FormPaymentTerminalConfiguration((IPaymentTerminalConfigurationWindowManager)swea.Manager);
					}
					else if (swea.Manager is IPreferencesWindowManager)
					{
						secondaryWindowForm = new FormPreferences((IPreferencesWindowManager)swea.Manager);
					}
					else if (swea.Manager is ILoginWindowManager)
					{
						secondaryWindowForm = new FormLogin((ILoginWindowManager)swea.Manager);
					}
					else if (swea.Manager is IPaymentTypeFilterWindowManager)
					{
						secondaryWindowForm = new FormPaymentTypeFilter((IPaymentTypeFilterWindowManager)swea.Manager);
					}
					else if (swea.Manager is ITransactionFilterWindowManager)
					{
						secondaryWindowForm = new FormTransactionFilter((ITransactionFilterWindowManager)swea.Manager);
					}
					else if (swea.Manager is IDataCarrierApplicationWindowManager)
					{
						secondaryWindowForm = new FormDataCarrierApplication((IDataCarrierApplicationWindowManager)swea.Manager);
					}
					else if (swea.Manager is IDataCarrierPermissionWindowManager)
					{
						secondaryWindowForm = new FormDataCarrierPermission((IDataCarrierPermissionWindowManager)swea.Manager);
					}
					else if (swea.Manager is ICustomerDisplayConfigurationWindowManager)
					{
						secondaryWindowForm = new FormCustomerDisplayConfiguration((ICustomerDisplayConfigurationWindowManager)swea.Manager);
					}
					else if (swea.Manager is IInformationDataWindowManager)
					{
						secondaryWindowForm = new FormInformationData((IInformationDataWindowManager)swea.Manager);
					}
					else if (swea.Manager is IGlobalSearchWindowManager)
					{
						secondaryWindowForm = new FormGlobalSearch((IGlobalSearchWindowManager)swea.Manager);
					}
					else if (swea.Manager is IMoneyWindowManager)
					{
						secondaryWindowForm = new FormMoney((IMoneyWindowManager)swea.Manager);
					}
				}
				else if (swea != null && swea.Control != null && swea.Manager is ICustomizedWindowManager)
				{
					// Marks this path so that, once the dialog closes, the form's UserControl is
					// set back to null before the form is disposed.
					handleUserControl = true;
					secondaryWindowForm = new FormCustomized((ICustomizedWindowManager)swea.Manager);
					secondaryWindowForm.UserControl = (UserControl)swea.Control;
					// A manual start position is required for Location to take effect.
					secondaryWindowForm.StartPosition = FormStartPosition.Manual;
					secondaryWindowForm.Location = PresentationLayerHelper.cStandardWindowLocation;
				}
				else if (dcvwea != null)
				{
					DataCarrierViewWindowEventArgs dcwea = (DataCarrierViewWindowEventArgs)windowRequiredEventArgs;
					secondaryWindowForm = new FormDataCarrierView(dcwea.DataCarrierViewWindowManager, dcwea.AvailableMediaWindowManager, dcwea.DataCarrierLoadingMedium);
				}
				// A null form here means no branch matched, for example a control paired with a
				// non-customized manager.
				if (secondaryWindowForm != null)
				{
					using (secondaryWindowForm)
					{
						if (ownerForm != null)
						{
							secondaryWindowForm.Owner = ownerForm;
						}
						// Creates the form's handle and controls while the wait cursor is still
						// showing; the default cursor appears only once the dialog is about to
						// open.
						secondaryWindowForm.CreateControl();
						ownerForm.Cursor = Cursors.Default;

						// ShowDialog blocks until the dialog closes, and its result is then
						// written to the form's manager.
						secondaryWindowForm.Manager.DialogResult = secondaryWindowForm.ShowDialog(ownerForm);
						ownerForm.Cursor = Cursors.WaitCursor;

						// Processes pending window messages, such as repaints of the owner, before
						// the cleanup runs.
						Application.DoEvents();
						
						if (handleUserControl)
						{
							secondaryWindowForm.UserControl = null;
						}

						secondaryWindowForm.Dispose();
					}
				}
				else if (windowRequiredEventArgs is SecondaryWindowEventArgs)
				{
					PresentationLayerHelper.OnSecondaryWindowRequired(ownerForm, (SecondaryWindowEventArgs)windowRequiredEventArgs);
				}
			}
			finally
			{
				// Restores the cursor the owner had on entry, even if building or showing the
				// dialog throws.
				ownerForm.Cursor = restoreCursor;
			}
		}

		#endregion
	}
}
