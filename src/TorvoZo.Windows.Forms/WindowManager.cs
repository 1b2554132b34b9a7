using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Holds the state of a window: cursor, size, result and the requests it raises to its form.
	/// Every setter throws ObjectDisposedException once disposed and raises PropertyChanged with
	/// the property's name.
	/// </summary>
	public class WindowManager : IWindowManager
	{
		private bool _useTouchScreenExtension;
		private Cursor _cursor = Cursors.Default;
		private Size _size = new Size(600, 400);
		private DialogResult _dialogResult;
		private Icon _titleIcon;
		private string _titleText = string.Empty;

		public WindowManager()
		{
		}

		protected WindowManager(Icon titleIcon, string titleText)
		{
			_titleIcon = titleIcon;
			_titleText = titleText;
		}

		public virtual Icon TitleIcon
		{
			get { return _titleIcon; }
			set { CheckDisposed(); _titleIcon = value; OnPropertyChanged(MethodBase.GetCurrentMethod()); }
		}

		public virtual string TitleText
		{
			get { return _titleText; }
			set { CheckDisposed(); _titleText = value; OnPropertyChanged(MethodBase.GetCurrentMethod()); }
		}

		public virtual bool UseTouchScreenExtension
		{
			get { return _useTouchScreenExtension; }
			set { CheckDisposed(); _useTouchScreenExtension = value; OnPropertyChanged(MethodBase.GetCurrentMethod()); }
		}

		public virtual Cursor Cursor
		{
			get { return _cursor; }
			set { CheckDisposed(); _cursor = value; OnPropertyChanged(MethodBase.GetCurrentMethod()); }
		}

		public virtual Size Size
		{
			get { return _size; }
			set { CheckDisposed(); _size = value; OnPropertyChanged(MethodBase.GetCurrentMethod()); }
		}

		/// <summary>
		/// Written by whoever showed the window, once it has closed.
		/// </summary>
		public virtual DialogResult DialogResult
		{
			get { return _dialogResult; }
			set { CheckDisposed(); _dialogResult = value; OnPropertyChanged(MethodBase.GetCurrentMethod()); }
		}

		public virtual event EventHandler CloseWindowRequired;

		protected virtual void OnCloseWindowRequired(EventArgs e)
		{
			CheckDisposed();
			if (CloseWindowRequired != null)
			{
				CloseWindowRequired(this, e);
			}
		}

		public virtual event StandardMessageBoxEventHandler StandardMessageBoxRequired;

		protected virtual void OnStandardMessageBoxRequired(StandardMessageBoxEventArgs e)
		{
			CheckDisposed();
			if (StandardMessageBoxRequired != null)
			{
				StandardMessageBoxRequired(this, e);
			}
		}

		public virtual event StandardMessageBoxCustomEventHandler StandardMessageBoxCustomRequired;

		protected virtual void OnStandardMessageBoxCustomRequired(StandardMessageBoxCustomEventArgs e)
		{
			CheckDisposed();
			if (StandardMessageBoxCustomRequired != null)
			{
				StandardMessageBoxCustomRequired(this, e);
			}
		}

		public virtual event SecondaryWindowEventHandler SecondaryWindowRequired;

		public virtual void OnSecondaryWindowRequired(SecondaryWindowEventArgs e)
		{
			CheckDisposed();
			if (SecondaryWindowRequired != null)
			{
				SecondaryWindowRequired(this, e);
			}
		}

		public virtual void ProcessKeyPress(KeyPressEventArgs e)
		{
			CheckDisposed();
			e.Handled = false;
		}

		public virtual event PropertyChangedEventHandler PropertyChanged;

		protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
		{
			if (PropertyChanged != null)
			{
				PropertyChanged(this, e);
			}
		}

		/// <summary>
		/// Called from a property accessor: "set_TitleText" raises "TitleText".
		/// </summary>
		protected virtual void OnPropertyChanged(MethodBase propertyMethodBase)
		{
			if (propertyMethodBase == null) return;
			OnPropertyChanged(new PropertyChangedEventArgs(propertyMethodBase.Name.Substring(4)));
		}

		protected bool Disposed { get; private set; }

		protected void CheckDisposed()
		{
			if (Disposed) throw new ObjectDisposedException(GetType().Name);
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		protected virtual void Dispose(bool disposing)
		{
			Disposed = true;
		}
	}
}
