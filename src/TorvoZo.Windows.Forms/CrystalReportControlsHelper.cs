using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using CrystalDecisions.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using TorvoZo.Drawing;

namespace TorvoZo.Windows.Forms {
  public static class CrystalReportControlsHelper {

    #region Construction and Initialization

    #endregion

    #region Properties 

    #endregion

    #region Public Methods 

 
    /// <summary>
    /// Determines whether the specified tabControl [is embedded in crystal report].
    /// </summary>
    /// <param name="tabControl">The tabcontrol.</param>
    /// <returns><c>true</c> if the specified tab control [is embedded in crystal report]; otherwise, <c>false</c>.</returns>
    public static bool IsEmbeddedInCrystalReport(TabControl tabControl) {
      // True only when the direct parent is a Crystal Reports PageView; deeper nesting is not
      // detected.
      return tabControl.Parent is PageView;
    }

        /// <summary>
        /// Disposes the controls recursively recursively.
        /// </summary>
        /// <param name="control">The control.</param>
        /// <param name="withControlDispose">if set to <c>true</c> [with control dispose].</param>
        public static void DisposeControlsRecursively(Control control, bool withControlDispose) {
            if (control == null) {
                return;
            }

            if (control.Controls.Count > 0) {
                // The children are copied to an array first because disposing a child removes it
                // from control.Controls, which would break enumeration of the live collection.
                foreach (Control childControl in control.Controls.Cast<Control>().ToArray()) {
                    // Children are always disposed, whatever withControlDispose says; the flag
                    // only decides whether this control itself is disposed.
                    DisposeControlsRecursively(childControl, true);
                }
            }
            // Frees graphics held in properties before the control goes, so they are still
            // readable; the control itself is left to the step below.
            DisposePropertiesRecursively(control, false);
            if (withControlDispose) {
                try {
                    // An exception thrown while disposing is swallowed so that cleanup of the rest
                    // of the tree still runs.
                    control.Dispose();
                } catch {
                    // ignore destruction error
                }
            }
        }


        /// <summary>
        /// Only properties whose declared type is assignable to one of these are followed; each
        /// match is disposed after its own matching properties.
        /// </summary>
        private static Type[] defaultTypes = { 
            typeof(Icon),
            typeof(Image),
            typeof(Font),
            typeof(Region),
            typeof(Stream),
            typeof(IDeviceContext),
        };
        
        /// <summary>
        /// Disposes the properties recursively recursively.
        /// </summary>
        /// <param name="disposableObject">The disposable object.</param>
        /// <param name="withObjectDispose">if set to <c>true</c> [with object dispose].</param>
        public static void DisposePropertiesRecursively(IDisposable disposableObject, bool withObjectDispose) {
            if (disposableObject == null) {
                return;
            }
            DisposePropertiesRecursively(disposableObject, withObjectDispose, defaultTypes);
        }

