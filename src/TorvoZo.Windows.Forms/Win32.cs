using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Window messages the pads send or answer.
	/// </summary>
	public enum Messages
	{
		WM_MOUSEACTIVATE = 0x0021,
		WM_HSCROLL = 0x0114,
		WM_VSCROLL = 0x0115
	}

	/// <summary>
	/// Answers to WM_MOUSEACTIVATE.
	/// </summary>
	public enum WindowVariations
	{
		MA_ACTIVATE = 1,
		MA_NOACTIVATE = 3
	}

	public enum Win32Command : uint
	{
		WM_HSCROLL = 0x0114,
		WM_VSCROLL = 0x0115,
		OBJID_HSCROLL = 0xFFFFFFFA,
		OBJID_VSCROLL = 0xFFFFFFFB
	}

	public enum SBConstant
	{
		SB_HORZ = 0,
		SB_VERT = 1
	}

	public static class ObjectId
	{
		public const uint HorizontalScrollBar = 0xFFFFFFFA;
		public const uint VerticalScrollBar = 0xFFFFFFFB;
	}

	public static class ScrollBarType
	{
		public const int Horizontal = 0;
		public const int Vertical = 1;
	}

	public static class ScrollBarState
	{
		public const uint Invisible = 0x00008000;
	}

	public static class ScrollInfoMask
	{
		public const uint All = 0x17;
	}

	/// <summary>
	/// The user32 calls of the pads. The scroll calls are answered from the control itself (list
	/// box, tree view, scrollable panel), as Linux has no user32; keybd_event and mouse_event stay
	/// calls into user32.
	/// </summary>
	public static class User32
	{
		[Flags]
		public enum SCROLLINFOMask : uint
		{
			SIF_RANGE = 0x1,
			SIF_PAGE = 0x2,
			SIF_POS = 0x4,
			SIF_TRACKPOS = 0x10
		}

		public static class ScrollBarStates
		{
			public const uint STATE_SYSTEM_INVISIBLE = 0x00008000;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct RECT
		{
			public int Left;
			public int Top;
			public int Right;
			public int Bottom;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct SCROLLINFO
		{
			public uint cbSize;
			public uint fMask;
			public int nMin;
			public int nMax;
			public uint nPage;
			public int nPos;
			public int nTrackPos;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct SCROLLBARINFO
		{
			public uint cbSize;
			public RECT rcScrollBar;
			public int dxyLineButton;
			public int xyThumbTop;
			public int xyThumbBottom;
			public int reserved;
			[MarshalAs(UnmanagedType.ByValArray, SizeConst = 6)]
			public uint[] rgState;
		}

		private const int SB_PAGEUP = 2;
		private const int SB_PAGEDOWN = 3;

		/// <summary>
		/// Range (nMin..nMax), page and position of a bar of the control, in items for lists and
		/// trees and in pixels for scrollable controls.
		/// </summary>
		public static bool GetScrollInfo(IntPtr hwnd, int bar, ref SCROLLINFO scrollInfo)
		{
			int min, max, page, pos;
			bool visible = ReadBar(Control.FromHandle(hwnd), bar == (int)SBConstant.SB_VERT, out min, out max, out page, out pos);
			scrollInfo.nMin = min;
			scrollInfo.nMax = max;
			scrollInfo.nPage = (uint)page;
			scrollInfo.nPos = pos;
			scrollInfo.nTrackPos = pos;
			return visible;
		}

		public static bool GetScrollBarInfo(IntPtr hwnd, uint idObject, ref SCROLLBARINFO scrollBarInfo)
		{
			int min, max, page, pos;
			bool visible = ReadBar(Control.FromHandle(hwnd), idObject == ObjectId.VerticalScrollBar, out min, out max, out page, out pos);
			scrollBarInfo.rgState = new uint[6];
			scrollBarInfo.rgState[0] = visible ? 0 : ScrollBarStates.STATE_SYSTEM_INVISIBLE;
			return true;
		}

		/// <summary>
		/// WM_HSCROLL / WM_VSCROLL with SB_PAGEUP or SB_PAGEDOWN: scrolls the control by one page.
		/// </summary>
		public static IntPtr SendMessage(IntPtr hwnd, uint msg, UIntPtr wParam, IntPtr lParam)
		{
			Control control = Control.FromHandle(hwnd);
			bool vertical = msg == (uint)Messages.WM_VSCROLL;
			if (control == null || (!vertical && msg != (uint)Messages.WM_HSCROLL))
			{
				return IntPtr.Zero;
			}

			int min, max, page, pos;
			if (!ReadBar(control, vertical, out min, out max, out page, out pos))
			{
				return IntPtr.Zero;
			}
			int code = (int)wParam.ToUInt32();
			int newPos = code == SB_PAGEUP ? pos - page : code == SB_PAGEDOWN ? pos + page : pos;
			newPos = Math.Max(min, Math.Min(newPos, max - page + 1));

			if (control is ListBox)
			{
				((ListBox)control).TopIndex = newPos;
			}
			else if (control is TreeView)
			{
				TreeNode node = VisibleNodeAt(((TreeView)control).Nodes, ref newPos);
				if (node != null)
				{
					((TreeView)control).TopNode = node;
				}
			}
			else if (control is ScrollableControl)
			{
				ScrollableControl scrollable = (ScrollableControl)control;
				Point position = new Point(-scrollable.AutoScrollPosition.X, -scrollable.AutoScrollPosition.Y);
				if (vertical) position.Y = newPos; else position.X = newPos;
				scrollable.AutoScrollPosition = position;
			}
			return IntPtr.Zero;
		}

		private static bool ReadBar(Control control, bool vertical, out int min, out int max, out int page, out int pos)
		{
			min = max = page = pos = 0;
			if (control is ListBox && vertical)
			{
				ListBox listBox = (ListBox)control;
				int itemHeight = Math.Max(1, listBox.ItemHeight);
				page = Math.Max(1, listBox.ClientSize.Height / itemHeight);
				max = listBox.Items.Count - 1;
				pos = listBox.TopIndex;
				return listBox.Items.Count > page;
			}
			if (control is TreeView && vertical)
			{
				TreeView treeView = (TreeView)control;
				int count = CountVisibleNodes(treeView.Nodes);
				page = Math.Max(1, treeView.VisibleCount);
				max = count - 1;
				pos = treeView.TopNode == null ? 0 : IndexOfVisibleNode(treeView.Nodes, treeView.TopNode);
				return count > page;
			}
			if (control is ScrollableControl)
			{
				ScrollableControl scrollable = (ScrollableControl)control;
				ScrollProperties properties = vertical ? (ScrollProperties)scrollable.VerticalScroll : scrollable.HorizontalScroll;
				min = properties.Minimum;
				max = properties.Maximum;
				page = Math.Max(1, properties.LargeChange);
				pos = properties.Value;
				return properties.Visible;
			}
			return false;
		}

		private static int CountVisibleNodes(TreeNodeCollection nodes)
		{
			int count = 0;
			foreach (TreeNode node in nodes)
			{
				count += 1 + (node.IsExpanded ? CountVisibleNodes(node.Nodes) : 0);
			}
			return count;
		}

		private static int IndexOfVisibleNode(TreeNodeCollection nodes, TreeNode target)
		{
			int index = 0;
			foreach (TreeNode node in nodes)
			{
				if (node == target) return index;
				index++;
				if (node.IsExpanded)
				{
					int inner = IndexOfVisibleNode(node.Nodes, target);
					if (inner >= 0) return index + inner;
					index += CountVisibleNodes(node.Nodes);
				}
			}
			return -1;
		}

		private static TreeNode VisibleNodeAt(TreeNodeCollection nodes, ref int index)
		{
			foreach (TreeNode node in nodes)
			{
				if (index-- == 0) return node;
				if (node.IsExpanded)
				{
					TreeNode inner = VisibleNodeAt(node.Nodes, ref index);
					if (inner != null) return inner;
				}
			}
			return null;
		}

		[DllImport("user32.dll")]
		public static extern void keybd_event(byte bVk, byte bScan, uint dwFlags, IntPtr dwExtraInfo);

		[DllImport("user32.dll")]
		public static extern void mouse_event(ulong dwFlags, ulong dx, ulong dy, ulong dwData, ulong dwExtraInfo);
	}

	/// <summary>
	/// The gdi32 calls of the pads, made with System.Drawing.
	/// </summary>
	public static class Gdi32
	{
		private static readonly System.Collections.Generic.Dictionary<IntPtr, Region> _regions = new System.Collections.Generic.Dictionary<IntPtr, Region>();

		public static IntPtr CreateRoundRectRgn(int left, int top, int right, int bottom, int widthEllipse, int heightEllipse)
		{
			using (System.Drawing.Drawing2D.GraphicsPath path = new System.Drawing.Drawing2D.GraphicsPath())
			{
				path.AddArc(left, top, widthEllipse, heightEllipse, 180, 90);
				path.AddArc(right - widthEllipse, top, widthEllipse, heightEllipse, 270, 90);
				path.AddArc(right - widthEllipse, bottom - heightEllipse, widthEllipse, heightEllipse, 0, 90);
				path.AddArc(left, bottom - heightEllipse, widthEllipse, heightEllipse, 90, 90);
				path.CloseFigure();
				Region region = new Region(path);
				IntPtr handle;
				using (Bitmap bitmap = new Bitmap(1, 1))
				using (Graphics graphics = Graphics.FromImage(bitmap))
				{
					handle = region.GetHrgn(graphics);
				}
				_regions[handle] = region;
				return handle;
			}
		}

		public static bool DeleteObject(IntPtr handle)
		{
			Region region;
			if (_regions.TryGetValue(handle, out region))
			{
				_regions.Remove(handle);
				if (Type.GetType("Mono.Runtime") != null)
				{
					// Mono hands out the region itself as handle, and Region.FromHrgn takes it over.
					GC.SuppressFinalize(region);
				}
				else
				{
					region.ReleaseHrgn(handle);
					region.Dispose();
				}
			}
			return true;
		}
	}
}
