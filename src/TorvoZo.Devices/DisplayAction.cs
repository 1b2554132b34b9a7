/*
 * Display action that stores a message as an ordered list of lines and lets callers work on it
 * either as one string or line by line. The Message setter splits text on the two-character
 * sequence backslash followed by n, and the getter joins the list back with the same sequence. The
 * Line1 to Line4 setters overwrite an existing line or pad the list with empty lines up to the
 * requested position before adding, and every setter raises its own change event under the
 * instance lock. Clone makes an independent line list, while Copy shares the source's list.
 */
using System;
using System.Text;
using System.Drawing;
using System.Collections.Specialized;
using System.Diagnostics.CodeAnalysis;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Holds information and methods for displaying a message.
    /// </summary>
    [Serializable]
    public class DisplayAction : DeviceAction, ICloneable
    {
        /// <summary>
        /// A literal backslash followed by the letter n, not a line break character, so the
        /// separator is two characters long and matches escaped text as typed.
        /// </summary>
        public const string NewLine = "\\n";

        private StringAlignment _alignment;

        [NonSerialized] private EventHandler messageChanged;
        [NonSerialized] private EventHandler line1Changed;
        [NonSerialized] private EventHandler line2Changed;
        [NonSerialized] private EventHandler line3Changed;
        [NonSerialized] private EventHandler line4Changed;

        /// <summary>
        /// Replaced wholesale by the Message setter, the constructors, Copy and Clone; the Line
        /// setters edit it in place.
        /// </summary>
        private StringCollection _messages = new StringCollection();

        /// <summary>
        /// Gets all display lines.
        /// </summary>
        public StringCollection Messages
        {
            // Returns the live list, so changes a caller makes through it show up in Message and
            // the Line properties but raise no change event.
            get { return _messages; }
        }

        /// <summary>
        /// Gets or sets the message.
        /// </summary>
        /// <value>The message.</value>
        public string Message
        {
            get
            {
                lock (this)
                {
                    StringBuilder text = new StringBuilder();

                    foreach (string line in _messages)
                    {
                        // The separator goes in only once the builder holds text, so leading empty
                        // lines vanish: lines "" and "B" join to "B", while lines "A", "" and "B"
                        // join to A\n\nB.
                        if (text.Length > 0)
                        {
                            text.Append(NewLine);
                        }
                        text.Append(line);
                    }

                    return text.ToString();
                }
            }
            set
            {
                lock (this)
                {
                    // Splitting replaces the whole list, so lines previously set through Line1 to
                    // Line4 are discarded.
                    _messages = CreateDisplayLines(value);
                    OnMessageChanged(new EventArgs());
                }
            }
        }

        public event EventHandler MessageChanged
        {
            add { lock (this) messageChanged += value; }
            remove { lock (this) messageChanged -= value; }
        }

        protected void OnMessageChanged(EventArgs e)
        {
            if (messageChanged != null) messageChanged(this, e);
        }

        /// <summary>
        /// Gets the number of lines in the message.
        /// </summary>
        public int Lines
        {
            // Counts stored lines, including any empty padding lines added by the Line setters; an
            // empty message still counts as one line.
            get { return _messages.Count; }
        }

        /// <summary>
        /// Gets the text for line 1.
        /// </summary>
        public string Line1
        {
            get
            {
                lock (this)
                {
                    // Returns null, not an empty string, when the list is too short to have this
                    // line.
                    return _messages.Count > 0 ? _messages[0] : null;
                }
            }
            set
            {
                lock (this)
                {
                    // A null value is ignored: nothing is stored and no event is raised.
                    if (value != null)
                    {
                        if (_messages.Count >= 1)
                        {
                            _messages[0] = value;
                        }
                        else if (_messages.Count == 0)
                        {
                            _messages.Add(value);
                        }
                        OnLine1Changed(new EventArgs());
                    }
                }
            }
        }

        public event EventHandler Line1Changed
        {
            add { lock (this) line1Changed += value; }
            remove { lock (this) line1Changed -= value; }
        }

        protected void OnLine1Changed(EventArgs e)
        {
            if (line1Changed != null) line1Changed(this, e);
        }

        /// <summary>
        /// Gets the text for line 2.
        /// </summary>
        public string Line2
        {
            get
            {
                lock (this)
                {
                    return _messages.Count > 1 ? _messages[1] : null;
                }
            }
            set
            {
                lock (this)
                {
                    if (value != null)
                    {
                        if (_messages.Count >= 2)
                        {
                            _messages[1] = value;
                        }
                        else if (_messages.Count == 1)
                        {
                            _messages.Add(value);
                        }
                        else if (_messages.Count == 0)
                        {
                            _messages.Add(string.Empty);
                            _messages.Add(value);
                        }
                        OnLine2Changed(new EventArgs());
                    }
                }
            }
        }

        public event EventHandler Line2Changed
        {
            add { lock (this) line2Changed += value; }
            remove { lock (this) line2Changed -= value; }
        }

        protected void OnLine2Changed(EventArgs e)
        {
            if (line2Changed != null) line2Changed(this, e);
        }

        /// <summary>
        /// Gets the text for line 3.
        /// </summary>
        public string Line3
        {
            get
            {
                lock (this)
                {
                    return _messages.Count > 2 ? _messages[2] : null;
                }
            }
            set
            {
                lock (this)
                {
                    if (value != null)
                    {
                        if (_messages.Count >= 3)
                        {
                            _messages[2] = value;
                        }
                        else if (_messages.Count == 2)
                        {
                            _messages.Add(value);
                        }
                        else if (_messages.Count == 1)
                        {
                            _messages.Add(string.Empty);
                            _messages.Add(value);
                        }
                        else if (_messages.Count == 0)
                        {
                            _messages.Add(string.Empty);
                            _messages.Add(string.Empty);
                            _messages.Add(value);
                        }
                        OnLine3Changed(new EventArgs());
                    }
                }
            }
        }

        public event EventHandler Line3Changed
        {
            add { lock (this) line3Changed += value; }
            remove { lock (this) line3Changed -= value; }
        }

        protected void OnLine3Changed(EventArgs e)
        {
            if (line3Changed != null) line3Changed(this, e);
        }

        /// <summary>
        /// Gets the text for line 4.
        /// </summary>
        public string Line4
        {
            get
            {
                lock (this)
                {
                    return _messages.Count > 3 ? _messages[3] : null;
                }
            }
            set
            {
                lock (this)
                {
                    if (value != null)
                    {
                        if (_messages.Count >= 4)
                        {
                            _messages[3] = value;
                        }
                        else if (_messages.Count == 3)
                        {
                            _messages.Add(value);
                        }
                        else if (_messages.Count == 2)
                        {
                            _messages.Add(string.Empty);
                            _messages.Add(value);
                        }
                        else if (_messages.Count == 1)
                        {
                            _messages.Add(string.Empty);
                            _messages.Add(string.Empty);
                            _messages.Add(value);
                        }
                        else if (_messages.Count == 0)
                        {
                            _messages.Add(string.Empty);
                            _messages.Add(string.Empty);
                            _messages.Add(string.Empty);
                            _messages.Add(value);
                        }
                        OnLine4Changed(new EventArgs());
                    }
                }
            }
        }

        public event EventHandler Line4Changed
        {
            add { lock (this) line4Changed += value; }
            remove { lock (this) line4Changed -= value; }
        }

        protected void OnLine4Changed(EventArgs e)
        {
            if (line4Changed != null) line4Changed(this, e);
        }

        /// <summary>
        /// Gets or sets the alignment of the display.
        /// </summary>
        /// <value>
        /// The StringAlignment value for horizontal alignment
        /// of the message text displayed.
        /// </value>
        public StringAlignment Alignment
        {
            // Alignment is read and written without the instance lock, unlike the message
            // properties.
            get { return _alignment; }
            set { _alignment = value; }
        }

        /// <summary>
        /// Initializes a new instance of the DisplayAction class.
        /// </summary>
        public DisplayAction(string description, string message)
            : base(description)
        {
            // Splits the message the same way as the Message setter, but raises no change event.
            _messages = CreateDisplayLines(message);
        }

        /// <summary>
        /// Initializes a new instance of the DisplayAction class.
        /// </summary>
        public DisplayAction(string description, string message, StringAlignment alignment)
            : base(description)
        {
            _messages = CreateDisplayLines(message);
            _alignment = alignment;
        }

        /// <summary>
        /// Initializes a new instance of the DisplayAction class.
        /// </summary>
        public DisplayAction(string description, StringCollection messages)
            : base(description)
        {
            // Keeps the caller's collection itself, so later edits to it by the caller change this
            // action's lines.
            _messages = messages;
        }

        /// <summary>
        /// Initializes a new instance of the DisplayAction class.
        /// </summary>
        public DisplayAction(string description, StringCollection messages, StringAlignment alignment)
            : base(description)
        {
            _messages = messages;
            _alignment = alignment;
        }

        /// <summary>
        /// Walks the text from begin, cutting one line at each separator found by IndexOf and
        /// moving begin past the separator; after the loop the remainder becomes the last line. For
        /// example "A\nB" gives "A" and "B", "A\n" gives "A" and an empty line, and an empty
        /// message gives a single empty line.
        /// </summary>
        private static StringCollection CreateDisplayLines(string message)
        {
            StringCollection lines = new StringCollection();

            int begin = 0;
            int pos = 0;

            while (begin < message.Length)
            {
                // The ignore-case comparison also accepts a backslash followed by a capital N as a
                // separator.
                pos = message.IndexOf(NewLine, begin, StringComparison.OrdinalIgnoreCase);
                if (pos == -1)
                    break;
                lines.Add(message.Substring(begin, pos - begin));
                begin = pos + NewLine.Length;
            }

            // Always runs, so the result holds at least one entry.
            lines.Add(message.Substring(begin));

            return lines;
        }

        /// <summary>
        /// Copies the display action from the specified displayAction.
        /// </summary>
        /// <param name="displayAction">The display action.</param>
        public void Copy(DisplayAction displayAction)
        {
            if (displayAction == null)
            {
                throw new ArgumentNullException("displayAction");
            }

            // Takes the source's list itself rather than copying it, so both actions then edit the
            // same lines.
            _messages = displayAction.Messages;
            _alignment = displayAction._alignment;

            // Going through the property setters raises NameChanged and DescriptionChanged on this
            // instance.
            Name = displayAction.Name;
            Description = displayAction.Description;
        }

        #region ICloneable Members

        public object Clone()
        {
            // The initializer then replaces the empty message and name with this action's values;
            // the line list is copied entry by entry so edits to the clone do not reach this
            // action, and no event subscribers are carried over.
            return new DisplayAction(string.Empty, string.Empty)
            {
                _messages = CopyDisplayLines(_messages),
                _alignment = _alignment,
                Name = Name,
                Description = Description
            };
        }

        private static StringCollection CopyDisplayLines(StringCollection source)
        {
            // A null list stays null in the copy.
            if (source == null)
                return null;

            StringCollection lines = new StringCollection();
            foreach (string line in source)
            {
                lines.Add(line);
            }
            return lines;
        }

        #endregion
    }
}
