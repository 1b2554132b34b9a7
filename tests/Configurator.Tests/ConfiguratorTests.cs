using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using GBasic;
using GInventoryService;
using Torvozo.ConfiguratorApplication;
using Torvozo.ConfiguratorServices;
using Torvozo.Services;
using TorvoZo.Design.ActionPadPanelDesigner;
using TorvoZo.Windows.Forms;
using Xunit;

namespace Configurator.Tests
{
    // The configurator's back end (009) joined to the service managers as Program.Main joins it,
    // on the databases made by db/setup (company 1 of GData).
    public partial class ConfiguratorTests : IClassFixture<ConfiguratorTests.Services>
    {
        // The services started once for all tests, as Program.Main starts them. The preference
        // service reads its owners and price categories when it is registered, so the rows it needs
        // are seeded before that and removed after the last test.
        public sealed class Services : IDisposable
        {
            internal readonly ValidationView Started;

            public Services()
            {
                Started = GGInventoryService.MyInstance.InitForSplashScreen();
                if (Started == null || Started.Value) Exec(SeedDelete.Concat(SeedInsert).ToArray());
                if (Started == null || Started.Value) Started = GGInventoryService.MyInstance.InitBeforeLogin_ForInventoryUsing();
            }

            public void Dispose() => Exec(SeedDelete);
        }

        static readonly string[] SeedDelete = { "DELETE FROM Cashier WHERE Code IN ('PREF', 'PADS')", "DELETE FROM PriceGroup WHERE Code = 'CFGPG'", "DELETE FROM Ticket WHERE Code = 'CFGDAY'", "DELETE FROM ParamTicket WHERE Ticket_Code = 'CFGDAY'",
            "DELETE FROM Profile WHERE Code IN ('PREF', 'PADS')", "DELETE FROM ProfileService WHERE Profile_Code IN ('PREF', 'PADS')" };
        static readonly string[] SeedInsert =
        {
            // A cashier whose profile may edit preferences (and not action pads), shipped services.
            "INSERT INTO Profile (CompanyCode, Code) VALUES ('1', 'PREF')",
            "INSERT INTO ProfileService (Profile_CompanyCode, Profile_Code, Service_Code) VALUES ('1', 'PREF', 'SCDIPreference'), ('1', 'PREF', 'SCDIPreferenceUpdate')",
            "INSERT INTO Cashier (CompanyCode, Code, Name, Surname, Valid, Profile_CompanyCode, Profile_Code) VALUES ('1', 'PREF', 'Anna', 'Berg', 1, '1', 'PREF')",
            // A cashier whose profile may edit action pads (shipped services).
            "INSERT INTO Profile (CompanyCode, Code) VALUES ('1', 'PADS')",
            "INSERT INTO ProfileService (Profile_CompanyCode, Profile_Code, Service_Code) VALUES ('1', 'PADS', 'SCDIActionPad'), ('1', 'PADS', 'SCDIActionPadUpdate')",
            "INSERT INTO Cashier (CompanyCode, Code, Name, Surname, Valid, Profile_CompanyCode, Profile_Code) VALUES ('1', 'PADS', 'Ben', 'Ott', 1, '1', 'PADS')",
            // A price category on sale and a product sold in it.
            "INSERT INTO PriceGroup (CompanyCode, Code, Label, Sale, Loyalty) VALUES ('1', 'CFGPG', 'Adults', 1, 0)",
            "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('1', 'CFGDAY', 1, 1, 'Day pass')",
            "INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit) VALUES ('1', '1', 'CFGPG', '1', 'CFGDAY', 1)",
        };

        readonly ValidationView Started;

        public ConfiguratorTests(Services services)
        {
            Started = services.Started;
        }

        CompanyView Company()
        {
            Assert.True(Started.Value, Started.Message);
            return Array.Find(LoginServiceManager.MyInstance.GetCompanies(), c => c.Id == "1");
        }

