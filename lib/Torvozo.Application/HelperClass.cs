using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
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
            ShipperAddressMissing,
            AttributeValueSkipped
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
        /// Shows the message of a validation that failed, and the warning of one that passed with
        /// a message (the callers give a blocked card or no customer found so); a null validation,
        /// or a passed one without message, shows nothing.
        /// </summary>
        public static void ShowValidationViewMessage(IWindowManager windowManagerOwner, ValidationView validationView)
        {
            if (validationView != null && (!validationView.Value || !string.IsNullOrEmpty(validationView.Message)))
            {
                ShowMessageBox(windowManagerOwner, validationView.Message, string.Empty, StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// As above, the message preceded by a line naming what was validated.
        /// </summary>
        public static void ShowValidationViewMessage(IWindowManager windowManagerOwner, ValidationView validationView, string messagePrefix)
        {
            if (validationView != null && (!validationView.Value || !string.IsNullOrEmpty(validationView.Message)))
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
        /// Asks a question answered by one of the buttons given, each named by its DisplayedName;
        /// the answer is the button pressed, the default one when the box is closed otherwise.
        /// </summary>
        public static OneToOneRelationStruct ShowQuestionMessageBox(IWindowManager windowManagerOwner, string text, string caption,
            List<OneToOneRelationStruct> buttons, OneToOneRelationStruct defaultButton)
        {
            return ShowCustomMessageBox(windowManagerOwner, text, caption, buttons, defaultButton, System.Drawing.SystemIcons.Question);
        }

        public static OneToOneRelationStruct ShowInformationMessageBox(IWindowManager windowManagerOwner, string text, string caption,
            List<OneToOneRelationStruct> buttons, OneToOneRelationStruct defaultButton)
        {
            return ShowCustomMessageBox(windowManagerOwner, text, caption, buttons, defaultButton, System.Drawing.SystemIcons.Information);
        }

        private static OneToOneRelationStruct ShowCustomMessageBox(IWindowManager windowManagerOwner, string text, string caption,
            List<OneToOneRelationStruct> buttons, OneToOneRelationStruct defaultButton, System.Drawing.Icon icon)
        {
            OneToOneRelationStruct answer = defaultButton;
            System.Windows.Forms.Cursor initialCursor = windowManagerOwner != null ? windowManagerOwner.Cursor : null;
            using (System.Windows.Forms.Form form = new System.Windows.Forms.Form())
            {
                form.Text = caption ?? string.Empty;
                form.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
                form.MinimizeBox = false;
                form.MaximizeBox = false;
                form.ShowInTaskbar = false;
                form.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
                System.Windows.Forms.PictureBox picture = new System.Windows.Forms.PictureBox();
                picture.Image = icon.ToBitmap();
                picture.Bounds = new System.Drawing.Rectangle(12, 12, 32, 32);
                form.Controls.Add(picture);
                System.Windows.Forms.Label label = new System.Windows.Forms.Label();
                label.Text = text ?? string.Empty;
                label.Location = new System.Drawing.Point(56, 12);
                label.MaximumSize = new System.Drawing.Size(400, 0);
                label.AutoSize = true;
                form.Controls.Add(label);
                int top = Math.Max(56, label.PreferredHeight + 24);
                int left = 12;
                foreach (OneToOneRelationStruct button in buttons)
                {
                    System.Windows.Forms.Button control = new System.Windows.Forms.Button();
                    control.Text = button.DisplayedName;
                    control.AutoSize = true;
                    control.MinimumSize = new System.Drawing.Size(90, 30);
                    control.Location = new System.Drawing.Point(left, top);
                    OneToOneRelationStruct pressed = button;
                    control.Click += (sender, e) => { answer = pressed; form.DialogResult = System.Windows.Forms.DialogResult.OK; };
                    form.Controls.Add(control);
                    if (object.Equals(button.RelatedObject, defaultButton.RelatedObject))
                    {
                        form.AcceptButton = control;
                        form.ActiveControl = control;
                    }
                    left += control.PreferredSize.Width + 8;
                }
                form.ClientSize = new System.Drawing.Size(Math.Max(left + 4, Math.Min(468, label.PreferredWidth + 68)), top + 42);
                if (windowManagerOwner != null)
                {
                    windowManagerOwner.Cursor = System.Windows.Forms.Cursors.Default;
                }
                form.ShowDialog();
            }
            if (windowManagerOwner != null)
            {
                windowManagerOwner.Cursor = initialCursor;
            }
            return answer;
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
        /// The label of an attribute's control: its name, a star when a value is mandatory, and
        /// the note that the value was skipped when it was.
        /// </summary>
        public static string GetAttributeTypeViewLabel(AttributeTypeView attributeTypeView, bool valueSkipped)
        {
            string label = attributeTypeView.StringRepresentation ?? string.Empty;
            if ((attributeTypeView.AttributeValueRestrictions & AttributeValueRestrictionsEnum.Mandatory) == AttributeValueRestrictionsEnum.Mandatory)
            {
                label += " *";
            }
            else if (valueSkipped)
            {
                label += " (" + FindMessage(LocalizationEnum.AttributeValueSkipped) + ")";
            }
            return label;
        }

        /// <summary>
        /// The value an attribute's control holds: the item picked (as ListItemView) for list and
        /// object pad attributes, the value itself for the others.
        /// </summary>
        public static object GetAttributeValueFrom(AttributeTypeView attributeTypeView, IDataControlManager controlManager)
        {
            object value = controlManager.Value;
            ListItem item = value as ListItem;
            if (item != null && (attributeTypeView is ListAttributeTypeView || attributeTypeView is ObjectPadAttributeTypeView))
            {
                return new ListItemView(item.Id, item.Name);
            }
            return value;
        }

        /// <summary>
        /// The control that captures an object pad attribute: it shows the object picked in the
        /// pad, which the caller attaches to the manager.
        /// </summary>
        public static Control GetObjectPadControlFromAttributeType(IWindowManager windowManager, ObjectPadAttributeTypeView attributeTypeView, out IDataControlManager controlManager)
        {
            ObjectPadStringDataControlManager manager = new ObjectPadStringDataControlManager(GetAttributeTypeViewLabel(attributeTypeView, false),
                attributeTypeView.DefaultValue, false, UseTouchScreen());
            controlManager = manager;
            return new ControlStringData(manager);
        }

        /// <summary>
        /// The control that captures an attribute of the type given, and its manager, which
        /// starts with the type's default value; null (and no manager) for a type no control
        /// captures.
        /// </summary>
        public static Control GetControlFromAttributeType(IWindowManager windowManager, AttributeTypeView attributeTypeView, out IDataControlManager controlManager)
        {
            string name = GetAttributeTypeViewLabel(attributeTypeView, false);
            object value = attributeTypeView.DefaultValue;
            bool useTouchScreen = UseTouchScreen();
            controlManager = null;
            if (attributeTypeView is ListAttributeTypeView)
            {
                IListDataControlManager listManager = GetListAttributeTypeViewControlManager((ListAttributeTypeView)attributeTypeView);
                listManager.Name = name;
                controlManager = listManager;
                return new ControlListData(listManager);
            }
            if (attributeTypeView is DateAttributeTypeView)
            {
                DateAttributeTypeView date = (DateAttributeTypeView)attributeTypeView;
                DateTimeTypeEnum dateTimeType = date.DateType == DateAttributeTypeEnum.Time ? DateTimeTypeEnum.Time
                    : (date.DateType == DateAttributeTypeEnum.Date ? DateTimeTypeEnum.Date : DateTimeTypeEnum.DateTime);
                DateTimeDataControlManager dateManager = new DateTimeDataControlManager(name, value, false, useTouchScreen, date.MinValue, date.MaxValue, dateTimeType);
                controlManager = dateManager;
                return new ControlDateTimeData(dateManager);
            }
            if (attributeTypeView is NumericAttributeTypeView)
            {
                NumericAttributeTypeView numeric = (NumericAttributeTypeView)attributeTypeView;
                bool decimalAllowed = numeric.NumericType == NumericAttributeTypeEnum.Decimal || numeric.NumericType == NumericAttributeTypeEnum.Float;
                NumericDataControlManager numericManager = new NumericDataControlManager(name, value, false, useTouchScreen, decimalAllowed, false, numeric.MinValue, numeric.MaxValue);
                controlManager = numericManager;
                return new ControlNumericData(numericManager);
            }
            if (attributeTypeView is PictureAttributeTypeView)
            {
                PictureDataControlManager pictureManager = new PictureDataControlManager(name, value, false, useTouchScreen, ((PictureAttributeTypeView)attributeTypeView).PicturePath);
                controlManager = pictureManager;
                return new ControlPictureData(pictureManager);
            }
            if (attributeTypeView is MultilineStringAttributeTypeView)
            {
                IMultilineStringDataControlManager multilineManager = GetMultilineStringAttributeTypeViewControlManager((MultilineStringAttributeTypeView)attributeTypeView);
                multilineManager.Name = name;
                controlManager = multilineManager;
                return new ControlMultilineStringData(multilineManager);
            }
            if (attributeTypeView is FormatedStringAttributeTypeView)
            {
                FormatedStringAttributeTypeView formated = (FormatedStringAttributeTypeView)attributeTypeView;
                FormatedStringDataControlManager formatedManager = new FormatedStringDataControlManager(name, value, false, useTouchScreen, formated.Format, formated.MaxLength);
                controlManager = formatedManager;
                return new ControlFormatedStringData(formatedManager);
            }
            if (attributeTypeView is StringAttributeTypeView)
            {
                StringDataControlManager stringManager = new StringDataControlManager(name, value, false, useTouchScreen, ((StringAttributeTypeView)attributeTypeView).MaxLength);
                controlManager = stringManager;
                return new ControlStringData(stringManager);
            }
            if (attributeTypeView is BooleanAttributeTypeView)
            {
                DataControlManager booleanManager = new DataControlManager(name, value is bool ? value : false, false, useTouchScreen);
                CheckBox checkBox = new CheckBox();
                checkBox.Text = name;
                checkBox.AutoSize = true;
                checkBox.Checked = (bool)booleanManager.Value;
                checkBox.CheckedChanged += (sender, e) => booleanManager.Value = checkBox.Checked;
                booleanManager.PropertyChanged += (sender, e) =>
                {
                    if (booleanManager.Value is bool) checkBox.Checked = (bool)booleanManager.Value;
                    if (e.PropertyName == "Name") checkBox.Text = booleanManager.Name;
                };
                controlManager = booleanManager;
                return checkBox;
            }
            return null;
        }

        /// <summary>
        /// Manager of a multiline text control holding the default value of the attribute type.
        /// </summary>
        public static IMultilineStringDataControlManager GetMultilineStringAttributeTypeViewControlManager(MultilineStringAttributeTypeView attributeTypeView)
        {
            return new MultilineStringDataControlManager(attributeTypeView.StringRepresentation, attributeTypeView.DefaultValue, false, UseTouchScreen(), attributeTypeView.MaxLength);
        }

        /// <summary>
        /// The touch screen keypads are used unless the service refuses them.
        /// </summary>
        private static bool UseTouchScreen()
        {
            ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            return touchScreenRight == null || touchScreenRight.Value;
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
