/*
 * Wraps an ActionButton so a designer can edit it. Every property reads straight from the wrapped
 * button. Each setter first compares the requested value with the current one, and only on a real
 * difference passes the property name, old value and new value to the inherited ModifyProperty,
 * then raises that property's own Changed event. Equal values cause neither the call nor the
 * event. Tag entries in UserTagTable are changed in place through the Add/Remove/Modify methods,
 * which also raise UserTagTableChanged and request a save. Clone builds a separate button with the
 * same settings inside a new connector, and CreateTypeDisplay supplies the palette entry with an
 * icon shared by the whole class.
 */
namespace TorvoZo.Design.ActionPadPanelDesigner {
    using System;
    using System.Collections;
    using System.Collections.Specialized;
    using System.Drawing;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    using TorvoZo.Resources;
    using TorvoZo.Windows.Forms;

    /// <summary>
    /// Provides methods to manupulate a wrapped ActionButton.
    /// </summary>
    public class ActionButtonConnector : ControlConnector
    {
        #region constructors...
        /// <summary>
        /// Adds nothing to the base constructor; every member below goes through WrappedButton,
        /// which is null unless the base ends up holding an ActionButton in _control.
        /// </summary>
        public ActionButtonConnector()
        {
        }

        public ActionButtonConnector(ActionButton button)
            : base(button)
        {
        }

        #endregion


        #region private stuff

        /// <summary>
        /// The class instance we wrap.
        /// </summary>
        private ActionButton WrappedButton
        {
            // The as cast yields null instead of throwing when _control holds some other kind of
            // control. A mismatch then surfaces as a NullReferenceException in whichever member
            // touches the button first.
            get { return _control as ActionButton; }
        }
        #endregion

        #region public stuff...


        /// <summary>
        /// Returns a new connector around a newly built ActionButton; the wrapped button of this
        /// connector is only read, never changed.
        /// </summary>
        public override object Clone()
        {
            ActionButton button = new ActionButton();

            //do not clone site
            button.Site = null;

            // Properties are copied one at a time, so a property of ActionButton that has no line
            // here keeps the new button's default in the copy.
            button.Name = this.WrappedButton.Name;
            button.Text = this.WrappedButton.Text;
            button.TextAlign = this.WrappedButton.TextAlign;
            button.Pressed = this.WrappedButton.Pressed;
            button.Shade = this.WrappedButton.Shade;
            button.Blocked = this.WrappedButton.Blocked;
            button.UseBlocked = this.WrappedButton.UseBlocked;
            button.PredefinedSize = this.WrappedButton.PredefinedSize;
            button.TextImageRelation = this.WrappedButton.TextImageRelation;
            // Size is written after PredefinedSize, so the copied Size is the last size value set
            // on the new button, whatever the PredefinedSize assignment did to it.
            button.Size = this.WrappedButton.Size;
            button.Location = this.WrappedButton.Location;
            button.Anchor = this.WrappedButton.Anchor;
            button.Dock = this.WrappedButton.Dock;
            button.TabIndex = this.WrappedButton.TabIndex;
            button.ToolTipText = this.WrappedButton.ToolTipText;
            button.Font = this.WrappedButton.Font;
            button.ForeColor = this.WrappedButton.ForeColor;
            button.BackColor = this.WrappedButton.BackColor;
            button.GroupBackColor = this.WrappedButton.GroupBackColor;
            button.Image = this.WrappedButton.Image;
            button.ImageAlign = this.WrappedButton.ImageAlign;
            button.ShortcutKey = this.WrappedButton.ShortcutKey;
            button.DisplayShortcutKey = this.WrappedButton.DisplayShortcutKey;
            button.ActionId = this.WrappedButton.ActionId;
            button.CustomImageSize = this.WrappedButton.CustomImageSize;
            button.ImageResourceKey = this.WrappedButton.ImageResourceKey;
            //clone UserTagTable
            foreach (DictionaryEntry entry in this.WrappedButton.UserTagTable)
            {
                // StringDictionary keeps its keys in lowercase, so enumerating it yields
                // lowercased keys. A tag added as "Color" therefore arrives in the copy as
                // "color", which still matches under the dictionary's case-insensitive lookups.
                // The casts hold because a StringDictionary stores only strings.
                button.UserTagTable.Add((string)entry.Key, (string)entry.Value);
            }

            return(new ActionButtonConnector(button));
        }