        // The login window's steps: the typed user translated with the company, then validated.
        static LoginView Login(CompanyView company, string userCode, out LoginValidationView validation)
        {
            UserView user = LoginServiceManager.MyInstance.GetUser(LoginServiceManager.MyInstance.TranslateUserId(company, userCode));
            validation = LoginServiceManager.MyInstance.ValidateLogin(company, user, "secret");
            return LoginServiceManager.MyInstance.CreateLogin(company, user, null);
        }

        static void Exec(params string[] queries)
        {
            var mdb = new GMDB();
            Assert.True(mdb.Init("GData"));
            foreach (var q in queries) Assert.True(mdb.ExecuteQuery(q));
            mdb.Dispose();
        }

        [Fact]
        public void LoginIsRefusedWithoutTheLockKeyAndNothingIsRegisteredAfterIt()
        {
            LoginView login = Login(Company(), "ADMIN", out LoginValidationView validation);

            // The cash desk of the machine is found by the dongle's lock key, which no machine here has.
            Assert.Equal(LoginValidationValueEnum.UserNotValid, validation.Value);
            Assert.Contains("Lock key", validation.Message);
            Assert.False(LoginServiceManager.MyInstance.FinalizeLoginProcess(login).Value);
            Assert.Empty(TopicServiceManager.MyInstance.RegisteredServices);
        }

        [Fact]
        public void TheLoginWindowShowsACashierByName()
        {
            UserView user = LoginServiceManager.MyInstance.GetUser(LoginServiceManager.MyInstance.TranslateUserId(Company(), "PREF"));

            Assert.Equal("Anna", user.StringRepresentation);
        }

        [Fact]
        public void LoginIsRefusedForACompanyThatIsNotInGData()
        {
            Company();
            var validation = LoginServiceManager.MyInstance.ValidateLogin(new CompanyView("99", "None"), new UserView("99~ADMIN", "ADMIN", "ADMIN"), "secret");

            Assert.Equal(LoginValidationValueEnum.CompanyNotValid, validation.Value);
        }

        [Fact]
        public void DataPresentationIsListedAndItsRepresentationSaved()
        {
            LoginView login = Login(Company(), "ADMIN", out _);

            // The pad lists the company's rows with its own [name] SQL through ODBC: the shipped
            // company has one presentation per data type, as the program gives a new company.
            var pad = new GObjectPadDataPresentation(login, false);
            pad.RefreshData();
            Assert.Equal(8, pad.FilteredObjectsNumber);
            object id = pad.ObjectTable.Rows.Cast<DataRow>().Single(r => Convert.ToInt32(r["DataType"]) == 0)[pad.ObjectIdProperty];

            var holder = (GDataPresentationHolder)pad.GetObject(id);
            holder.Representation = DataPresentationRepresentationEnum.CodeName;
            holder.Save();

            var stored = new GData.GDataPresentation();
            Assert.True(stored.Find("1", (GData.GDeclaration.EDataType)0));
            Assert.Equal(GData.GDeclaration.ERepresentation.ERCodeName, stored.Representation);
            holder.Representation = DataPresentationRepresentationEnum.Name;
            holder.Save();
        }

        [Fact]
        public void DataPresentationIsListedWhenItsTypeNameHasAnApostrophe()
        {
            LoginView login = Login(Company(), "ADMIN", out _);
            var messages = new GMDB();
            Assert.True(messages.Init("GMessage"));
            Assert.True(messages.ExecuteQuery("INSERT INTO Message VALUES ('GMGInventoryService', 15, 1, 'French', 'Catégories d''articles')"));

            // The installation's language is French, whose name of product categories has an apostrophe.
            string language = GBGlobal.GB.Language;
            GBGlobal.GB.Language = "French";
            try
            {
                var pad = new GObjectPadDataPresentation(login, false);
                pad.RefreshData();
                Assert.Equal("Catégories d'articles", pad.ObjectTable.Rows.Cast<DataRow>().Single(r => Convert.ToInt32(r["DataType"]) == 0)["DataTypeName"]);
            }
            finally
            {
                GBGlobal.GB.Language = language;
                Assert.True(messages.ExecuteQuery("DELETE FROM Message WHERE Catalogue = 'GMGInventoryService' AND Domain = 15 AND Code = 1 AND Language = 'French'"));
                messages.Dispose();
            }
        }

