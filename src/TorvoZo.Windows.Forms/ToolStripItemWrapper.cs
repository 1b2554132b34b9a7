/*
 * Adapts a ToolStripItem to the ITouchScreenItemWrapper interface by passing its geometry, state
 * and mouse enter and leave subscriptions straight through to the wrapped item. A ToolStripItem is
 * not a Control, so Parent resolves to the ToolStrip currently hosting it, and screen coordinates
 * and the owning form are found through that host.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace TorvoZo.Windows.Forms
{
    class ToolStripItemWrapper : ITouchScreenItemWrapper
    {
        private ToolStripItem _toolStripItem;

        public ToolStripItemWrapper(ToolStripItem toolStripItem)
        {
            _toolStripItem = toolStripItem;
        }

		public override string ToString()
		{
			return _toolStripItem.ToString();
		}

        #region Properties
        public System.Drawing.Point Location
        {
            get { return _toolStripItem.Bounds.Location; }
        }

        public System.Drawing.Size Size
        {
            get { return _toolStripItem.Size; }
        }

        public Control Parent
        {
            get { return _toolStripItem.GetCurrentParent(); }
        }

        public bool Enabled
        {
            get { return _toolStripItem.Enabled; }
        }

        public bool IsDisposed
        {
            get { return _toolStripItem.IsDisposed; }
        }
        #endregion

        public Point PointToScreen(Point point)
        {
            if (_toolStripItem == null || Parent == null)
                return Point.Empty;
            // Bounds.Location is the item's offset inside its ToolStrip, so a point relative to
            // the item becomes parent-relative before the parent maps it to the screen; e.g. an
            // item at (20,0) and a point (5,5) give the parent point (25,5). Returns Point.Empty
            // when there is no item or no current parent.
            point.Offset(_toolStripItem.Bounds.Location);
            return Parent.PointToScreen(point);
        }

        public int Width { get { return _toolStripItem.Width; } }
        public int Height { get { return _toolStripItem.Height; } }

        public Form FindForm
        {
            // Null when the item currently has no parent.
            get { Control parent = Parent; return parent == null ? null : parent.FindForm(); }
        }

        public bool Visible
        {
            get { return _toolStripItem.Visible; }
        }

        public void AddMouseEnterEventHandler(EventHandler eventHandlerMouseEnter)
        {
            _toolStripItem.MouseEnter += eventHandlerMouseEnter;
        }
        public void RemoveMouseEnterEventHandler(EventHandler eventHandlerMouseEnter)
        {
            _toolStripItem.MouseEnter -= eventHandlerMouseEnter;
        }

        public void AddMouseLeaveEventHandler(EventHandler eventHandlerMouseLeave)
        {
            _toolStripItem.MouseLeave += eventHandlerMouseLeave;
        }

        public void RemoveMouseLeaveEventHandler(EventHandler eventHandlerMouseLeave)
        {
            _toolStripItem.MouseLeave -= eventHandlerMouseLeave;
        }
    }
}
