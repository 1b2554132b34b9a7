// Stand-in for DevExpress.XtraEditors (DevExpress editor controls and their repository items):
// the in-cell editors that the grid stand-in places over its auto-filter row, built on TextBox.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>Editor control made from a repository item; Controls[0] is the text box.</summary>
    public class BaseEdit : UserControl
    {
        protected readonly TextBox textBox = new TextBox();
        private object _editValue;
        private bool _settingValue;

        public BaseEdit(RepositoryItem properties)
        {
            Properties = properties;
            textBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
            textBox.Dock = DockStyle.Fill;
            Controls.Add(textBox);
            textBox.TextChanged += TextBoxTextChanged;
            textBox.KeyDown += (s, e) => OnKeyDown(e);
            textBox.Enter += (s, e) => Properties.RaiseEnter(this);
            BackColor = properties.Appearance.BackColor.IsEmpty ? SystemColors.Window : properties.Appearance.BackColor;
            textBox.BackColor = BackColor;
        }

        public RepositoryItem Properties { get; private set; }

        public object EditValue
        {
            get { return _editValue; }
            set
            {
                _editValue = value;
                _settingValue = true;
                textBox.Text = value == null || value is DBNull ? string.Empty : Convert.ToString(value);
                _settingValue = false;
            }
        }

        public override string Text { get { return textBox.Text; } set { textBox.Text = value; } }

        public event EventHandler EditValueChanged;

        private void TextBoxTextChanged(object sender, EventArgs e)
        {
            if (_settingValue) return;
            ChangingEventArgs args = new ChangingEventArgs(_editValue, textBox.Text);
            Properties.RaiseEditValueChanging(this, args);
            if (args.Cancel)
            {
                EditValue = _editValue;
                return;
            }
            _editValue = args.NewValue;
            if (EditValueChanged != null) EditValueChanged(this, EventArgs.Empty);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            Properties.RaiseKeyDown(this, e);
        }
    }

    public class TextEdit : BaseEdit
    {
        public TextEdit(RepositoryItem properties) : base(properties)
        {
            RepositoryItemTextEdit item = properties as RepositoryItemTextEdit;
            textBox.ReadOnly = properties.ReadOnly || (item != null && item.TextEditStyle != TextEditStyles.Standard);
            textBox.Multiline = properties is RepositoryItemMemoEdit;
        }

        public int SelectionStart { get { return textBox.SelectionStart; } set { textBox.SelectionStart = value; } }
    }

    /// <summary>Text editor with the item's buttons on its right side.</summary>
    public class ButtonEdit : TextEdit
    {
        public ButtonEdit(RepositoryItemButtonEdit properties) : base(properties)
        {
            foreach (EditorButton editorButton in properties.Buttons)
            {
                Button button = new Button();
                button.Dock = DockStyle.Right;
                button.Width = editorButton.Width > 0 ? editorButton.Width : 18;
                button.Text = editorButton.Kind == ButtonPredefines.Delete ? "x" : editorButton.Kind == ButtonPredefines.Combo ? "v" : "...";
                button.FlatStyle = FlatStyle.Flat;
                button.TabStop = false;
                EditorButton pressed = editorButton;
                button.Click += (s, e) => properties.RaiseButtonPressed(this, pressed);
                Controls.Add(button);
            }
        }
    }
}

namespace DevExpress.XtraEditors.Controls
{
    public enum BorderStyles { Default, NoBorder, Simple, Flat, HotFlat, UltraFlat, Style3D, Office2003 }
    public enum TextEditStyles { Standard, DisableTextEditor, HideTextEditor }
    public enum ButtonPredefines { Glyph, Ellipsis, Combo, Delete, OK, Close, Plus, Minus }
    public enum CheckStyles { Standard, Radio, UserDefined }

    public class EditorButton
    {
        public EditorButton() : this(ButtonPredefines.Ellipsis) { }
        public EditorButton(ButtonPredefines kind) { Kind = kind; Width = -1; }
        public ButtonPredefines Kind { get; set; }
        /// <summary>Pixel width; -1 lets the editor pick it.</summary>
        public int Width { get; set; }
    }

    public class EditorButtonCollection : CollectionBase
    {
        public EditorButton this[int index] { get { return (EditorButton)List[index]; } }
        public void Add(EditorButton button) { List.Add(button); }
        public void AddRange(EditorButton[] buttons) { foreach (EditorButton b in buttons) List.Add(b); }
        public new System.Collections.Generic.IEnumerator<EditorButton> GetEnumerator()
        {
            foreach (EditorButton b in List) yield return b;
        }
    }

    public class ChangingEventArgs : CancelEventArgs
    {
        public ChangingEventArgs(object oldValue, object newValue) { OldValue = oldValue; NewValue = newValue; }
        public object OldValue { get; private set; }
        public object NewValue { get; set; }
    }
    public delegate void ChangingEventHandler(object sender, ChangingEventArgs e);