        /// <summary>
        /// Disposes the properties recursively recursively.
        /// </summary>
        /// <param name="disposableObject">The disposable object.</param>
        /// <param name="withObjectDispose">if set to <c>true</c> [with object dispose].</param>
        /// <param name="typesToDispose">The types to dispose.</param>
        private static void DisposePropertiesRecursively(IDisposable disposableObject, bool withObjectDispose, Type[] typesToDispose) {
            if (disposableObject == null) {
                return;
            }
            if (typesToDispose != null && typesToDispose.Length > 0) {
                // Non-public properties are read too, so graphics held only behind internal
                // accessors are reached.
                PropertyInfo[] propertyInfos = disposableObject.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);
                foreach (PropertyInfo pi in propertyInfos) {
                    // Mono's own drawing state (the shared Control.DeviceContext) stands in non-public
                    // properties of System.Windows.Forms: it is no resource of the control.
                    if (pi.CanRead && !(pi.DeclaringType.Assembly == typeof(Control).Assembly && !pi.GetGetMethod(true).IsPublic)) {
                        // recursively dispose properties
                        foreach (Type disposableType in typesToDispose) {
                            // The first matching type settles the property: a null value or a
                            // finished recursion both break out, so one value is never handled
                            // twice for one property.
                            if (disposableType.IsAssignableFrom(pi.PropertyType)) {
                                // A getter that throws is not caught here and ends the whole
                                // cleanup.
                                IDisposable propertyValue = (IDisposable)pi.GetValue(disposableObject, null);
                                if (propertyValue == null) {
                                    break;
                                }
                                DisposePropertiesRecursively(propertyValue, true, typesToDispose);
                                break;
                            }
                        }
                    }
                }
            }
            // The root call passes false, so only values found through properties are disposed
            // here, never the object handed in.
            if (withObjectDispose) {
                bool disposable = true;
                // skip shared system objects
                if (disposableObject is Icon) {
                    // A new form with its icon reset reports the default form icon, which is
                    // shared and must survive.
                    var defaultForm = new Form();
                    defaultForm.Icon = null;
                    disposable = disposable &&
                        (disposableObject != defaultForm.Icon) &&
                        (disposableObject != SystemIcons.Application) &&
                        (disposableObject != SystemIcons.Asterisk) &&
                        (disposableObject != SystemIcons.Error) &&
                        (disposableObject != SystemIcons.Exclamation) &&
                        (disposableObject != SystemIcons.Hand) &&
                        (disposableObject != SystemIcons.Information) &&
                        (disposableObject != SystemIcons.Question) &&
                        (disposableObject != SystemIcons.Shield) &&
                        (disposableObject != SystemIcons.Warning) &&
                        (disposableObject != SystemIcons.WinLogo);
                    defaultForm.Dispose();
                }
                if (disposableObject is Font) {
                    // Shared fonts are compared by reference; a font equal in value but created
                    // separately is still disposed.
                    disposable = disposable &&
                        (!((Font)disposableObject).IsSystemFont) &&
                        (disposableObject != Control.DefaultFont) &&
                        IsOtherThan(disposableObject, SystemFonts.CaptionFont) &&
                        IsOtherThan(disposableObject, SystemFonts.DefaultFont) &&
                        IsOtherThan(disposableObject, SystemFonts.DialogFont) &&
                        IsOtherThan(disposableObject, SystemFonts.IconTitleFont) &&
                        IsOtherThan(disposableObject, SystemFonts.MenuFont) &&
                        IsOtherThan(disposableObject, SystemFonts.MessageBoxFont) &&
                        IsOtherThan(disposableObject, SystemFonts.SmallCaptionFont) &&
                        IsOtherThan(disposableObject, SystemFonts.StatusFont) &&
                        (disposableObject != Fonts.DefaultFont);
                }
                // FontFamily is not in defaultTypes, so this branch is reached only when a caller
                // passes its own type list.
                if (disposableObject is FontFamily) {
                    disposable = disposable &&
                        (disposableObject != Control.DefaultFont.FontFamily) &&
                        (disposableObject != SystemFonts.CaptionFont.FontFamily) &&
                        (disposableObject != SystemFonts.DefaultFont.FontFamily) &&
                        (disposableObject != SystemFonts.DialogFont.FontFamily) &&
                        (disposableObject != SystemFonts.IconTitleFont.FontFamily) &&
                        (disposableObject != SystemFonts.MenuFont.FontFamily) &&
                        (disposableObject != SystemFonts.MessageBoxFont.FontFamily) &&
                        (disposableObject != SystemFonts.SmallCaptionFont.FontFamily) &&
                        (disposableObject != SystemFonts.StatusFont.FontFamily) &&
                        (disposableObject != Fonts.DefaultFont.FontFamily);
                }
                if (disposable) {
                    try {
                        // Failures are ignored, as in DisposeControlsRecursively, so that one bad
                        // value does not stop the rest.
                        disposableObject.Dispose();
                    } catch {
                        // ignore
                    }
                }
            }
        }

    #endregion

    #region Helper

        /// <summary>
        /// Compares by reference with a font that is created for the call, then frees that font.
        /// </summary>
        private static bool IsOtherThan(IDisposable disposableObject, Font font) {
            using (font) {
                return disposableObject != font;
            }
        }

    #endregion
  }
}
