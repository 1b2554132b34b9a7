using System;
using System.ComponentModel.Design;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using GBasic;
using GInventoryService;
using Torvozo.ConfiguratorApplication;
using Torvozo.ConfiguratorServices;
using Torvozo.Services;
using TorvoZo.Design.ActionPadPanelDesigner;
using TorvoZo.Windows.Forms;
using Xunit;

// The configurator's services are singletons and its windows share one message loop.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Configurator.Tests
{
    // The property sheets of the action-pad designer and of the preferences, as the configurator
    // opens them from just behind the lock key (company 1 of GData, made by db/setup).
    public class SheetsTests : IClassFixture<ConfiguratorTests.Services>, IDisposable
    {
        static readonly string[] Seed =
        {
            "INSERT INTO Profile (CompanyCode, Code) VALUES ('1', 'SHT')",
            "INSERT INTO ProfileService (Profile_CompanyCode, Profile_Code, Service_Code) VALUES ('1', 'SHT', 'SCDIActionPad'), ('1', 'SHT', 'SCDIActionPadUpdate'), ('1', 'SHT', 'SCDIPreference'), ('1', 'SHT', 'SCDIPreferenceUpdate')",
            "INSERT INTO Cashier (CompanyCode, Code, Name, Surname, Valid, Profile_CompanyCode, Profile_Code) VALUES ('1', 'SHTU', 'Sam', 'Hart', 1, '1', 'SHT')",
        };
        static readonly string[] CleanUp =
        {
            "DELETE FROM Cashier WHERE Code = 'SHTU'", "DELETE FROM ProfileService WHERE Profile_Code = 'SHT'", "DELETE FROM Profile WHERE Code = 'SHT'",
            "DELETE FROM ActionPad WHERE Code = 'SHTPAD'",
        };

        readonly ValidationView _started;
        readonly string _userFile;

        // The services started as the other configurator tests start them (their rows seeded first).
        public SheetsTests(ConfiguratorTests.Services services)
        {
            Exec(CleanUp.Concat(Seed).ToArray());
            _started = services.Started;
            _userFile = Path.Combine(Environment.GetEnvironmentVariable("G7PATH"), "LocalIni", "S1", "GUISale", "1", "User", "AA.ini");
        }

        public void Dispose()
        {
            Exec(CleanUp);
            if (File.Exists(_userFile)) File.Delete(_userFile);
        }

        static void Exec(params string[] queries)
        {
            var mdb = new GMDB();
            Assert.True(mdb.Init("GData"));
            foreach (var q in queries) Assert.True(mdb.ExecuteQuery(q));
            mdb.Dispose();
        }

        LoginView Login()
        {
            Assert.True(_started.Value, _started.Message);
            CompanyView company = Array.Find(LoginServiceManager.MyInstance.GetCompanies(), c => c.Id == "1");
            UserView user = LoginServiceManager.MyInstance.GetUser(LoginServiceManager.MyInstance.TranslateUserId(company, "SHTU"));
            // Refused at the lock key, after the company and cashier are taken.
            Assert.Contains("Lock key", LoginServiceManager.MyInstance.ValidateLogin(company, user, "secret").Message);
            return LoginServiceManager.MyInstance.CreateLogin(company, user, null);
        }

        static T Find<T>(Control parent, Func<T, bool> match = null) where T : Control
        {
            foreach (Control child in parent.Controls)
            {
                T found = child as T;
                if (found != null && (match == null || match(found))) return found;
                found = Find(child, match);
                if (found != null) return found;
            }
            return null;
        }

        // The editor beside the label of that text in a sheet's table.
        static Control Editor(Control sheet, string label)
        {
            MassEditionLabel massLabel = Find<MassEditionLabel>(sheet, l => l.Text == label);
            var table = (TableLayoutPanel)massLabel.Parent;
            return table.GetControlFromPosition(1, table.GetRow(massLabel));
        }

        // The pad's row opened from its list in its sheet, which holds the designer.
        static PropertySheetForm OpenPad(GObjectPadActionPad pad, Form window)
        {
            var panel = new ObjectPadControl(pad, false) { Dock = DockStyle.Fill };
            window.Controls.Add(panel);
            window.Show();
            var grid = (DevExpress.XtraGrid.Views.Grid.GridView)Find<DevExpress.XtraGrid.GridControl>(panel).MainView;
            int row = Enumerable.Range(0, grid.RowCount).Single(r => (string)grid.GetDataRow(r)["Label"] == "Sheets");
            PropertySheetForm sheet = null;
            panel.FormOpened += (sender, e) => sheet = (PropertySheetForm)e.MyForm;
            grid.FocusedRowHandle = row;
            grid.ClearSelection();
            grid.SelectRow(row);
            panel.Controls.OfType<ToolStrip>().Single().Items["buttonOpen"].PerformClick();
            Assert.NotNull(sheet);
            return sheet;
        }

        [Fact]
        public void AButtonsTextAndActionAreSavedThroughTheDesignersSheet()
        {
            LoginView login = Login();
            var actionPad = new GData.GActionPad();
            actionPad.CompanyCode.Value = "1";
            actionPad.Code.Value = "SHTPAD";
            actionPad.Label.Value = "Sheets";
            actionPad.XMLDescription = "Empty";
            new GActionPadHolder(actionPad, true).Save();
            var pad = new GObjectPadActionPad(login, false);
            pad.RefreshData();

            using (var window = new Form())
            using (PropertySheetForm sheet = OpenPad(pad, window))
            {
                // A button added with the designer's Add, then double-clicked: its sheet opens.
                var designer = Find<ActionPadPanelDesignerCtrl>(sheet);
                var add = (ToolBarButton)typeof(ActionPadPanelDesignerCtrl).GetField("toolBarButtonAdd", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(designer);
                typeof(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Find<ToolBar>(designer), new object[] { new ToolBarButtonClickEventArgs(add) });
                var button = (ActionButton)designer.CurrentPanel.Controls.Cast<Control>().Single();
                var host = (IDesignerHost)typeof(ActionPadPanelDesignerCtrl).GetField("_designerHost", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(designer);
                ((ISelectionService)host.GetService(typeof(ISelectionService))).SetSelectedComponents(new[] { button });

                // In the button's sheet: its text typed, an action added in its dialog, then OK.
                int step = 0;
                string title = null;
                string[] headers = null;
                bool okCovered = true;
                bool adding = false;
                EventHandler idle = (s, e) =>
                {
                    Form top = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible);
                    if (top == null) return;
                    if (top.GetType().Name == "FormGAction")
                    {
                        var combo = Find<ComboBox>(top);
                        combo.SelectedIndex = combo.Items.Cast<OneToOneRelationStruct>().ToList().FindIndex(i => (ActionPadActionEnum)i.RelatedObject == ActionPadActionEnum.ActionPadSelectProductAction);
                        Find<TextBox>(top, t => t.Parent == top).Text = "1|SHTDAY|1";
                        ((Button)top.AcceptButton).PerformClick();
                    }
                    else if (top is PropertySheetForm buttonSheet && buttonSheet.PropertySheetControl is GTouchButtonControl touch)
                    {
                        if (step == 0)
                        {
                            step = 1;
                            title = buttonSheet.Text;
                            Editor(touch, "Text").Text = "Day";
                            // The action's dialog is modal: OK waits until it is closed.
                            adding = true;
                            typeof(GTouchButtonControl).GetMethod("oneToNRelationActions_AddClicked", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(touch, new object[] { touch, EventArgs.Empty });
                            adding = false;
                        }
                        else if (step == 1 && !adding)
                        {
                            step = 2;
                            // Its action list shows its own columns; its definition leaves its OK uncovered.
                            headers = Find<OneToNRelation>(touch, r => r.GetType().Name == "OneToNRelationAction").listViewSelection.Columns.Cast<ColumnHeader>().Select(c => c.Text).ToArray();
                            Control ok = buttonSheet.Controls.Find("buttonOK", true).Single(), definition = buttonSheet.Controls.Find("labelGlossaryDefinition", true).Single();
                            okCovered = definition.Bounds.IntersectsWith(buttonSheet.RectangleToClient(ok.RectangleToScreen(ok.ClientRectangle)));
                            buttonSheet.Controls.Find("buttonOK", true).OfType<Button>().Single().PerformClick();
                        }
                    }
                };
                Application.Idle += idle;
                try
                {
                    host.GetDesigner(button).DoDefaultAction();
                }
                finally
                {
                    Application.Idle -= idle;
                }
                Assert.Equal(2, step);
                Assert.Equal(new[] { "Action", "Target" }, headers);
                Assert.False(okCovered);
                // The sheet is titled with the button's name.
                Assert.Equal("actionButton1", title);
                Assert.Equal("Day", button.Text);
                sheet.Controls.Find("buttonOK", true).OfType<Button>().Single().PerformClick();
            }

            var saved = new GData.GActionPad();
            Assert.True(saved.Find("1", "SHTPAD"));
            Assert.Contains("Text=\"Day\"", saved.XMLDescription);
            Assert.Contains(";actionpadselectproductaction;", saved.XMLDescription.ToLowerInvariant());
            Assert.Contains("Value=\"1|SHTDAY|1\"", saved.XMLDescription);

            // Reopened, the button has them: its sheet reads the action back from its tag table.
            pad.RefreshData();
            using (var window = new Form())
            using (PropertySheetForm sheet = OpenPad(pad, window))
            {
                var button = (ActionButton)Find<ActionPadPanelDesignerCtrl>(sheet).CurrentPanel.Controls.Cast<Control>().Single();
                Assert.Equal("Day", button.Text);
                string key = button.UserTagTable.Keys.Cast<string>().Single();
                GAction action = GAction.GetGAction(key, button.UserTagTable[key]);
                Assert.Equal(ActionPadActionEnum.ActionPadSelectProductAction, action.ActionPadAction);
                Assert.Equal("1|SHTDAY|1", Assert.Single(action.ReferenceIds));
            }
        }

        // The action list of a button's sheet, as the sheet fills it: an action that has no text of
        // its own in the catalogue (GMGInventoryService 12 ships none) is labelled by its name.
        [Fact]
        public void AnActionWithoutATextIsListedByItsName()
        {
            Assert.True(_started.Value, _started.Message);
            var list = (OneToNRelation)Activator.CreateInstance(typeof(GAction).Assembly.GetType("GInventoryService.OneToNRelationAction"));

            list.FillListView(new[] { new GAction(0, ActionPadActionEnum.SelectB2CCustomer, null) }, null);

            Assert.Equal("0  -  SelectB2CCustomer", list.listViewSelection.Items[0].Text);
        }

        [Fact]
        public void ASavedUserPreferenceIsListed()
        {
            LoginView login = Login();
            Assert.False(File.Exists(_userFile));
            PreferenceView preference = PreferenceServiceManager.MyInstance.CreateNewUserPreference(login);
            preference.OwnerId = PreferenceServiceManager.MyInstance.GetListItem(login, preference, PreferenceDataListEnum.Owner).Single(o => o.Id.EndsWith("AA")).Id;
            Assert.True(PreferenceServiceManager.MyInstance.UpdateObject(login, preference).Value);
            Assert.True(File.Exists(_userFile));

            var pad = new PreferenceObjectPadWindowManager(login);
            pad.RefreshData();

            DataRow row = Assert.Single(pad.ObjectTable.Rows.Cast<DataRow>(), r => (string)r[pad.ObjectIdProperty] == preference.Id);
            Assert.Equal("AA", ((string)row["Name"]).Trim());
        }
    }
}
