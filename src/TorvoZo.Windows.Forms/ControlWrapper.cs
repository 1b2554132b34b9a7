/*
 * Adapts a Windows Forms control to the ITouchScreenItemWrapper interface by forwarding every
 * property read and method call to the wrapped control. It exposes position, size, parent,
 * enabled, visible and disposed state as read-only values, plus calls that attach and detach
 * MouseEnter and MouseLeave handlers. The wrapper keeps no state of its own besides the control
 * reference.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace TorvoZo.Windows.Forms
{
    class ControlWrapper : ITouchScreenItemWrapper
    {
        /// <summary>
        /// Stored as given with no null check; every member dereferences it, so a null control
        /// fails on first use.
        /// </summary>
        private Control _control;
        
        public ControlWrapper(Control control)
        {
            _control = control;
        }

        public override string ToString()
        {
            return _control.ToString();
        }
        
        public Point Location
        {
            get
            {
                return _control.Location;
            }
        }       

        public Size Size
        {
            get
            {
                return _control.Size;
            }
        }

        public Control Parent
        {
            get
            {
                return _control.Parent;
            }
        }

        public bool Enabled
        {
            get 
            {
                return _control.Enabled;
            }
        }

        public Point PointToScreen(Point point)
        {
            return _control.PointToScreen(point);
        }

        public bool IsDisposed
        {
            get
            {
                return _control.IsDisposed;
            }
        }

        public int Width
        {
            get { return _control.Width; }
        }

        public int Height
        {
            get { return _control.Height; }
        }

        /// <summary>
        /// Calls FindForm on each read, so the result follows the control if it is moved to another
        /// form, and is null while it sits on no form.
        /// </summary>
        public Form FindForm
        {
            get { return _control.FindForm(); }
        }

        public bool Visible
        {
            get { return _control.Visible; }
        }

        public void AddMouseEnterEventHandler(EventHandler eventHandlerMouseEnter)
        {
            _control.MouseEnter += eventHandlerMouseEnter;
        }

        /// <summary>
        /// Detaching only takes effect for a delegate equal to one added earlier, that is, with the
        /// same target and method; otherwise the event is left unchanged.
        /// </summary>
        public void RemoveMouseEnterEventHandler(EventHandler eventHandlerMouseEnter)
        {
            _control.MouseEnter -= eventHandlerMouseEnter;
        }

        public void AddMouseLeaveEventHandler(EventHandler eventHandlerMouseLeave)
        {
            _control.MouseLeave += eventHandlerMouseLeave;
        }

        public void RemoveMouseLeaveEventHandler(EventHandler eventHandlerMouseLeave)
        {
            _control.MouseLeave -= eventHandlerMouseLeave;
        }
    }
}