    public class ButtonPressedEventArgs : EventArgs
    {
        public ButtonPressedEventArgs(EditorButton button) { Button = button; }
        public EditorButton Button { get; private set; }
    }
    public delegate void ButtonPressedEventHandler(object sender, ButtonPressedEventArgs e);
}

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>Settings of an editor kind, shared by every cell of a column.</summary>
    public class RepositoryItem : Component, ISupportInitialize
    {
        public RepositoryItem() { Appearance = new AppearanceObject(); }

        public string Name { get; set; }
        public bool ReadOnly { get; set; }
        public bool AllowFocused { get; set; } = true;
        public bool AutoHeight { get; set; } = true;
        public AppearanceObject Appearance { get; private set; }

        public event EventHandler Enter;
        public event KeyEventHandler KeyDown;
        public event ChangingEventHandler EditValueChanging;

        public void BeginInit() { }
        public void EndInit() { }

        public virtual BaseEdit CreateEditor() { return new TextEdit(this); }

        internal void RaiseEnter(object editor) { if (Enter != null) Enter(editor, EventArgs.Empty); }
        internal void RaiseKeyDown(object editor, KeyEventArgs e) { if (KeyDown != null) KeyDown(editor, e); }
        internal void RaiseEditValueChanging(object editor, ChangingEventArgs e) { if (EditValueChanging != null) EditValueChanging(editor, e); }

        /// <summary>Text shown for a cell value when no editor is open.</summary>
        internal virtual void DrawValue(Graphics g, Rectangle bounds, object value, string displayText, AppearanceObject appearance)
        {
            using (StringFormat format = appearance.TextOptions.ToStringFormat(HorzAlignment.Near))
            using (SolidBrush brush = new SolidBrush(appearance.ForeColor.IsEmpty ? SystemColors.WindowText : appearance.ForeColor))
            {
                if (this is RepositoryItemMemoEdit) format.FormatFlags &= ~StringFormatFlags.NoWrap;
                g.DrawString(displayText ?? string.Empty, appearance.Font, brush, bounds, format);
            }
        }
    }

    public class RepositoryItemTextEdit : RepositoryItem
    {
        public TextEditStyles TextEditStyle { get; set; }
    }

    public class RepositoryItemMemoEdit : RepositoryItemTextEdit
    {
    }

    public class RepositoryItemButtonEdit : RepositoryItemTextEdit
    {
        public RepositoryItemButtonEdit() { Buttons = new EditorButtonCollection(); }

        public EditorButtonCollection Buttons { get; private set; }

        public event ButtonPressedEventHandler ButtonClick;

        public override BaseEdit CreateEditor() { return new ButtonEdit(this); }

        internal virtual void RaiseButtonPressed(BaseEdit editor, EditorButton button)
        {
            if (ButtonClick != null) ButtonClick(editor, new ButtonPressedEventArgs(button));
        }
    }

    /// <summary>Button editor whose drop-down button asks the owner for a popup (QueryPopUp).</summary>
    public class RepositoryItemPopupContainerEdit : RepositoryItemButtonEdit
    {
        public RepositoryItemPopupContainerEdit() { TextEditStyle = TextEditStyles.DisableTextEditor; }

        public event CancelEventHandler QueryPopUp;

        internal override void RaiseButtonPressed(BaseEdit editor, EditorButton button)
        {
            if (button.Kind != ButtonPredefines.Delete && QueryPopUp != null)
            {
                QueryPopUp(editor, new CancelEventArgs());
                return;
            }
            base.RaiseButtonPressed(editor, button);
        }
    }

    /// <summary>Shows a boolean cell as a check box.</summary>
    public class RepositoryItemCheckEdit : RepositoryItem
    {
        public CheckStyles CheckStyle { get; set; }
        public System.Drawing.Image PictureChecked { get; set; }
        public System.Drawing.Image PictureUnchecked { get; set; }
        public System.Drawing.Image PictureGrayed { get; set; }

        internal override void DrawValue(Graphics g, Rectangle bounds, object value, string displayText, AppearanceObject appearance)
        {
            bool isChecked = value is bool && (bool)value;
            bool isGrayed = value == null || value is DBNull;
            Image picture = CheckStyle == CheckStyles.UserDefined ? (isGrayed ? PictureGrayed : isChecked ? PictureChecked : PictureUnchecked) : null;
            if (picture != null)
            {
                g.DrawImage(picture, bounds.X + (bounds.Width - picture.Width) / 2, bounds.Y + (bounds.Height - picture.Height) / 2, picture.Width, picture.Height);
                return;
            }
            int size = Math.Min(13, Math.Min(bounds.Width, bounds.Height));
            ControlPaint.DrawCheckBox(g, bounds.X + (bounds.Width - size) / 2, bounds.Y + (bounds.Height - size) / 2, size, size, isChecked ? ButtonState.Checked : ButtonState.Normal);
        }
    }

    public class RepositoryItemCollection : CollectionBase
    {
        public RepositoryItem this[int index] { get { return (RepositoryItem)List[index]; } }
        public int Add(RepositoryItem item) { return List.Add(item); }
        public void AddRange(RepositoryItem[] items) { foreach (RepositoryItem item in items) List.Add(item); }
    }
}

namespace DevExpress.XtraEditors.Container
{
    /// <summary>Holds the editors a view has opened.</summary>
    public class EditorContainer : UserControl
    {
    }
}
