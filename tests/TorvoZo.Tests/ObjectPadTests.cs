using System;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using TorvoZo.Windows.Forms;
using Xunit;

namespace TorvoZo.Tests
{
    public class ObjectPadTests
    {
        // A list of three objects whose manager keeps the focused id and refreshes its table.
        class ListPad : ObjectPadManager
        {
            readonly DataTable _table = new DataTable();
            object _focusedId;

            public ListPad()
            {
                _table.Columns.Add("Id", typeof(int));
                _table.Columns.Add("Label", typeof(string));
                foreach (int id in new[] { 1, 2, 3 })
                    _table.Rows.Add(id, "Object " + id);
            }

            public override DataTable ObjectTable { get { return _table; } }
            public override string ObjectIdProperty { get { return "Id"; } }
            public override object FocusedId
            {
                get { return _focusedId; }
                set { _focusedId = value; OnFocusedIdChanged(EventArgs.Empty); }
            }

            public override void RefreshData()
            {
                OnObjectTableRefreshing(EventArgs.Empty);
                OnObjectTableRefreshedChanged(EventArgs.Empty);
            }
        }

        static T Find<T>(Control parent) where T : Control
        {
            foreach (Control child in parent.Controls)
            {
                T found = child as T ?? Find<T>(child);
                if (found != null) return found;
            }
            return null;
        }

        // The user picks a row, then the list is refreshed: the row keeps the focus.
        [Fact]
        public void TheFocusedRowKeepsTheFocusWhenTheListIsRefreshed()
        {
            var pad = new ListPad();
            using (var window = new Form())
            {
                var panel = new ObjectPadControl(pad, false) { Dock = DockStyle.Fill };
                window.Controls.Add(panel);
                window.Show();
                var grid = (GridView)Find<GridControl>(panel).MainView;
                grid.FocusedRowHandle = 1;
                object id = pad.FocusedId;

                pad.RefreshData();

                Assert.Equal(1, grid.FocusedRowHandle);
                Assert.Equal(id, pad.FocusedId);
            }
        }
    }
}
