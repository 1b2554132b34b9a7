/*
 * Static helpers shared across the presentation layer. It holds common fonts built from the
 * default text font, window sizes scaled by the resource scaling factor, and lazily created pad
 * controls that every caller shares. InitCGL selects the control style and routes the control
 * library's text lookups through LocalizeMethodForCGL. The remaining methods show message boxes
 * and secondary windows while managing the window cursor, keep MandatoryPanel widths in step with
 * their parent, and map a control manager to its capture control.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;
using System.Collections.Generic;

using TorvoZo.Windows.Forms;
using TorvoZo.Resources;
using Torvozo.Helpers;
using Torvozo.Internationalization;

namespace Torvozo.PresentationLayer
{
    public static partial class PresentationLayerHelper // GLOBAL STATIC HELPER FUNCTIONS
    {
        // Fonts
        public static Font cFont_Family8ItalicUnderline =
            new Font(CustomText.DefaultCustomText.Font.FontFamily, 8.25F, FontStyle.Italic | FontStyle.Underline);
        /// <summary>
        /// Each font is created once, when the class is first used, from the default custom text
        /// font's family. Sizes are in points.
        /// </summary>
        public static Font cFont_Family10ItalicUnderline =
            new Font(CustomText.DefaultCustomText.Font.FontFamily, 9.75F, FontStyle.Italic | FontStyle.Underline);
        public static Font cFont_Family10Normal =
            new Font(CustomText.DefaultCustomText.Font.FontFamily, 9.75F);
        public static Font cFont_Family10Bold =
            new Font(CustomText.DefaultCustomText.Font.FontFamily, 9.75F, FontStyle.Bold);
        public static Font cFont_Family12Bold =
            new Font(CustomText.DefaultCustomText.Font.FontFamily, 12F, FontStyle.Bold);
        public static Font cFont_Family14Bold =
            new Font(CustomText.DefaultCustomText.Font.FontFamily, 14.25F, FontStyle.Bold);
        public static Font cFont_Family16Bold =
            new Font(CustomText.DefaultCustomText.Font.FontFamily, 15.75F, FontStyle.Bold);

        // Sizes
        public static readonly System.Drawing.Size cSecondaryWindowSmallSize = new System.Drawing.Size(
            (int)(UniversalResourceAccessor.ScalingFactor.Width * 600F),
            (int)(UniversalResourceAccessor.ScalingFactor.Height * 600F));
        /// <summary>
        /// Each design size is multiplied by the scaling factor and then cast to int. With a factor
        /// of 1.5 in both directions, this one becomes 1290 by 900.
        /// </summary>
        public static readonly System.Drawing.Size cSecondaryWindowBigSize = new System.Drawing.Size(
            (int)(UniversalResourceAccessor.ScalingFactor.Width * 860F),
            (int)(UniversalResourceAccessor.ScalingFactor.Height * 600F));

        /// <summary>
        /// The int cast truncates toward zero. For example, a height factor of 1.3 gives 615 × 1.3
        /// = 799.5, which is stored as 799.
        /// </summary>
        public static readonly System.Drawing.Size cDateSelectionWindowSize = new System.Drawing.Size(
            (int)(UniversalResourceAccessor.ScalingFactor.Width * 490F), 
            (int)(UniversalResourceAccessor.ScalingFactor.Height * 615F));

        public static readonly System.Drawing.Size cDateTimeSelectionWindowSize = new System.Drawing.Size(
            (int)(UniversalResourceAccessor.ScalingFactor.Width * 490F),
            (int)(UniversalResourceAccessor.ScalingFactor.Height * 180F));

        public static readonly System.Drawing.Size cLoginWindowSmallSize = new System.Drawing.Size(
            (int)(UniversalResourceAccessor.ScalingFactor.Width * 350F),
            (int)(UniversalResourceAccessor.ScalingFactor.Height * 200F));
        public static readonly System.Drawing.Size cLoginWindowBigSize = new System.Drawing.Size(
            (int)(UniversalResourceAccessor.ScalingFactor.Width * 508F),
            (int)(UniversalResourceAccessor.ScalingFactor.Height * 500F));

        /// <summary>
        /// Unlike the sizes above, this is not readonly, so it can be changed at run time.
        /// FormPropertySheet reads it together with cStandardWindowLocation in its constructor, so
        /// changes affect windows created afterwards.
        /// </summary>
        public static System.Drawing.Size cStandardWindowSize = new System.Drawing.Size(
            (int)(UniversalResourceAccessor.ScalingFactor.Width * 1024F),
            (int)(UniversalResourceAccessor.ScalingFactor.Height * 768F));

        /// <summary>
        /// Point.Empty places standard windows at (0, 0).
        /// </summary>
        public static System.Drawing.Point cStandardWindowLocation = System.Drawing.Point.Empty;

        // Pads
        static KeyboardPad _padKeyboard = null;
        /// <summary>
        /// The pad is created on first access and reused afterwards. Settings that one caller
        /// changes on the shared instance remain for later callers.
        /// </summary>
        public static KeyboardPad PadKeyboard
        {
            get
            {
                if (_padKeyboard == null)
                {
                    _padKeyboard = new KeyboardPad();
                    _padKeyboard.DynamicDisplay = false;
                }

                return _padKeyboard;
            }
        }

        static DateTimePickerPad _padDateTime = null;
        public static DateTimePickerPad PadDateTime
        {
            get
            {
                if (_padDateTime == null)
                {
                    _padDateTime = new DateTimePickerPad();
                }

                return _padDateTime;
            }
        }

        static KeyboardPad _numericPadKeyboard = null;
        /// <summary>
        /// A separate KeyboardPad instance from PadKeyboard, limited to numeric keys. Letter keys
        /// and function keys are neither allowed nor shown.
        /// </summary>
        public static KeyboardPad NumericPadKeyboard
        {
            get
            {
                if (_numericPadKeyboard == null)
                {
                    _numericPadKeyboard = new KeyboardPad();
                    _numericPadKeyboard.DynamicDisplay = false;
                    _numericPadKeyboard.AllowNumericKeys = true;
                    _numericPadKeyboard.ShowNumericKeys = true;
                    _numericPadKeyboard.AllowKeys = false;
                    _numericPadKeyboard.ShowKeys = false;
                    _numericPadKeyboard.AllowFunctionKeys = false;
                    _numericPadKeyboard.ShowFunctionKeys = false;
                }

                return _numericPadKeyboard;
            }
        }

        static ItemPickerPad _padListBox = null;
        public static ItemPickerPad PadListBox
        {
            get
            {
                if (_padListBox == null)
                {
                    _padListBox = new ItemPickerPad();
                    _padListBox.ContentAlign = System.Drawing.ContentAlignment.MiddleCenter;
                }
                return _padListBox;
            }
        }

        static GridPad _gridPad = null;
        public static GridPad GridPad
        {
            get
            {
                if (_gridPad == null)
                {
                    _gridPad = new GridPad();
                    // With a custom location, the pad opens where the parent form is instead of at
                    // its default position.
                    _gridPad.CustomLocation = true; // Position in the same location as the parent form
                }
                return _gridPad;
            }
        }

        static TreeViewPad _padTreeView = null;
        public static TreeViewPad PadTreeView
        {
            get
            {
                if (_padTreeView == null)
                {
                    _padTreeView = new TreeViewPad();
                    _padTreeView.CustomLocation = true; // Position in the same location as the parent form
                }
                return _padTreeView;
            }
        }

        // Initializer
        public static void InitCGL(ControlsHelper.StyleType styleType)
        {
            // Check that style is correct
            if (ControlsHelper.Style != styleType)
            {
                // Assigned only when it differs from the current style, so a matching style is
                // left untouched. The library's localization callback is then replaced either way.
                ControlsHelper.Style = styleType;
            }

            // Register localization method for CGL
            TorvoZo.Resources.Localization.LocalizeMethod = LocalizeMethodForCGL;
        }

        /// <summary>
        /// Resolves a control library text code. Three codes map to an empty string. Any other code
        /// is looked up with a "CGL_" prefix, so "OkButton" becomes "CGL_OkButton". A failed, empty
        /// or missing lookup logs a warning and returns the caller's default text. Tracing sits in
        /// try/finally, so the exit trace is written on every return path.
        /// </summary>
        private static string LocalizeMethodForCGL(string textCode, string defaulText)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                TraceHelper.TraceMethodEntered(System.Reflection.MethodBase.GetCurrentMethod(), textCode);
            }

            try
            {
                // Localize only desired keys
                if (textCode == "EmailForm_Header" ||
                    textCode == "FilterDialogBase_NullObjectString" ||
                    textCode == "MessageChannel_NoTextsMessageDefault")
                {
                    return string.Empty;
                }

                // Initializes to not found
                string localizedText = "[CGLTranslationNotFound]";

                // Get localized text
                try
                {
                    // Use CGL_ prefix
                    string localizationCode = "CGL_" + textCode;
                    // The marker string is both the initial value and the not-found fallback. A
                    // lookup that throws and a missing entry therefore take the same default path
                    // below.
                    localizedText = LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                                                                              localizationCode,
                                                                              null,
                                                                              "[CGLTranslationNotFound]");
                }
                catch (Exception)
                {
                    // Avoid exceptions thrown from localization
                }

                if (string.IsNullOrEmpty(localizedText) ||
                    localizedText == "[CGLTranslationNotFound]")
                {
                    // Text not found => Return default
                    TraceHelper.Write(string.Format("Missing CGL Translation: {0}.", textCode), TraceLevel.Warning);
                    return defaulText;
                }

                return localizedText;
            }
            finally
            {
                if (TraceHelper.UseMethodCallTracking)
                {
                    TraceHelper.TraceMethodLeft(System.Reflection.MethodBase.GetCurrentMethod(), textCode);
                }
            }
        }

        /// <summary>
        /// Shows the message box, stores its result in e and marks e handled. A null e returns at
        /// once, and a null window manager skips the cursor changes. The cursor goes to wait and
        /// back to default before the box opens. The cursor saved at entry is restored in finally
        /// even if Show throws.
        /// </summary>
        public static void ShowStandardMessageBox(IWindowManager windowManager, StandardMessageBoxEventArgs e)
        {
            if (e == null)
            {
                return;
            }

            Cursor initialCursor = Cursors.Default;

            if (windowManager != null)
            {
                initialCursor = windowManager.Cursor;

                windowManager.Cursor = Cursors.WaitCursor;
            }

            try
            {
                if (windowManager != null)
                {
                    windowManager.Cursor = Cursors.Default;
                }
                e.Result = StandardMessageBox.Show(e.Parameters);
                e.Handled = true;
            }
            finally
            {
                if (windowManager != null)
                {
                    windowManager.Cursor = initialCursor;
                }
            }
        }

        /// <summary>
        /// Same flow as the overload above, for the custom argument type.
        /// </summary>
        public static void ShowStandardMessageBox(IWindowManager windowManager, StandardMessageBoxCustomEventArgs e)
        {
            if (e == null)
            {
                return;
            }

            Cursor initialCursor = Cursors.Default;

            if (windowManager != null)
            {
                initialCursor = windowManager.Cursor;

                windowManager.Cursor = Cursors.WaitCursor;
            }

            try
            {
                if (windowManager != null)
                {
                    windowManager.Cursor = Cursors.Default;
                }
                e.Result = StandardMessageBox.Show(e.Parameters);
                e.Handled = true;
            }
            finally
            {
                if (windowManager != null)
                {
                    windowManager.Cursor = initialCursor;
                }
            }
        }

        /// <summary>
        /// Uses reflection to find OnSecondaryWindowRequired(SecondaryWindowEventArgs), public or
        /// not, on the window manager's runtime type, and calls it. Nothing happens when either
        /// argument is null or no such method exists; private methods declared only on a base class
        /// are not found. The wait cursor stays on during the call and is restored afterwards.
        /// Exceptions from the target reach the caller wrapped in TargetInvocationException.
        /// </summary>
        public static void ShowSecondaryWindow(IWindowManager windowManager, SecondaryWindowEventArgs e)
        {
            if (windowManager == null ||
                e == null)
            {
                return;
            }

            Cursor initialCursor = windowManager.Cursor;

            windowManager.Cursor = Cursors.WaitCursor;

            try
            {
                MethodInfo methodInfo = windowManager.GetType().GetMethod(
                    "OnSecondaryWindowRequired", BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic,
                    null, new Type[] {typeof(SecondaryWindowEventArgs)}, null);
                if (methodInfo != null)
                {
                    methodInfo.Invoke(windowManager, new object[] {e});
                }
            }
            finally
            {
                windowManager.Cursor = initialCursor;
            }
        }

        /// <summary>
        /// Holds the last seen width per parent. Entries are removed when the parent is disposed.
        /// </summary>
        private static System.Collections.Generic.Dictionary<System.Windows.Forms.Control, int> widthDictionary = 
            new Dictionary<System.Windows.Forms.Control,int>();

        /// <summary>
        /// The first call for a parent only records its width and arranges for the entry to be
        /// removed on disposal. Each later call adds the width change since the previous call to
        /// every direct MandatoryPanel child and to that panel's first child control. Example:
        /// stored width 600, now 650, so a 300 panel becomes 350 and the stored width becomes 650.
        /// MandatoryPanels nested deeper are not adjusted.
        /// </summary>
        public static void UpdateMandatoryPanelOnResize(Control parentControl)
        {
            if (!widthDictionary.ContainsKey(parentControl))
            {
                widthDictionary[parentControl] = parentControl.Width;
                // Removing the entry on Disposed keeps the static dictionary from holding
                // references to disposed parents.
                parentControl.Disposed += (sender, e) => widthDictionary.Remove(parentControl);
                return;
            }
            foreach (Control control in parentControl.Controls)
            {
                if (control is MandatoryPanel)
                {
                    control.Width += parentControl.Width - widthDictionary[parentControl];
                    if (control.Controls.Count > 0)
                    {
                        control.Controls[0].Width += parentControl.Width - widthDictionary[parentControl];
                    }
                }
            }
            // Stored after the loop, so every MandatoryPanel gets the same delta.
            widthDictionary[parentControl] = parentControl.Width;
        }

        public static void WriteException(Exception exc)
        {
            TraceHelper.WriteException(exc);
        }

        /// <summary>
        /// Picks the capture control for a manager by its runtime type; checks run in the listed
        /// order, and the first match wins. E-mail and zip code managers are recognised only inside
        /// the StringControlManager branch. Other string managers get a plain ControlString. A null
        /// manager or an unmatched type returns null.
        /// </summary>
        internal static Torvozo.PresentationLayer.ControlBaseCapture CreateControlBaseFromBaseControlManager(IBaseControlManager manager)
        {
            if (manager is BooleanControlManager)
            {
                return new ControlBoolean((IBooleanControlManager)(BooleanControlManager)manager);
            }
            else if (manager is DateTimeSmallControlManager)
            {
                return new ControlDateTimeSmall((IDateTimeSmallControlManager)(DateTimeSmallControlManager)manager);
            }
            else if (manager is SimpleListControManager)
            {
                return new ControlListSimple((ISimpleListControManager)(SimpleListControManager)manager);
            }
            else if (manager is PictureControlManager)
            {
                return new ControlPicture((IPictureControlManager)(PictureControlManager)manager);
            }
            else if (manager is StringControlManager)
            {
                if (manager is EMailControlManager)
                {
                    return new ControlEMail((IEMailControlManager)(EMailControlManager)manager);
                }
                else if (manager is ZipCodeControlManager)
                {
                    return new ControlZipCode((IZipCodeControlManager)(ZipCodeControlManager)manager);
                }
                else
                {
                    return new ControlString((IStringControlManager)(StringControlManager)manager);
                }
            }
            else if (manager is NumericControlManager)
            {
                return new ControlNumeric((INumericControlManager)(NumericControlManager)manager);
            }
            else if (manager is GenericControlManager)
            {
                return new ControlGenericCapture((IGenericControlManager)(GenericControlManager)manager);
            }
            return null;
        }
    }
}
