using System;
using System.Windows.Forms;

using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    public static partial class PresentationLayerHelper
    {
        /// <summary>
        /// Shows, modal to owner, the window of this library that fits the requested manager, and
        /// stores the way it was closed in the manager's DialogResult. A manager that no window of
        /// this library fits is left alone.
        /// </summary>
        public static void OnSecondaryWindowRequired(Form owner, SecondaryWindowEventArgs e)
        {
            if (e == null || e.Manager == null)
            {
                return;
            }

            SecondaryWindowForm secondaryWindowForm = CreateSecondaryWindowForm(e.Manager);
            if (secondaryWindowForm == null)
            {
                return;
            }

            Cursor restoreCursor = (owner != null) ? owner.Cursor : Cursors.Default;
            using (secondaryWindowForm)
            {
                if (owner != null)
                {
                    secondaryWindowForm.Owner = owner;
                    owner.Cursor = Cursors.Default;
                }
                secondaryWindowForm.CreateControl();
                try
                {
                    // Stored whatever button closed the window.
                    e.Manager.DialogResult = secondaryWindowForm.ShowDialog(owner);
                }
                finally
                {
                    if (owner != null)
                    {
                        owner.Cursor = restoreCursor;
                    }
                }
            }
        }

        /// <summary>
        /// The window for a manager; derived interfaces are tested first. Null when none fits.
        /// </summary>
        private static SecondaryWindowForm CreateSecondaryWindowForm(ISecondaryWindowManager manager)
        {
            if (manager is IObjectPadWindowManager)
            {
                return new ObjectPadForm((IObjectPadWindowManager)manager);
            }
            else if (manager is IPropertySheetWindowManager)
            {
                return new FormPropertySheet((IPropertySheetWindowManager)manager);
            }
            else if (manager is IAdditionalDataWindowManager)
            {
                return new FormAdditionalData((IAdditionalDataWindowManager)manager);
            }
            else if (manager is IDateTimeSelectionWindowManager)
            {
                return new FormDateTimeSelection((IDateTimeSelectionWindowManager)manager);
            }
            else if (manager is IEMailWindowManager)
            {
                return new FormEMail((IEMailWindowManager)manager);
            }
            else if (manager is IEMailConfigurationWindowManager)
            {
                return new FormEMailConfiguration((IEMailConfigurationWindowManager)manager);
            }
            else if (manager is IGenericWindowManager)
            {
                return new FormGeneric((IGenericWindowManager)manager);
            }
            else if (manager is IGenericCaptureWindowManager)
            {
                return new FormGenericCapture((IGenericCaptureWindowManager)manager);
            }
            else if (manager is IListWindowManager)
            {
                return new FormList((IListWindowManager)manager);
            }
            else if (manager is ICheckListWindowManager)
            {
                return new FormCheckList((ICheckListWindowManager)manager);
            }
            else if (manager is ILoginWindowManager)
            {
                return new FormLogin((ILoginWindowManager)manager);
            }
            else if (manager is IAboutBoxManager)
            {
                return new AboutBox((IAboutBoxManager)manager);
            }
            return null;
        }
    }
}