        /// <summary>
        /// Loaded once, when the class is first initialized, and handed to every TypeDisplay that
        /// CreateTypeDisplay builds.
        /// </summary>
        private static readonly Icon icon = UniversalResourceAccessor.GetIcon(Assembly.GetExecutingAssembly(), "ActionButton");

        /// <summary>
        /// This builds the palette entry for ActionButton: its localized name, the shared icon and
        /// a localized description. The texts are looked up on every call.
        /// </summary>
        /// <summary>
        /// The control's name, which its property sheet shows as its title.
        /// </summary>
        public override string ToString()
        {
            // Goes through the Name property, so it always reflects the wrapped button's current
            // name.
            return Name;
        }

        /// <summary>
        /// The TypeDisplay describes the ActionButton type itself, not this connector type, and
        /// pairs it with the two localized texts and the static icon.
        /// </summary>
        public override TypeDisplay CreateTypeDisplay()
        {
            String texttype = Localization.GetText(Properties.Resources.ActionButton, "ActionButtonConnector_ActionButton");
            String textdescription = Localization.GetText(Properties.Resources.ActionButton_Definition, "ActionButtonConnector_ActionButtonDefinition");

            return new TypeDisplay(typeof(TorvoZo.Windows.Forms.ActionButton), texttype, icon, textdescription);
        }

        public event EventHandler NameChanged;

