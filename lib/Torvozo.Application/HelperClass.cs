using System;
using System.Collections.Generic;
using System.Reflection;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    /// <summary>
    /// Messages of the window managers and the data control managers built from attribute types,
    /// shared by the applications.
    /// </summary>
    public static class HelperClass
    {
        /// <summary>
        /// Localization domain of these messages; the order of the enum values must match the
        /// stored texts.
        /// </summary>
        private const int _cLocalizationDomain = 0;
        private enum LocalizationEnum
        {
            EMailConfigurationMissing,
            SMTPServerAddressMissing,
            ShipperAddressMissing
        }

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(Assembly.GetExecutingAssembly().GetName().Name + ".mdb", _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// A mail can be sent only with a configuration that names the SMTP server and the
        /// shipper address.
        /// </summary>
        public static ValidationView ValidateEMailConfiguration(EMailConfigurationView eMailConfiguration)
        {
            if (eMailConfiguration == null)
            {
                return new ValidationView(false, FindMessage(LocalizationEnum.EMailConfigurationMissing));
            }
            if (string.IsNullOrWhiteSpace(eMailConfiguration.SMTPServerAddress))
            {
                return new ValidationView(false, FindMessage(LocalizationEnum.SMTPServerAddressMissing));
            }
            if (string.IsNullOrWhiteSpace(eMailConfiguration.ShipperAddress))
            {
                return new ValidationView(false, FindMessage(LocalizationEnum.ShipperAddressMissing));
            }
            return new ValidationView(true);
        }

        /// <summary>
        /// Arguments of a message box with an OK button and the information icon.
        /// </summary>
        public static StandardMessageBoxEventArgs GetStandardMessageBoxEventArgs(string text, string caption)
        {
            return new StandardMessageBoxEventArgs(text, caption, StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Information);
        }

        /// <summary>
        /// Shows the message of a validation that failed; a null or successful validation shows
        /// nothing.
        /// </summary>
        public static void ShowValidationViewMessage(IWindowManager windowManagerOwner, ValidationView validationView)
        {
            if (validationView != null && !validationView.Value)
            {
                ShowMessageBox(windowManagerOwner, validationView.Message, string.Empty, StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// As above, the message preceded by a line naming what was validated.
        /// </summary>
        public static void ShowValidationViewMessage(IWindowManager windowManagerOwner, ValidationView validationView, string messagePrefix)
        {
            if (validationView != null && !validationView.Value)
            {
                string text = string.IsNullOrEmpty(messagePrefix) ? validationView.Message : messagePrefix + Environment.NewLine + validationView.Message;
                ShowMessageBox(windowManagerOwner, text, string.Empty, StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Warning);
            }
        }

        public static StandardMessageBoxButtons ShowInformationMessageBox(IWindowManager windowManagerOwner, string text, string caption)
        {
            return ShowMessageBox(windowManagerOwner, text, caption, StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Information);
        }

        public static StandardMessageBoxButtons ShowWarningMessageBox(IWindowManager windowManagerOwner, string text)
        {
            return ShowWarningMessageBox(windowManagerOwner, text, string.Empty);
        }

        public static StandardMessageBoxButtons ShowWarningMessageBox(IWindowManager windowManagerOwner, string text, string caption)
        {
            return ShowMessageBox(windowManagerOwner, text, caption, StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Warning);
        }

        /// <summary>
        /// Asks a yes/no question; the answer is the button pressed.
        /// </summary>
        public static StandardMessageBoxButtons ShowQuestionMessageBox(IWindowManager windowManagerOwner, string text, string caption)
        {
            return ShowMessageBox(windowManagerOwner, text, caption, StandardMessageBoxButtons.YesNo, StandardMessageBoxIcon.Question);
        }

        /// <summary>
        /// The message goes to the owner's window through the owner's StandardMessageBoxRequired
        /// event; when no window handles it, the box is shown without owner.
        /// </summary>
        private static StandardMessageBoxButtons ShowMessageBox(IWindowManager windowManagerOwner, string text, string caption,
            StandardMessageBoxButtons buttons, StandardMessageBoxIcon icon)
        {
            StandardMessageBoxEventArgs e = new StandardMessageBoxEventArgs(text, caption, buttons, icon);
            if (windowManagerOwner != null)
            {
                MethodInfo raise = windowManagerOwner.GetType().GetMethod("OnStandardMessageBoxRequired",
                    BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null,
                    new Type[] { typeof(StandardMessageBoxEventArgs) }, null);
                if (raise != null)
                {
                    raise.Invoke(windowManagerOwner, new object[] { e });
                }
            }
            if (!e.Handled)
            {
                e.Result = StandardMessageBox.Show(e.Parameters);
            }
            return e.Result;
        }

        /// <summary>
        /// Manager of a list control offering the items of a list attribute type, its default
        /// value selected.
        /// </summary>
        public static IListDataControlManager GetListAttributeTypeViewControlManager(ListAttributeTypeView listAttributeType)
        {
            List<ListItem> items = new List<ListItem>();
            if (listAttributeType.List != null)
            {
                foreach (ListItemView itemView in listAttributeType.List)
                {
                    items.Add(new ListItem(itemView.Id, itemView.StringRepresentation));
                }
            }
            int maxLength = 0;
            StringAttributeTypeView outsideString = listAttributeType.ValueOutsideList as StringAttributeTypeView;
            if (outsideString != null)
            {
                maxLength = outsideString.Length;
            }
            return new ListDataControlManager(listAttributeType.StringRepresentation, listAttributeType.DefaultValue, false, false,
                items.ToArray(), listAttributeType.ValueOutsideList != null, false, maxLength);
        }
    }
}
