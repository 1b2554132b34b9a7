/*
 * Shows the wait cursor on a form while a using block runs, and puts back the default cursor when
 * disposed.
 */
using System;
using System.Windows.Forms;

namespace GDrvPF4USB
{
    class WaitCursor : IDisposable
    {
        private Form _form;

        public WaitCursor(Form form)
        {
            _form = form;
            form.Cursor = Cursors.WaitCursor;
        }

        public void Dispose()
        {
            _form.Cursor = Cursors.Default;
        }
    }
}