        [Fact]
        public void ActionPadIsSavedAndListed()
        {
            Exec("DELETE FROM ActionPad WHERE CompanyCode='1' AND Code='PAD'");
            LoginView login = Login(Company(), "ADMIN", out _);
            var actionPad = new GData.GActionPad();
            actionPad.CompanyCode.Value = "1";
            actionPad.Code.Value = "PAD";
            actionPad.Label.Value = "Favourites";
            actionPad.XMLDescription = "<ActionPadPanel />";

            new GActionPadHolder(actionPad, true).Save();

            var pad = new GObjectPadActionPad(login, false);
            pad.RefreshData();
            DataRow row = pad.ObjectTable.Rows.Cast<DataRow>().Single(r => (string)r["Label"] == "Favourites");
            Assert.Equal(GGBasic.FormatId(new GBString("1"), new GBString("PAD")), row[pad.ObjectIdProperty]);
        }

        [Fact]
        public void APadRenamedToATakenCodeAndSavedAgainKeepsThePadThatHasTheCode()
        {
            const string Pads = "DELETE FROM ActionPad WHERE CompanyCode='1' AND Code IN ('PADA', 'PADA0', 'PADA00', 'PADB')";
            Exec(Pads);
            Company();
            var first = new GData.GActionPad();
            first.CompanyCode.Value = "1";
            first.Code.Value = "PADA";
            first.Label.Value = "First";
            first.XMLDescription = "<ActionPadPanel />";
            new GActionPadHolder(first, true).Save();
            var second = new GData.GActionPad();
            second.CompanyCode.Value = "1";
            second.Code.Value = "PADB";
            second.Label.Value = "Second";
            second.XMLDescription = "<ActionPadPanel />";
            var holder = new GActionPadHolder(second, true);
            holder.Save();

            // The taken code gets the first free suffix; the second save keeps the pad where it is.
            holder.Code = "PADA";
            holder.Save();
            holder.Label = "Second, edited";
            holder.Save();

            Assert.Equal("PADA0", holder.Code);
            var stored = new GData.GActionPad();
            Assert.True(stored.Find("1", "PADA"));
            Assert.Equal("First", stored.Label.Value);
            Assert.True(stored.Find("1", "PADA0"));
            Assert.Equal("Second, edited", stored.Label.Value);
            Assert.False(stored.Find("1", "PADB"));
            Assert.False(stored.Find("1", "PADA00"));
            Exec(Pads);
        }

        [Fact]
        public void UserPreferenceIsSavedWithThePriceCategoryAndProductPickedFromItsLists()
        {
            LoginView login = Login(Company(), "PREF", out _);

            // The preference sheet's steps: a new user preference, its owner, price category and
            // product picked from the lists the service offers, then Preference.Save.
            PreferenceView preference = PreferenceServiceManager.MyInstance.CreateNewUserPreference(login);
            preference.OwnerId = PreferenceServiceManager.MyInstance.GetListItem(login, preference, PreferenceDataListEnum.Owner).Single(o => o.Id.EndsWith("PREF")).Id;
            preference.PriceCategoryId = PreferenceServiceManager.MyInstance.GetListItem(login, preference, PreferenceDataListEnum.PriceCategory).Single(o => o.StringRepresentation == "Adults").Id;
            preference.ProductId = PreferenceServiceManager.MyInstance.GetListItem(login, preference, PreferenceDataListEnum.Product).Single(o => o.StringRepresentation == "Day pass").Id;

            ValidationView right = PreferenceServiceManager.MyInstance.GetObjectRight(login, new ShortView(preference.Id, preference.StringRepresentation), ObjectFunctionEnum.Update);
            Assert.True(right.Value, right.Message);
            ValidationView saved = PreferenceServiceManager.MyInstance.UpdateObject(login, preference);
            Assert.True(saved.Value, saved.Message);

            Assert.Equal("Anna Berg", preference.StringRepresentation);
            string file = Directory.GetFiles(Environment.GetEnvironmentVariable("G7PATH"), "PREF.ini", SearchOption.AllDirectories).Single();
            string text = File.ReadAllText(file);
            Assert.Contains("=CFGPG", text);
            Assert.Contains("=CFGDAY1", text);
            File.Delete(file);
        }