        public String Name
        {
            get { return this.WrappedButton.Name; }
            set
            {
                // String.Compare is case-sensitive, so renaming "OK" to "Ok" counts as a change. A
                // null string compares equal only to null and lower than any other string, so
                // going from "" to null also counts as a change.
                if (String.Compare(this.WrappedButton.Name, value) != 0)
                {
                    // The setter never assigns to the button itself. It hands the current and
                    // requested values to ModifyProperty, and the getter shows the new name only
                    // once that call has applied it.
                    ModifyProperty("Name", this.WrappedButton.Name, value);
                    if (this.NameChanged != null)
                        this.NameChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler TabIndexChanged;

        public Int32 TabIndex
        {
            get { return this.WrappedButton.TabIndex; }
            set
            {
                // Int32.CompareTo returns 0 only for equal numbers. Setting 3 over 3 does nothing,
                // while 3 to 4 calls ModifyProperty and then raises TabIndexChanged.
                if (this.WrappedButton.TabIndex.CompareTo(value) != 0)
                {
                    ModifyProperty("TabIndex", this.WrappedButton.TabIndex, value);
                    if (this.TabIndexChanged != null)
                        this.TabIndexChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }


        public event EventHandler PressedChanged;

        public bool Pressed
        {
            get { return this.WrappedButton.Pressed; }
            set
            {
                // For bool, CompareTo is 0 only when both values match, so this works as a plain
                // inequality test; Shade, Blocked and UseBlocked use the same guard.
                if (this.WrappedButton.Pressed.CompareTo(value) != 0)
                {
                    ModifyProperty("Pressed", this.WrappedButton.Pressed, value);
                    if (this.PressedChanged != null)
                        this.PressedChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler ShadeChanged;

        public bool Shade
        {
            get { return this.WrappedButton.Shade; }
            set
            {
                if (this.WrappedButton.Shade.CompareTo(value) != 0)
                {
                    ModifyProperty("Shade", this.WrappedButton.Shade, value);
                    if (this.ShadeChanged != null)
                        this.ShadeChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler BlockedChanged;

        public bool Blocked
        {
            get { return this.WrappedButton.Blocked; }
            set
            {
                if (this.WrappedButton.Blocked.CompareTo(value) != 0)
                {
                    ModifyProperty("Blocked", this.WrappedButton.Blocked, value);
                    if (this.BlockedChanged != null)
                        this.BlockedChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler UseBlockedChanged;

        public bool UseBlocked
        {
            get { return this.WrappedButton.UseBlocked; }
            set
            {
                if (this.WrappedButton.UseBlocked.CompareTo(value) != 0)
                {
                    ModifyProperty("UseBlocked", this.WrappedButton.UseBlocked, value);
                    if (this.UseBlockedChanged != null)
                        this.UseBlockedChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler PredefinedSizeChanged;

        public TorvoZo.Windows.Forms.ActionButton.SizeType PredefinedSize
        {
            get { return this.WrappedButton.PredefinedSize; }
            set
            {
                // Enum.CompareTo compares underlying numeric values. TextImageRelation, Dock,
                // TextAlign, ShortcutKey, DisplayShortcutKey and ImageAlign are guarded the same
                // way.
                if (this.WrappedButton.PredefinedSize.CompareTo(value) != 0)
                {
                    ModifyProperty("PredefinedSize", this.WrappedButton.PredefinedSize, value);
                    if (this.PredefinedSizeChanged != null)
                        this.PredefinedSizeChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }



        public event EventHandler TextImageRelationChanged;

        public TextImageRelation TextImageRelation
        {
            get { return this.WrappedButton.TextImageRelation; }
            set
            {
                if (this.WrappedButton.TextImageRelation.CompareTo(value) != 0)
                {
                    ModifyProperty("TextImageRelation", this.WrappedButton.TextImageRelation, value);
                    if (this.TextImageRelationChanged != null)
                        this.TextImageRelationChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }


        public event EventHandler SizeChanged;

        public Size Size
        {
            get { return this.WrappedButton.Size; }
            set
            {
                // Size.Equals compares Width and Height, so assigning a new Size of 80x24 over an
                // existing 80x24 changes nothing and raises no event.
                if (!this.WrappedButton.Size.Equals(value))
                {
                    ModifyProperty("Size", this.WrappedButton.Size, value);
                    if (this.SizeChanged != null)
                        this.SizeChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler LocationChanged;

        public Point Location
        {
            get { return this.WrappedButton.Location; }
            set
            {
                // Point equality compares X and Y, so only an actual move reaches ModifyProperty
                // and LocationChanged.
                if (!this.WrappedButton.Location.Equals(value))
                {
                    ModifyProperty("Location", this.WrappedButton.Location, value);
                    if (this.LocationChanged != null)
                        this.LocationChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler AnchorChanged;

        public AnchorStyles Anchor
        {
            get { return this.WrappedButton.Anchor; }
            set
            {
                // AnchorStyles is a flag set, compared as one number. Top|Left to Top|Left|Right
                // is a change, while the same flags combined in another order are not.
                if (this.WrappedButton.Anchor.CompareTo(value) != 0)
                {
                    ModifyProperty("Anchor", this.WrappedButton.Anchor, value);
                    if (this.AnchorChanged != null)
                        this.AnchorChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler DockChanged;

        public DockStyle Dock
        {
            get { return this.WrappedButton.Dock; }
            set
            {
                if (this.WrappedButton.Dock.CompareTo(value) != 0)
                {
                    ModifyProperty("Dock", this.WrappedButton.Dock, value);
                    if (this.DockChanged != null)
                        this.DockChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }


        public event EventHandler TextChanged;
        
        public String Text
        {
            get { return this.WrappedButton.Text; }
            set
            {
                if (String.Compare(this.WrappedButton.Text, value) != 0)
                {
                    ModifyProperty("Text", this.WrappedButton.Text, value);
                    if (this.TextChanged != null)
                        this.TextChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler TextAlignChanged;

        public ContentAlignment TextAlign
        {
            get { return this.WrappedButton.TextAlign; }
            set
            {
                if (this.WrappedButton.TextAlign.CompareTo(value) != 0)
                {
                    ModifyProperty("TextAlign", this.WrappedButton.TextAlign, value);
                    if (this.TextAlignChanged != null)
                        this.TextAlignChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler ToolTipTextChanged;
        
        public String ToolTipText
        {
            get { return this.WrappedButton.ToolTipText; }
            set
            {
                // Same string test as Name: null and "" count as different values, so switching
                // between them goes through ModifyProperty.
                if (String.Compare(this.WrappedButton.ToolTipText, value) != 0)
                {
                    ModifyProperty("ToolTipText", this.WrappedButton.ToolTipText, value);
                    if (this.ToolTipTextChanged != null)
                        this.ToolTipTextChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler FontChanged;

        public Font Font
        {
            get { return this.WrappedButton.Font; }
            set
            {
                // Fonts are compared through the strings CreateFontString builds for them, not
                // through Font equality. Two separate Font objects that produce the same string
                // count as unchanged, and no FontChanged is raised.
                string oldFont = CreateFontString(this.WrappedButton.Font);
                string newFont = CreateFontString(value);

                if (String.Compare(oldFont, newFont) != 0)
                {
                    // The Font objects themselves, not their strings, are what ModifyProperty
                    // receives.
                    ModifyProperty("Font", this.WrappedButton.Font, value);
                    if (this.FontChanged != null)
                        this.FontChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler ForeColorChanged;

        public Color ForeColor
        {
            get { return this.WrappedButton.ForeColor; }
            set
            {
                // Color.Equals also compares whether a color is named, so Color.Red and
                // Color.FromArgb(255, 255, 0, 0) count as different. That swap goes through
                // ModifyProperty even though the visible color stays the same. BackColor and
                // GroupBackColor use the same test.
                if (!this.WrappedButton.ForeColor.Equals(value))
                {
                    ModifyProperty("ForeColor", this.WrappedButton.ForeColor, value);
                    if (this.ForeColorChanged != null)
                        this.ForeColorChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler BackColorChanged;

        public Color BackColor
        {
            get { return this.WrappedButton.BackColor; }
            set
            {
                if (!this.WrappedButton.BackColor.Equals(value))
                {
                    ModifyProperty("BackColor", this.WrappedButton.BackColor, value);
                    if (this.BackColorChanged != null)
                        this.BackColorChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler GroupBackColorChanged;

        public Color GroupBackColor
        {
            get { return this.WrappedButton.GroupBackColor; }
            set
            {
                if (!this.WrappedButton.GroupBackColor.Equals(value))
                {
                    ModifyProperty("GroupBackColor", this.WrappedButton.GroupBackColor, value);
                    if (this.GroupBackColorChanged != null)
                        this.GroupBackColorChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler ShortcutKeyChanged;

        public Keys ShortcutKey
        {
            get { return this.WrappedButton.ShortcutKey; }
            set
            {
                if (this.WrappedButton.ShortcutKey.CompareTo(value) != 0)
                {
                    ModifyProperty("ShortcutKey", this.WrappedButton.ShortcutKey, value);
                    if (this.ShortcutKeyChanged != null)
                        this.ShortcutKeyChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler DisplayShortcutKeyChanged;

        public ActionButton.ShortcutKeyDisplay DisplayShortcutKey
        {
            get { return this.WrappedButton.DisplayShortcutKey; }
            set
            {
                if (this.WrappedButton.DisplayShortcutKey.CompareTo(value) != 0)
                {
                    ModifyProperty("DisplayShortcutKey", this.WrappedButton.DisplayShortcutKey, value);
                    if (this.DisplayShortcutKeyChanged != null)
                        this.DisplayShortcutKeyChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }



        public event EventHandler ActionIdChanged;

        public String ActionId
        {
            get { return this.WrappedButton.ActionId; }
            set
            {
                // Same string comparison as Name, so a change of letter case alone in the id goes
                // through ModifyProperty and raises ActionIdChanged.
                if (String.Compare(this.WrappedButton.ActionId, value) != 0)
                {
                    ModifyProperty("ActionId", this.WrappedButton.ActionId, value);
                    if (this.ActionIdChanged != null)
                        this.ActionIdChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }


        /// <summary>
        /// Returns the button's live dictionary. Changes made directly through it skip the
        /// ModifyProperty call, the UserTagTableChanged event and the save request that the three
        /// methods below perform.
        /// </summary>
        public StringDictionary UserTagTable
        {
            get { return this.WrappedButton.UserTagTable; }
        }

        public void AddUserTagTableEntry(String key, String value)
        {
            // Keys are case-insensitive in a StringDictionary, so with "Color" already present,
            // adding "color" is rejected here as a duplicate.
            if(this.WrappedButton.UserTagTable.ContainsKey(key))
            {
                throw new ArgumentException("key already exists", "key");
            }

            this.WrappedButton.UserTagTable.Add(key, value);

            // The same table object is passed as both old and new value, because it has already
            // been changed in place. The tag event fires next, then the save request, in that
            // order.
            this.ModifyProperty("UserTagTable", this.WrappedButton.UserTagTable, this.WrappedButton.UserTagTable);
            this.OnUserTagTableChanged(EventArgs.Empty);
            this.OnSaveRequired(EventArgs.Empty);
        }

        public void RemoveUserTagTableEntry(String key)
        {
            // Removing a missing key from a StringDictionary is silently ignored, so this check is
            // what turns an unknown key into an error.
            if(!this.WrappedButton.UserTagTable.ContainsKey(key))
            {
                throw new ArgumentException("key does not exist", "key");
            }

            this.WrappedButton.UserTagTable.Remove(key);

            this.ModifyProperty("UserTagTable", this.WrappedButton.UserTagTable, this.WrappedButton.UserTagTable);
            this.OnUserTagTableChanged(EventArgs.Empty);
            this.OnSaveRequired(EventArgs.Empty);
        }

        public void ModifyUserTagTableEntry(String key, String newValue)
        {
            if(!this.WrappedButton.UserTagTable.ContainsKey(key))
            {
                throw new ArgumentException("key does not exist", "key");
            }

            // Remove followed by Add replaces the value. The check above ensures Remove finds the
            // key, so Add cannot meet a duplicate.
            this.WrappedButton.UserTagTable.Remove(key);
            this.WrappedButton.UserTagTable.Add(key, newValue);

            this.ModifyProperty("UserTagTable", this.WrappedButton.UserTagTable, this.WrappedButton.UserTagTable);
            this.OnUserTagTableChanged(EventArgs.Empty);
            this.OnSaveRequired(EventArgs.Empty);
        }

        /// <summary>
        /// A case-insensitive lookup only; it raises no event and calls neither ModifyProperty nor
        /// the save request.
        /// </summary>
        public bool ContainsUserTagTableEntry(String key)
        {
            return this.WrappedButton.UserTagTable.ContainsKey(key);
        }
        

        public event EventHandler UserTagTableChanged;

        /// <summary>
        /// Called only by the three entry methods above, after ModifyProperty and before
        /// OnSaveRequired.
        /// </summary>
        protected virtual void OnUserTagTableChanged(EventArgs args)
        {
            if(this.UserTagTableChanged != null)
            {
                this.UserTagTableChanged(this, args);
            }
        }




        public event EventHandler ImageChanged;

        public Image Image
        {
            get { return this.WrappedButton.Image; }
            set
            {
                // This is a reference comparison. A different Image instance with identical pixels
                // still counts as a change, while reassigning the same instance does nothing.
                if (this.WrappedButton.Image != value)
                {
                    ModifyProperty("Image", this.WrappedButton.Image, value);
                    if (this.ImageChanged != null)
                        this.ImageChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler ImageAlignChanged;

        public ContentAlignment ImageAlign
        {
            get { return this.WrappedButton.ImageAlign; }
            set
            {

                if (this.WrappedButton.ImageAlign.CompareTo(value) != 0)
                {
                    ModifyProperty("ImageAlign", this.WrappedButton.ImageAlign, value);
                    if (this.ImageAlignChanged != null)
                        this.ImageAlignChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        public event EventHandler ImageResourceKeyChanged;

        public String ImageResourceKey
        {
            get { return this.WrappedButton.ImageResourceKey; }
            set
            {
                // Same string test as Name, so replacing a null key with "" counts as a change.
                if (String.Compare(this.WrappedButton.ImageResourceKey, value) != 0)
                {
                    ModifyProperty("ImageResourceKey", this.WrappedButton.ImageResourceKey, value);
                    if (this.ImageResourceKeyChanged != null)
                        this.ImageResourceKeyChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }


        public event EventHandler CustomImageSizeChanged;

        public Size CustomImageSize
        {
            get { return this.WrappedButton.CustomImageSize; }
            set
            {
                // object.Equals boxes both sizes and ends in Size.Equals. A 16x16 size over 16x16
                // is ignored, while 16x16 to 24x24 calls ModifyProperty.
                if (!object.Equals(this.WrappedButton.CustomImageSize, value))
                {
                    ModifyProperty("CustomImageSize", this.WrappedButton.CustomImageSize, value);
                    if (this.CustomImageSizeChanged != null)
                        this.CustomImageSizeChanged.Invoke(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// MinimumSize and MaximumSize have getters only, so this connector offers no way to change
        /// either limit or any event for them.
        /// </summary>
        public Size MinimumSize
        {
            get { return this.WrappedButton.MinimumSize; }
        }

        public Size MaximumSize
        {
            get { return this.WrappedButton.MaximumSize; }
        }


        #endregion
    }
}
