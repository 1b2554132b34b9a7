/*
 * Loads an action pad definition, which is MyXaml XML, into a Windows Forms designer host, and
 * writes the designed controls back as such XML. BeginLoad renames older button elements, writes
 * the text to a temporary file and has ActionPadUtils parse the panel from it. It then adds the
 * gathered controls to the host and reports the result through EndLoad with the exceptions it
 * caught. Flush walks the host's root control recursively through FlushControl, which picks a
 * writer by type; most writers emit only properties that differ from their defaults, and the
 * result becomes the string XmlString returns. The _loading flag, read and written under a lock,
 * rejects a second BeginLoad while one runs.
 */
using System;
using System.Collections;
using System.ComponentModel.Design.Serialization;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Resources;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using MyXaml;
using TorvoZo.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner {
    #region MyXamlDesignerLoader

    ///<summary>
    /// The myxaml designer loader for loading and unloading action pad panels with regard to the VS-Designer
    ///</summary>
    class MyXamlDesignerLoader : DesignerLoader {
        #region Namespace Class Constants
        ///<summary>
        /// The namespace constants
        ///</summary>
        internal class Constants {
            ///<summary>
            /// The version of the action pad contents format
            ///</summary>
            public static readonly string Version = "2.1";

            ///<summary>
            /// The number format provider for serializing decimal numbers in a specific way
            ///</summary>
            public static readonly NumberFormatInfo
              MyxamlDecimalFormatProvider = null;

            /// <summary>
            /// Builds the number format once for the class. A fresh NumberFormatInfo does not
            /// follow the current culture, and the explicit dot keeps a size such as 8.25 written
            /// as "8.25" rather than "8,25". A comma would clash with the comma-separated fields in
            /// font and size strings.
            /// </summary>
            static Constants() {
                MyxamlDecimalFormatProvider = new NumberFormatInfo();
                MyxamlDecimalFormatProvider.NumberDecimalSeparator = ".";
            }
        }
        #endregion

        #region Fields
        /// <summary>
        /// Set by BeginLoad; Flush reads the root and container from it, so Flush needs an earlier
        /// BeginLoad.
        /// </summary>
        IDesignerLoaderHost _loaderHost;
        /// <summary>
        /// True only while BeginLoad runs; it is always accessed under _loadingSynchronizer.
        /// </summary>
        bool _loading;
        /// <summary>
        /// The definition to load; Flush replaces it with freshly written XML.
        /// </summary>
        string _xmlString = string.Empty;
        /// <summary>
        /// Chooses the panel to load; when it is null or empty, the first panel listed in the
        /// contents element is used.
        /// </summary>
        string _panelName = string.Empty;
        object _loadingSynchronizer = new object();
        /// <summary>
        /// Exceptions caught during one BeginLoad. The list is cleared at the start of each load
        /// and handed to EndLoad, where an empty list means success.
        /// </summary>
        ArrayList _loadingExceptions = new ArrayList();
        #endregion

        #region Constructors
        /// <summary>
        /// Kept private so a loader is only built through the constructor that takes a definition
        /// string.
        /// </summary>
        private MyXamlDesignerLoader() { }
        #endregion

        #region MyXamlDesignerLoader Construction
        ///<summary>
        /// The internal constructor
        ///</summary>
        ///<param name="xmlString">the string contents representing the action pad contents</param>
        ///<param name="panelName">an optional panel name</param>
        internal MyXamlDesignerLoader(string xmlString, string panelName) {
            // Nothing is checked here; an empty string is rejected only when BeginLoad runs.
            _xmlString = xmlString;
            _panelName = panelName;
        }
        #endregion

        #region MyXamlDesignerLoader Public Implementation
        ///<summary>
        /// Determines wether the myxaml loader is alive
        ///</summary>
        public override bool Loading {
            // Reads under the same lock that SetLoading writes under, so a read from another
            // thread sees a value set by either.
            get { lock (_loadingSynchronizer) return _loading; }
        }

        ///<summary>
        /// Sets the loading value
        ///</summary>
        ///<param name="newValue">the new value</param>
        void SetLoading(bool newValue) {
            lock (_loadingSynchronizer)
                _loading = newValue;
        }

        /// <summary>
        /// Returns the string given to the constructor until Flush overwrites it. The renamed text
        /// built inside BeginLoad is not stored here.
        /// </summary>
        internal string XmlString {
            get {
                return _xmlString;
            }
        }

        ///<summary>
        /// Begins loading from the definition file
        ///</summary>
        ///<param name="host">the designer loader host</param>
        public override  void BeginLoad(IDesignerLoaderHost host) {
            // These checks run before the flag is set, so the early throws leave Loading false and
            // never reach EndLoad.
            if (host == null) {
                throw new ArgumentNullException("host");
            }
            if (string.IsNullOrEmpty(_xmlString)) {
                throw new ApplicationException("The provided MyXaml definition must not be null or empty!");
            }
            // A call made while a load runs is rejected. The finally block below clears the flag,
            // so after a finished load, failed or not, BeginLoad can run again.
            if (Loading) {
                throw new ApplicationException("The designer host is loading already!");
            }
            
            // From here on, every failure is caught and reported to the host through EndLoad
            // instead of being thrown.
            SetLoading(true);
            this._loaderHost = host;

            // Holds the loaded panel's Locked value. It stays false when loading fails or the root
            // is not an ActionPadPanel, and the lock command below is aligned with it in every
            // case.
            bool wasLockedBefore = false;
            try {
                this._loadingExceptions.Clear();
                // Runs on every load before any control is added to the host.
                DesignerLoaderHelper.ResetLoaderHost(this._loaderHost);
                string updatedXmlString = UpdateFromPriorVersions(_xmlString);
                
                // Parsing goes through a temporary file in LoadControlFromXmlString; _panelName
                // picks the panel, or the first one listed when it is empty.
                Control ctrl = LoadControlFromXmlString(updatedXmlString, _panelName);
                // A null root becomes an exception that the catch below turns into a failed
                // EndLoad.
                if (ctrl == null) {
                    throw new ApplicationException("No appropriate root control found!");
                }

                // For all controls of the collection, add the into the host
                foreach (Control childControl in ActionPadUtils.GatherAllChildControls(ctrl)) {
                    ((DesignerHost)_loaderHost).Add(childControl, childControl.Name);
                }

                // Activate the background of the panel
                ActionPadPanel panelControl = ctrl as ActionPadPanel;
                // The size is saved and set again after ActivateBackgroundImage, so the panel
                // keeps the size read from the definition whatever that call does to it.
                if (panelControl != null) {
                    Size desiredSize = panelControl.Size;
                    panelControl.ActivateBackgroundImage();
                    panelControl.Size = desiredSize;
                    wasLockedBefore = panelControl.Locked;                        
                }
            }
            catch (Exception e) {
                // Catching here lets the finally block always align the lock command, clear the
                // flag and call EndLoad; the host learns of the failure only through the exception
                // list.
                this._loadingExceptions.Add(e);
            }
            finally {            
                // The lock command is invoked only when its state and the panel's Locked value
                // disagree: either no command is found while the panel is locked, or the command's
                // Checked differs from Locked. Example: Checked true with an unlocked panel
                // invokes it, while Checked false with an unlocked panel does not.
                IMenuCommandService mcs = this._loaderHost.GetService(typeof(IMenuCommandService)) as IMenuCommandService;
                if (mcs != null) {
                    MenuCommand mc = mcs.FindCommand(StandardCommands.LockControls);
                    if ((mc == null && wasLockedBefore) ||
                        (mc != null && mc.Checked != wasLockedBefore)) {
                        mcs.GlobalInvoke(StandardCommands.LockControls);
                    }
                }
                // The flag is cleared before EndLoad, so anything the host runs during EndLoad
                // already sees Loading as false.
                SetLoading(false);
                // _loaderHost was set before the try, so this branch runs on every path that got
                // past the argument checks.
                if (_loaderHost != null) {
                    bool successful = (_loadingExceptions.Count == 0);
                    _loaderHost.EndLoad(String.Empty, successful, (ICollection)_loadingExceptions.ToArray(typeof(Exception)));
                }
            }
        }

        /// <summary>
        /// Releases nothing; the host passed to BeginLoad stays referenced.
        /// </summary>
        public override void Dispose() {
        }

        ///<summary>
        /// Updates xmlString from prior used versions
        ///</summary>
        ///<param name="xmlString">the string to be reviewed</param>
        ///<returns>updated xml string</returns>
        string UpdateFromPriorVersions(string xmlString) {
            // Renames every occurrence of the TouchButton element name to ActionButton, wherever
            // the text appears, so older definitions parse with the current button type. For
            // example "<torvozo:TouchButton def:Name="b1" />" becomes "<torvozo:ActionButton
            // def:Name="b1" />".
            StringBuilder builder = new StringBuilder(xmlString);
            builder.Replace(
              "torvozo:TouchButton",
              "torvozo:ActionButton");
            builder.Replace(
              "/torvozo:TouchButton",
              "/torvozo:ActionButton");
            return builder.ToString();
        }

        ///<summary>
        /// Flushes the MyXaml definition to the xmlString member
        ///</summary>
        public override void Flush() {
            // Only a Control root is written. With any other root, or none, the output holds just
            // the MyXaml element and its namespace declarations. A host from BeginLoad is
            // required.
            Control loaderHostRoot = null;
            if (_loaderHost.RootComponent != null) {
                loaderHostRoot = _loaderHost.RootComponent as Control;   
            }
            // A control created without a name of its own (a new button or panel) is named by its
            // site, as a sited control's name reads under .NET.
            foreach (IComponent component in _loaderHost.Container.Components) {
                Control control = component as Control;
                if (control != null && control.Site != null && string.IsNullOrEmpty(control.Name)) control.Name = control.Site.Name;
            }

            // The writer fills a memory stream whose bytes are decoded into _xmlString once
            // writing ends.
            var myStream = new MemoryStream();
            var xmlWriter = new XmlTextWriter(myStream, null);
            try {
                xmlWriter.Formatting = Formatting.Indented;
                xmlWriter.Indentation = 3;
                // With a null encoding the writer would leave the encoding name out of a
                // declaration it wrote itself, so the declaration is written raw as the first
                // text.
                xmlWriter.WriteRaw("<?xml version=\"1.0\" encoding=\"utf-8\"?>");

                // Write root
                xmlWriter.WriteStartElement("MyXaml");
                // These declare the def, ref and torvozo prefixes used below. The default
                // namespace lets unprefixed names such as TableLayoutPanel resolve to Windows
                // Forms types.
                xmlWriter.WriteAttributeString("xmlns:def", "Definition");
                xmlWriter.WriteAttributeString("xmlns:ref", "Reference");
                xmlWriter.WriteAttributeString("xmlns:torvozo", "TorvoZo.Windows.Forms");
                xmlWriter.WriteAttributeString("xmlns", "System.Windows.Forms");
                if (loaderHostRoot != null) {
                    // The contents element comes first and names the root, so its panel list
                    // refers to the panel written right after it.
                    FlushActionPadContents(loaderHostRoot.Name, ref xmlWriter);
                    FlushControl(loaderHostRoot, ref xmlWriter);
                }
                xmlWriter.WriteEndElement();
            }
            finally {
                // Flushing before Close pushes buffered text into the stream. GetBuffer, used
                // after the streams are closed, returns the whole internal array, including unused
                // zero bytes past the written length, and the TrimEnd call strips those zeros from
                // the decoded string.
                xmlWriter.Flush();
                xmlWriter.Close();
                myStream.Flush();
                myStream.Close();
            }
        
            // Now feed the loader class with the correct string
            _xmlString = Encoding.UTF8.GetString(myStream.GetBuffer());
            // Remove trailingzeros
            _xmlString = _xmlString.TrimEnd('\0');
        }

        ///<summary>
        /// Flushes the contents definition
        ///</summary>
        ///<param name="panelName">the panel name</param>
        ///<param name="writer">text target</param>
        private void FlushActionPadContents(string panelName, ref XmlTextWriter writer) {
            // Writes the header element, for example <torvozo:ActionPadContents
            // def:Name="theContents"
            // Version="2.1"><Panels><String>panel1</String></Panels></torvozo:ActionPadContents>,
            // holding exactly one panel name. When no name is given, LoadControlFromFile takes the
            // first entry under Panels.
            writer.WriteStartElement("torvozo:ActionPadContents");
            writer.WriteAttributeString("def:Name", "theContents");
            writer.WriteAttributeString("Version", Constants.Version);

            writer.WriteStartElement("Panels");
            writer.WriteStartElement("String");
            writer.WriteString(panelName);
            writer.WriteEndElement();
            writer.WriteEndElement();

            writer.WriteEndElement();
        }

        ///<summary>
        /// Flushes a action pad panel control
        ///</summary>
        ///<param name="control">the control to be flushed</param>
        ///<param name="writer">text target</param>
        private void FlushActionPadPanelControl(ActionPadPanel control, ref XmlTextWriter writer) {
            // The element name is the runtime type name under the torvozo prefix, so a subclass of
            // ActionPadPanel is written under its own name.
            writer.WriteStartElement("torvozo:" + control.GetType().Name);

            // Panel attributes are written unconditionally, unlike most button attributes. Size is
            // "width,height", for example "200,300", and the booleans are written as True or
            // False.
            writer.WriteAttributeString("def:Name", control.Name);
            writer.WriteAttributeString("Size", control.Size.Width + "," + control.Size.Height);
            writer.WriteAttributeString("Locked", control.Locked.ToString());
            writer.WriteAttributeString("Anchor", control.Anchor.ToString());
            writer.WriteAttributeString("Dock", control.Dock.ToString());
            writer.WriteAttributeString("SmartResize", control.SmartResize.ToString());
            writer.WriteAttributeString("ShadeGroups", control.ShadeGroups.ToString());

            // The dispatcher object is defined inside the panel before any child, ahead of the
            // REF-section elements whose Click attributes name
            // ActionPadEventDispatcher.Button_Clicked.
            writer.WriteComment("make the classes for eventhandling known to the myxaml parser");
            writer.WriteStartElement("torvozo:ActionPadEventDispatcher");
            writer.WriteAttributeString("def:Name", "ActionPadEventDispatcher");
            writer.WriteEndElement();
            
            // Flush controls with the help of a helper function
            FlushAllChildren(control.Controls, ref writer);

            writer.WriteEndElement();  // ActionPadPanelControl
        }

        ///<summary>
        /// Flushes a action button control
        ///</summary>
        ///<param name="control">the control to be flushed</param>
        ///<param name="writer">text target</param>
        private void FlushActionButtonControl(ActionButton control, ref XmlTextWriter writer) {
            // Name, Location, Size, Text, TabIndex and ForeColor are always written. Every other
            // property is written only when its helper finds it differs from its default, which
            // keeps unchanged buttons short.
            writer.WriteStartElement("torvozo:ActionButton");
            writer.WriteAttributeString("def:Name",
                                        control.Name);
            writer.WriteAttributeString("Location",
                                        control.Location.X + "," +
                                        control.Location.Y);
            writer.WriteAttributeString("Size",
                                        control.Size.Width + "," +
                                        control.Size.Height);
            writer.WriteAttributeString("Text",
                                        control.Text);

            // Write all "normal" control properties
            writer.WriteAttributeString("TabIndex", control.TabIndex.ToString());
            // The enum value 0 is left out; any other value is written by name.
            if (control.PredefinedSize != (ActionButton.SizeType)0) {
                writer.WriteAttributeString("PredefinedSize", control.PredefinedSize.ToString());
            }
            // ForeColor is written on every button, as a name or as ARGB numbers, without any
            // default check.
            writer.WriteAttributeString("ForeColor", CreateColorString(control.ForeColor));
            // BackColor is compared with ActionButton.DefaultBackColor rather than the general
            // control default; see ControlBackColorPropertyNeedsFlushing.
            if (ControlBackColorPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("BackColor", CreateColorString(control.BackColor));
            } 
            if (ControlGroupBackColorPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("GroupBackColor", CreateColorString(control.GroupBackColor));
            }
            // Margin counts as default only when all four sides are 3, and it is written as
            // "Left,Top,Right,Bottom".
            if (ControlMarginPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("Margin", CreatePaddingString(control.Margin));
            }
            if (ControlFontPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("Font", CreateFontString(control.Font));
            }
            
            // TabStop, Anchor, Dock and the alignment properties are each compared with the
            // matching ActionButton default value.
            if (ActionButtonTabStopPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("TabStop", control.TabStop.ToString());
            }
            if (ActionButtonAnchorPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("Anchor", control.Anchor.ToString());
            }
            if (ActionButtonDockPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("Dock", control.Dock.ToString());
            }
            if (ActionButtonTextAlignPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("TextAlign", control.TextAlign.ToString());
            }
            if (ActionButtonImageAlignPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("ImageAlign", control.ImageAlign.ToString());
            }
            if (ActionButtonTextImageRelationPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("TextImageRelation", control.TextImageRelation.ToString());
            }
            
            // Write all action button specific properties
            if (ActionButtonPressedPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("Pressed", control.Pressed.ToString());
            }
            if (ActionButtonShadePropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("Shade", control.Shade.ToString());
            }
            if (ActionButtonBlockedPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("Blocked", control.Blocked.ToString());
            }
            if (ActionButtonUseBlockedPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("UseBlocked", control.UseBlocked.ToString());
            }
            if (ActionButtonShortcutKeyPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("ShortcutKey", control.ShortcutKey.ToString());
            }
            if (ActionButtonDisplayShortcutKeyPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("DisplayShortcutKey", control.DisplayShortcutKey.ToString());
            }
            if (ActionButtonToolTipTextPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("ToolTipText", control.ToolTipText);
            }
            if (ActionButtonActionIdPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("ActionId", control.ActionId);
            }
            if (ActionButtonCustomImageSizePropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("CustomImageSize", 
                                            control.CustomImageSize.Width + "," + 
                                            control.CustomImageSize.Height);
            }
            // A resource key replaces the embedded image: when a key is set, the bitmap block
            // below is skipped.
            if (ActionButtonImageResourceKeyPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("ImageResourceKey", control.ImageResourceKey); 
            }
            
            // Flush special user tag table of the action button object
            if ((control.UserTagTable != null)  && (control.UserTagTable.Count > 0)) {
                writer.WriteStartElement("UserTagTable");
                foreach (DictionaryEntry entry in control.UserTagTable) {
                    writer.WriteStartElement("StringDictionaryEntry");

                    writer.WriteAttributeString("Key", entry.Key.ToString());
                    // Keys and values are turned into text with ToString, so non-string values are
                    // saved only as their text form.
                    writer.WriteAttributeString("Value", entry.Value.ToString());

                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }

            // Without a resource key, the image is embedded as PNG bytes encoded in base64 inside
            // Image/Bitmap, whatever format it had before.
            if (!ActionButtonImageResourceKeyPropertyNeedsFlushing(control) && (control.Image != null)) {
                writer.WriteStartElement("Image");
                writer.WriteStartElement("Bitmap");
                MemoryStream tempStream = new MemoryStream();
                control.Image.Save(tempStream, ImageFormat.Png);
                byte[] buffer = tempStream.ToArray();
                writer.WriteBase64(buffer, 0, buffer.Length);
                writer.WriteEndElement();
                writer.WriteEndElement();
            }
            writer.WriteEndElement();  // ActionButton
        }

        ///<summary>
        /// Flushes a table layout panel control
        ///</summary>
        ///<param name="panel">the control to be flushed</param>
        ///<param name="writer">text target</param>
        private void FlushTableLayoutPanelControl(TableLayoutPanel panel, ref XmlTextWriter writer) {
            // Write TableLayoutPanel
            writer.WriteStartElement(panel.GetType().Name);

            // The element opened above is the bare runtime type name with no prefix, so it
            // resolves through the default System.Windows.Forms namespace declared in Flush.
            writer.WriteAttributeString("def:Name", panel.Name);
            writer.WriteAttributeString("Location", panel.Location.X + "," + panel.Location.Y);
            writer.WriteAttributeString("Size", panel.Size.Width + "," + panel.Size.Height);
            writer.WriteAttributeString("RowCount", panel.RowCount.ToString());
            writer.WriteAttributeString("ColumnCount", panel.ColumnCount.ToString());
            writer.WriteAttributeString("Anchor", panel.Anchor.ToString());
            writer.WriteAttributeString("Dock", panel.Dock.ToString());
            writer.WriteAttributeString("TabIndex", panel.TabIndex.ToString());
            writer.WriteAttributeString("AutoSize", panel.AutoSize.ToString());
            // GrowOnly and AddRows are the Windows Forms defaults of these two properties and are
            // left out.
            if (panel.AutoSizeMode != AutoSizeMode.GrowOnly) {
                writer.WriteAttributeString("AutoSizeMode", panel.AutoSizeMode.ToString());
            }
            if (panel.GrowStyle != TableLayoutPanelGrowStyle.AddRows) {
                writer.WriteAttributeString("GrowStyle", panel.GrowStyle.ToString());
            }

            // Write the rows
            if (panel.RowCount > 0) {
                // Rows are written from the RowStyles collection. AutoSize rows carry no Height;
                // the others carry a dot-decimal number such as "50" or "33.33".
                writer.WriteStartElement("RowStyles");
                foreach (RowStyle rowStyle in panel.RowStyles) {
                    writer.WriteStartElement("RowStyle");
                    writer.WriteAttributeString("SizeType", rowStyle.SizeType.ToString());
                    if (rowStyle.SizeType != SizeType.AutoSize) {
                        writer.WriteAttributeString("Height", rowStyle.Height.ToString(Constants.MyxamlDecimalFormatProvider));    
                    }
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }

            // Write the columns
            if (panel.ColumnCount > 0) {
                // Columns follow the same pattern as rows: SizeType always, and Width only for
                // non-AutoSize columns.
                writer.WriteStartElement("ColumnStyles");
                foreach (ColumnStyle colStyle in panel.ColumnStyles) {
                    writer.WriteStartElement("ColumnStyle");
                    writer.WriteAttributeString("SizeType", colStyle.SizeType.ToString());
                    if (colStyle.SizeType != SizeType.AutoSize) {
                        writer.WriteAttributeString("Width", colStyle.Width.ToString(Constants.MyxamlDecimalFormatProvider));    
                    }
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }

            // Children go through the table helper so each one keeps its cell, its spans and its
            // Click wiring.
            FlushAllChildrenOfTableLayoutPanel(panel, ref writer);

            writer.WriteEndElement();  // TableLayoutPanel
        }

        ///<summary>
        /// Flushes all children of a table panel control
        ///</summary>
        ///<param name="panel">the control to be flushed</param>
        ///<param name="writer">text target</param>
        private void FlushAllChildrenOfTableLayoutPanel(TableLayoutPanel panel, ref XmlTextWriter writer) {
            // Each child is wrapped in a TableLayoutPanelEntry that gives its cell, with
            // ColumnSpan and RowSpan only when they are not 1, and holds the child inside a
            // Control element. Example: a button in column 2, row 0, spanning two columns writes
            // Column="2" Row="0" ColumnSpan="2".
            if (panel.Controls.Count > 0) {
                writer.WriteStartElement("Controls");
                int row, col;
                foreach (Control child in panel.Controls) {
                    row = panel.GetCellPosition(child).Row;
                    col = panel.GetCellPosition(child).Column;
                    writer.WriteStartElement("TableLayoutPanelEntry");
                    writer.WriteAttributeString("Column", col.ToString());
                    writer.WriteAttributeString("Row", row.ToString());
                    int colSpan = panel.GetColumnSpan(child);
                    if (colSpan != 1) {
                        writer.WriteAttributeString("ColumnSpan", colSpan.ToString());
                    }
                    int rowSpan = panel.GetRowSpan(child);
                    if (rowSpan != 1) {
                        writer.WriteAttributeString("RowSpan", rowSpan.ToString());
                    }
                    // The child is written through FlushControl, so a nested table or generic
                    // control inside a cell recurses.
                    writer.WriteStartElement("Control");
                    FlushControl(child, ref writer);
                    writer.WriteEndElement();
                    writer.WriteEndElement();
                }
                writer.WriteEndElement(); // Controls
                
                // Write Controls
                // Created as a reference-section. At least this works with xmlWriter.
                // With StringWriter the contents of reference-section will be added
                // as children containing inner text. Hmm...
                writer.WriteComment("REF-Section START (adding additional settings");
                // A second pass writes a reference element for each ActionButton child only,
                // attaching its Click to the dispatcher defined by the panel; other child types
                // get no reference.
                foreach (Control child in panel.Controls) {
                    if (child is ActionButton) {
                        writer.WriteStartElement("torvozo:" + child.GetType().Name);
                        writer.WriteAttributeString("ref:Name", child.Name);
                        writer.WriteAttributeString("Click", "{ActionPadEventDispatcher.Button_Clicked}");
                        writer.WriteEndElement();  // torvozo
                    }
                }
                writer.WriteComment("REF-Section END");
            }
        }

        ///<summary>
        /// Flushes a generic control
        ///</summary>
        ///<param name="control">the control to be flushed</param>
        ///<param name="writer">text target</param>
        private void FlushGenericControl(Control control, ref XmlTextWriter writer) {
            // Fallback writer for any other control type. The element is the unprefixed runtime
            // type name, followed by a fixed set of layout and text attributes, Font and BackColor
            // only when they are not default, and the children through FlushAllChildren.
            writer.WriteStartElement(control.GetType().Name);

            // Flush generic control properties
            writer.WriteAttributeString("def:Name", control.Name);
            writer.WriteAttributeString("Location", 
                                        control.Location.X + "," + 
                                        control.Location.Y);
            writer.WriteAttributeString("Size", 
                                        control.Size.Width + "," +
                                        control.Size.Height);
            writer.WriteAttributeString("Anchor", control.Anchor.ToString());
            writer.WriteAttributeString("Dock", control.Dock.ToString());
            writer.WriteAttributeString("TabIndex", control.TabIndex.ToString());
            // Text is always written, even when it is empty.
            writer.WriteAttributeString("Text", control.Text);

            writer.WriteAttributeString("ForeColor", CreateColorString(control.ForeColor));
            if (ControlFontPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("Font", CreateFontString(control.Font));
            }

            if (ControlBackColorPropertyNeedsFlushing(control)) {
                writer.WriteAttributeString("BackColor", CreateColorString(control.BackColor));
            }

            // Flush children of the control
            FlushAllChildren(control.Controls, ref writer);

            writer.WriteEndElement();
        }

        ///<summary>
        /// Flush a control
        ///</summary>
        ///<param name="control">the control to be flushed</param>
        ///<param name="writer">text target</param>
        private void FlushControl(Control control, ref XmlTextWriter writer) {
            // ActionPadPanel specific control
            if (control is ActionPadPanel) {
                // The type tests run in this order, so a control matching more than one takes the
                // first branch. This method and the writers it calls recurse through the whole
                // control tree.
                FlushActionPadPanelControl((ActionPadPanel)control, ref writer);
            }
            // ActionButton specific control 
            else if (control is ActionButton) {
                FlushActionButtonControl((ActionButton)control, ref writer);
            }
            // TableLayoutPanel control
            else if (control is TableLayoutPanel) {
                FlushTableLayoutPanelControl((TableLayoutPanel)control, ref writer);
            }
            // For all generic controls
            else  {
                FlushGenericControl(control, ref writer);
            }
        }

        ///<summary>
        /// Flushes all children of a control collection
        ///</summary>
        ///<param name="controls">the control collection</param>
        ///<param name="writer">text target</param>
        private void FlushAllChildren(Control.ControlCollection controls, ref XmlTextWriter writer) {
            // An empty collection writes nothing: no Controls element and no REF section.
            if (controls.Count > 0) {
                writer.WriteStartElement("Controls");
                
                // Write controls
                foreach (Control control in controls) {
                    FlushControl(control, ref writer);
                }
                writer.WriteEndElement();  // Controls

                // Write Controls
                // Created as a reference-section. At least this works with xmlWriter.
                // With StringWriter the contents of reference-section will be added
                // as children containing inner text. Hmm...
                writer.WriteComment("REF-Section START (adding additional settings");
                // Applies the same Click wiring as the table helper, for ActionButton children
                // only.
                foreach (Control child in controls) {
                    if (child is ActionButton) {
                        writer.WriteStartElement("torvozo:" + child.GetType().Name);
                        writer.WriteAttributeString("ref:Name", child.Name);
                        writer.WriteAttributeString("Click", "{ActionPadEventDispatcher.Button_Clicked}");
                        writer.WriteEndElement();  // torvozo
                    }
                }
                writer.WriteComment("REF-Section END");
            }
        }

        ///<summary>
        /// Creates a font string from a font object
        ///</summary>
        ///<param name="font">the font object</param>
        ///<returns>the corresponding string</returns>
        string CreateFontString(Font font) {
            // Formats family, point size and style: a family name followed by ", 8.25pt,
            // style=Bold, Italic". The size uses the dot format, and the style is the flags enum's
            // text.
            StringBuilder builder = new StringBuilder();
            builder.Append(font.FontFamily.Name.ToString());
            builder.Append(", ");
            builder.Append(font.SizeInPoints.ToString(Constants.MyxamlDecimalFormatProvider));
            builder.Append("pt, style=");
            builder.Append(font.Style.ToString());

            return builder.ToString();
        }

        ///<summary>
        /// Creates a padding string from a padding structure
        ///</summary>
        ///<param name="padding">the padding object</param>
        ///<returns>the corresponding string</returns>
        string CreatePaddingString(Padding padding) {
            // Produces "Left,Top,Right,Bottom"; for example, Padding(1,2,3,4) gives "1,2,3,4".
            StringBuilder builder = new StringBuilder();
            builder.Append(padding.Left);
            builder.Append(",");
            builder.Append(padding.Top);
            builder.Append(",");
            builder.Append(padding.Right);
            builder.Append(",");
            builder.Append(padding.Bottom);

            return builder.ToString();
        }

        ///<summary>
        /// Creates a color string from a color object
        ///</summary>
        ///<param name="color">the color object</param>
        ///<returns>the corresponding string</returns>
        string CreateColorString(Color color) {
            // Named colors are written by name, such as "Red". Other colors are written as decimal
            // A,R,G,B, so Color.FromArgb(128,255,0,0) gives "128,255,0,0". A color built from ARGB
            // numbers is not named even when its value equals a known color.
            if (color.IsNamedColor) {
                return color.Name;
            }
            StringBuilder builder = new StringBuilder();
            builder.Append(color.A);
            builder.Append(",");
            builder.Append(color.R);
            builder.Append(",");
            builder.Append(color.G);
            builder.Append(",");
            builder.Append(color.B);

            return builder.ToString();
        }

        #region Helper Methods
        /// <summary>
        /// Compares formatted strings rather than Font objects, so fonts that differ only in what
        /// CreateFontString leaves out, such as the character set, count as the default font.
        /// </summary>
        bool ControlFontPropertyNeedsFlushing(Control control) {
            string fontString = CreateFontString(control.Font);

            string defaultFontString = CreateFontString(Control.DefaultFont);
            if (control is ActionButton) {
                defaultFontString = CreateFontString(Control.DefaultFont);
            }          

            return (String.Compare(fontString, defaultFontString) != 0);
        }

        /// <summary>
        /// The default is exactly 3 on every side; any other value on any side makes the margin get
        /// written.
        /// </summary>
        bool ControlMarginPropertyNeedsFlushing(Control control) {
            if ((control.Margin.Left == 3) && (control.Margin.Right == 3) && 
                (control.Margin.Top == 3) && (control.Margin.Bottom == 3)) {
                return false;
            }
            return true;
        }

        /// <summary>
        /// This and the other enum and value helpers call CompareTo on the default, so zero means
        /// equal and only a differing value is written.
        /// </summary>
        bool ActionButtonTextAlignPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultTextAlign.CompareTo(button.TextAlign) != 0;
        }

        bool ActionButtonImageAlignPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultImageAlign.CompareTo(button.ImageAlign) != 0;
        }

        bool ActionButtonTextImageRelationPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultTextImageRelation.CompareTo(button.TextImageRelation) != 0;   
        }

        /// <summary>
        /// Compares color strings, so a named color and an ARGB color with the same value count as
        /// different. For an ActionButton, the default used is ActionButton.DefaultBackColor.
        /// </summary>
        bool ControlBackColorPropertyNeedsFlushing(Control control) {
            string backColorString = CreateColorString(control.BackColor);
            string defaultBackColorString = CreateColorString(Control.DefaultBackColor);
            if (control is ActionButton) {
                defaultBackColorString = CreateColorString(ActionButton.DefaultBackColor);
            }
            return (String.Compare(backColorString, defaultBackColorString) != 0);            
        }

        bool ControlGroupBackColorPropertyNeedsFlushing(ActionButton button) {
            string backColorString = CreateColorString(button.GroupBackColor);
            string defaultBackColorString = CreateColorString(ActionButton.DefaultGroupBackColor);
            return (String.Compare(backColorString, defaultBackColorString) != 0);            
        }

        bool ActionButtonPressedPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultPressed.CompareTo(button.Pressed) != 0;   
        }

        bool ActionButtonShadePropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultShade.CompareTo(button.Shade) != 0;    
        }

        bool ActionButtonBlockedPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultBlocked.CompareTo(button.Blocked) != 0;    
        }

        bool ActionButtonUseBlockedPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultUseBlocked.CompareTo(button.UseBlocked) != 0;    
        }

        bool ActionButtonDisplayShortcutKeyPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultDisplayShortcutKey.CompareTo(button.DisplayShortcutKey) != 0;    
        }

        bool ActionButtonShortcutKeyPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultShortcutKey.CompareTo(button.ShortcutKey) != 0;    
        }

        bool ActionButtonToolTipTextPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultToolTipText.CompareTo(button.ToolTipText) != 0;    
        }

        bool ActionButtonAnchorPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultAnchor.CompareTo(button.Anchor) != 0;    
        }

        bool ActionButtonDockPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultDock.CompareTo(button.Dock) != 0;    
        }

        bool ActionButtonTabStopPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultTabStop.CompareTo(button.TabStop) != 0;    
        }

        bool ActionButtonActionIdPropertyNeedsFlushing(ActionButton button) {
            return ActionButton.DefaultActionId.CompareTo(button.ActionId) != 0;    
        }

        /// <summary>
        /// Any non-empty key counts as set; null and empty both mean no key, which lets the
        /// embedded image be written.
        /// </summary>
        bool ActionButtonImageResourceKeyPropertyNeedsFlushing(ActionButton button) {
            return (!String.IsNullOrEmpty(button.ImageResourceKey));
        }

        /// <summary>
        /// Both sides must be positive: 32,32 is written, while 0,32 is left out.
        /// </summary>
        bool ActionButtonCustomImageSizePropertyNeedsFlushing(ActionButton button) {
            return ((button.CustomImageSize.Width > 0) && (button.CustomImageSize.Height > 0));            
        }
        #endregion

        #region Auxiliary file loader methods
        ///<summary>
        /// Loads a action pad panel control from a specific file
        ///</summary>
        ///<param name="fileName">the file to load</param>
        ///<param name="ctrlName">the name of the control. If name is empty the first panel will be loaded</param>
        ///<returns>the loaded control</returns>
        Control LoadControlFromFile(string fileName, string ctrlName) {
            // With no control name, the contents element is read first and its first panel name is
            // used. With an empty panel list the name stays empty and the lookup below decides. A
            // null result becomes an exception naming the requested panel.
            Parser parser = new MyXaml.Parser();

            string desiredCtrlName = ctrlName;
            if (string.IsNullOrEmpty(desiredCtrlName)) {
                ActionPadContents contents = ActionPadUtils.LoadActionPadContents(parser, fileName);
                if (contents.Panels.Count > 0) {
                    desiredCtrlName = contents.Panels[0];
                }
            }
            
            Control ctrl = ActionPadUtils.LoadActionPadPanel(parser, fileName, desiredCtrlName);
            if (ctrl == null) {
                throw new ApplicationException("Could not find the control with name '" + desiredCtrlName + "'!");
            }
            return ctrl;
        }
        
        ///<summary>
        /// Loads a control from a specific xml string
        ///</summary>
        ///<param name="xmlString">the xml string</param>
        ///<param name="ctrlName">the control name</param>
        ///<returns>the control</returns>
        ///<exception cref="ArgumentNullException">if argument was null</exception>
        Control LoadControlFromXmlString(string xmlString, string ctrlName) {
            // An empty string is reported as ArgumentNullException as well as a null one.
            if (string.IsNullOrEmpty(xmlString)) {
                throw new ArgumentNullException("xmlString");
            }
            
            Control ctrl = null;
            // The parser reads from a file, so the XML goes through a temporary file. It is
            // written as UTF-8 and closed before parsing, and deleted in the finally block even
            // when parsing throws.
            string tempFile = Path.GetTempFileName();
            try {
                // OpenOrCreate opens the empty file that GetTempFileName has already created.
                FileStream stream = new FileStream(tempFile, FileMode.OpenOrCreate);
                StreamWriter writer = new StreamWriter(stream, System.Text.Encoding.UTF8);
                writer.Write(xmlString);
                writer.Flush();
                writer.Close();
                stream.Close();
                ctrl = LoadControlFromFile(tempFile, ctrlName);
            }
            finally {
                if (File.Exists(tempFile)) {
                    File.Delete(tempFile);
                }
            }
            return ctrl;
        }
        #endregion

        #endregion
    }
    #endregion
}