        [Fact]
        public void CashDeskTopicShowsOnlyTheLeavesTheCashiersProfileAllows()
        {
            LoginView login = Login(Company(), "PREF", out _);

            // The configurator window builds its tree from the root topics down.
            TopicView ticketing = GTopicService.MyInstance.GetRootTopics(login).Single();
            TopicView cashDesk = GTopicService.MyInstance.GetSubTopics(login, ticketing).Single();
            TopicView leaf = GTopicService.MyInstance.GetSubTopics(login, cashDesk).Single();

            Assert.Equal(ObjectPadTypeEnum.Preference, ((ObjectPadTopicView)leaf).ObjectPadType);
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

        // The list panel that the configurator shows for a topic's pad, in its window; the user
        // picks the first row (or the given one) and presses Open, and gets the property sheet the
        // pad opens for it.
        static PropertySheetForm OpenFirstRow(ObjectPadManager pad, Form window, int row = 0)
        {
            var panel = new ObjectPadControl(pad, false) { Dock = DockStyle.Fill };
            window.Controls.Add(panel);
            window.Show();
            var grid = (GridView)Find<GridControl>(panel).MainView;
            Assert.Equal(pad.ObjectTable.Rows.Count, grid.RowCount);
            PropertySheetForm sheet = null;
            panel.FormOpened += (sender, e) => sheet = (PropertySheetForm)e.MyForm;
            grid.FocusedRowHandle = row;
            grid.SelectRow(row);
            panel.Controls.OfType<ToolStrip>().Single().Items["buttonOpen"].PerformClick();
            Assert.NotNull(sheet);
            return sheet;
        }

        [Fact]
        public void DataPresentationListOpensARowInItsPropertySheet()
        {
            var pad = new GObjectPadDataPresentation(Login(Company(), "ADMIN", out _), false);

            using (var window = new Form())
            using (PropertySheetForm sheet = OpenFirstRow(pad, window))
            {
                Assert.Equal(pad.ObjectTable.Rows[0][pad.ObjectIdProperty], Assert.Single(sheet.BoundObjects).UniqueId);
                Assert.IsType<PropertySheetDataPresentation>(sheet.PropertySheetControl);
            }
        }

        // A pad with one button, saved as the designer writes it, and its list as the cashier sees it.
        GObjectPadActionPad SeedDayPassPad(string cashier)
        {
            Exec("DELETE FROM ActionPad WHERE CompanyCode='1' AND Code='PAD'");
            var actionPad = new GData.GActionPad();
            actionPad.CompanyCode.Value = "1";
            actionPad.Code.Value = "PAD";
            actionPad.Label.Value = "Favourites";
            // A panel with one button, as the designer writes it: the event dispatcher declared in
            // the panel, the button's click bound to it in the reference section.
            actionPad.XMLDescription = "<MyXaml xmlns:def=\"Definition\" xmlns:ref=\"Reference\" xmlns:torvozo=\"TorvoZo.Windows.Forms\" xmlns=\"System.Windows.Forms\">" +
                "<torvozo:ActionPadContents def:Name=\"theContents\"><Panels><String>actionPadPanel1</String></Panels></torvozo:ActionPadContents>" +
                "<torvozo:ActionPadPanel def:Name=\"actionPadPanel1\" Size=\"450,160\"><torvozo:ActionPadEventDispatcher def:Name=\"ActionPadEventDispatcher\" />" +
                "<Controls><torvozo:ActionButton def:Name=\"actionButton1\" Location=\"0,0\" Size=\"75,23\" Text=\"Day pass\" /></Controls>" +
                "<torvozo:ActionButton ref:Name=\"actionButton1\" Click=\"{ActionPadEventDispatcher.Button_Clicked}\" /></torvozo:ActionPadPanel></MyXaml>";
            new GActionPadHolder(actionPad, true).Save();
            var pad = new GObjectPadActionPad(Login(Company(), cashier, out _), false);
            pad.RefreshData();
            return pad;
        }

        // The row of the test's pad among the shipped ones.
        static int PadRow(GObjectPadActionPad pad) =>
            pad.ObjectTable.Rows.IndexOf(pad.ObjectTable.Rows.Cast<DataRow>().Single(r => (string)r[pad.ObjectIdProperty] == GGBasic.FormatId(new GBString("1"), new GBString("PAD"))));

        [Fact]
        public void ActionPadOpensInTheDesignerWithItsButtons()
        {
            GObjectPadActionPad pad = SeedDayPassPad("PREF");

            using (var window = new Form())
            using (PropertySheetForm sheet = OpenFirstRow(pad, window, PadRow(pad)))
            {
                var designer = Find<ActionPadPanelDesignerCtrl>(sheet);
                Assert.Equal("Day pass", Assert.IsType<ActionButton>(Assert.Single(designer.CurrentPanel.Controls.Cast<Control>())).Text);
                // What the sheet saves back keeps the button.
                Assert.Contains("Text=\"Day pass\"", designer.XmlString);
            }
        }

        [Fact]
        public void APreferenceIsAddedFromItsListAndSavedWithOK()
        {
            LoginView login = Login(Company(), "PREF", out _);
            // The cash desk that the login finds by the lock key.
            var cashDesk = (GData.GCashDesk)typeof(GGInventoryService).GetProperty("CashDesk", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(GGInventoryService.MyInstance);
            cashDesk.CompanyCode.Value = "1";
            cashDesk.Code.Value = "CFGCD";
            var pad = new PreferenceObjectPadWindowManager(login);

            using (var window = new Form())
            {
                var panel = new ObjectPadControl(pad, false) { Dock = DockStyle.Fill };
                window.Controls.Add(panel);
                window.Show();
                // The sheet opens as a dialog: its owner is picked from its list, then OK.
                PropertySheetForm sheet = null;
                panel.FormOpening += (sender, e) =>
                {
                    sheet = (PropertySheetForm)e.MyForm;
                    sheet.Shown += (s, a) => sheet.BeginInvoke((Action)(() =>
                    {
                        var owner = Find<ComboBox>(sheet.PropertySheetControl.Controls.Find("oneToOneOwner", true).Single());
                        owner.SelectedIndex = owner.Items.Cast<object>().ToList().FindIndex(o => o.ToString() == "Anna Berg");
                        ((Button)sheet.AcceptButton).PerformClick();
                    }));
                };
                // Add, as a user preference.
                var add = (ToolStripSplitButton)panel.Controls.OfType<ToolStrip>().Single().Items["buttonAddSplit"];
                add.DropDownItems.Cast<ToolStripItem>().Single(i => ((Type)i.Tag).Name == "PreferenceUser").PerformClick();
                Assert.NotNull(sheet);
            }

            string file = Directory.GetFiles(Environment.GetEnvironmentVariable("G7PATH"), "PREF.ini", SearchOption.AllDirectories).Single();
            File.Delete(file);
        }

        [Fact]
        public void AButtonAddedInTheDesignerIsSavedWithItsName()
        {
            GObjectPadActionPad pad = SeedDayPassPad("PADS");

            using (var window = new Form())
            using (PropertySheetForm sheet = OpenFirstRow(pad, window, PadRow(pad)))
            {
                // The designer's Add button, then OK.
                var designer = Find<ActionPadPanelDesignerCtrl>(sheet);
                var toolBar = Find<ToolBar>(designer);
                var add = (ToolBarButton)typeof(ActionPadPanelDesignerCtrl).GetField("toolBarButtonAdd", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(designer);
                typeof(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(toolBar, new object[] { new ToolBarButtonClickEventArgs(add) });
                Assert.Equal(2, designer.CurrentPanel.Controls.Count);
                ((Button)sheet.Controls.Find("buttonOK", true).Single()).PerformClick();
            }

            var saved = new GData.GActionPad();
            Assert.True(saved.Find("1", "PAD"));
            Assert.Contains("<torvozo:ActionButton def:Name=\"actionButton2\"", saved.XMLDescription);
            Assert.Contains("<torvozo:ActionButton ref:Name=\"actionButton2\" Click=", saved.XMLDescription);
        }

        [Fact]
        public void ADateFilterIsKeptForAColumnThatHadNoneYet()
        {
            LoginView login = Login(Company(), "ADMIN", out _);
            var filter = new DateRangeFilterView { Id = "CFGDate", MinValue = new DateTime(2024, 1, 1), MaxValue = new DateTime(2024, 12, 31) };

            GPriceCategoryService.MyInstance.SetFilters(login, new FilterView[] { filter });

            object helper = typeof(GPriceCategoryService).GetField("_objectPadHelper", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(GPriceCategoryService.MyInstance);
            var period = ((System.Collections.Generic.Dictionary<string, GBTimePeriod>)helper.GetType().GetProperty("DateColumnFilters").GetValue(helper))["CFGDate"];
            GPriceCategoryService.MyInstance.SetFilters(login, null);
            Assert.Equal(new DateTime(2024, 1, 1), period.StartDate.Value);
            Assert.Equal(new DateTime(2024, 12, 31), period.EndDate.Value);
        }

        [Fact]
        public void DataPresentationsThatDifferKeepTheirOwnValuesWhenSavedTogether()
        {
            var pad = new GObjectPadDataPresentation(Login(Company(), "ADMIN", out _), false);
            pad.RefreshData();
            GDataPresentationHolder Holder(int type) => (GDataPresentationHolder)pad.GetObject(pad.ObjectTable.Rows.Cast<DataRow>().Single(r => Convert.ToInt32(r["DataType"]) == type)[pad.ObjectIdProperty]);
            GDataPresentationHolder saleProfiles = Holder(7);
            saleProfiles.Representation = DataPresentationRepresentationEnum.CodeName;
            saleProfiles.SortOrder = DataPresentationSortOrderEnum.Custom;
            saleProfiles.Save();

            // Sale profiles and validity categories (name, sorted by it) picked together, then OK.
            using (var sheet = new PropertySheetDataPresentation(false, null))
            {
                sheet.BindTo(new IStorableObject[] { Holder(7), Holder(2) });
                sheet.SaveBoundObjects();
            }

            var stored = new GData.GDataPresentation();
            Assert.True(stored.Find("1", (GData.GDeclaration.EDataType)7));
            saleProfiles.Representation = DataPresentationRepresentationEnum.Name;
            saleProfiles.SortOrder = DataPresentationSortOrderEnum.Representation;
            saleProfiles.Save();
            Assert.Equal(GData.GDeclaration.ERepresentation.ERCodeName, stored.Representation);
            Assert.Equal(GData.GDeclaration.ESortOrder.ESOCustom, stored.SortOrder);
        }

        [Fact]
        public void ARepresentationThatDiffersIsMadeEditableForAllByItsLabel()
        {
            var pad = new GObjectPadDataPresentation(Login(Company(), "ADMIN", out _), false);
            pad.RefreshData();
            GDataPresentationHolder Holder(int type) => (GDataPresentationHolder)pad.GetObject(pad.ObjectTable.Rows.Cast<DataRow>().Single(r => Convert.ToInt32(r["DataType"]) == type)[pad.ObjectIdProperty]);
            GDataPresentationHolder saleProfiles = Holder(7);
            saleProfiles.Representation = DataPresentationRepresentationEnum.CodeName;
            saleProfiles.Save();

            // Two presentations picked, the representation's label clicked, then OK.
            using (var sheet = new PropertySheetDataPresentation(false, null))
            {
                sheet.BindTo(new IStorableObject[] { Holder(7), Holder(2) });
                var label = (MassEditionLabel)sheet.Controls.Find("MassLabel_representation", true).Single();
                typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(label, new object[] { EventArgs.Empty });
                sheet.SaveBoundObjects();
            }

            var stored = new GData.GDataPresentation();
            Assert.True(stored.Find("1", (GData.GDeclaration.EDataType)7));
            saleProfiles.Representation = DataPresentationRepresentationEnum.Name;
            saleProfiles.Save();
            Assert.Equal(GData.GDeclaration.ERepresentation.ERName, stored.Representation);
        }
    }
}
