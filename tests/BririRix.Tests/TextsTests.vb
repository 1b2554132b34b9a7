Imports System.Collections.Generic
Imports System.Windows.Forms

''' <summary>
''' The export tool's windows read their texts from its catalogue (GMBririRix); a text without a row
''' shows its key ("GMBririRix 21.4").
''' </summary>
Public Class TextsTests

    Private Const Company As String = "BT"
    Private Const ExportCode As String = "BTTEXTS"

    ''' <summary>Opens the export list as the tool opens it and, from it, an export; gives every text of the export window.</summary>
    Public Class Driver
        Inherits MarshalByRefObject

        Public Function ExportWindowTexts() As String()
            Dim Texts As New List(Of String)
            If Not BririRix.UpgradeSupport.BririRixGlobal_definst.GGEXP.Init(False) Then Return {"Init failed"}
            BririRix.GGlobal.GGEXPI.Company.Code.Value = Company
            DeleteExport()
            ' Saved as the export window saves a new export.
            Dim Export As New BririRix.GExport
            Export.CompanyCode = New GBString(Company)
            Export.Code = New GBString(ExportCode)
            Export.Label = New GBString("Texts")
            If Not Export.AddNew(True) Then Return {"AddNew failed"}
            Try
                Dim Opened As Boolean
                Dim Ticker As New Timer With {.Interval = 300}
                AddHandler Ticker.Tick, Sub()
                                            Dim Forms As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
                                            Dim Editor As Form = Forms.FirstOrDefault(Function(f) f.Name = "frmExport" AndAlso f.Visible)
                                            Dim List As Form = Forms.FirstOrDefault(Function(f) f.Name = "frmExportList" AndAlso f.Visible)
                                            If Editor IsNot Nothing Then
                                                Texts.Add(Editor.Text)
                                                Collect(Editor, Texts)
                                                Editor.Close()
                                            ElseIf List IsNot Nothing AndAlso Texts.Count > 0 Then
                                                Ticker.Stop()
                                                List.Close()
                                            ElseIf List IsNot Nothing AndAlso Not Opened Then
                                                ' The list holds this company's one export: Open opens it.
                                                Opened = True
                                                ' Clicked after this tick, so that the ticks go on while the export window is open.
                                                List.BeginInvoke(New Action(Sub() CType(List.Controls.Find("cmdOpen", True)(0), Button).PerformClick()))
                                            End If
                                        End Sub
                Ticker.Start()
                BririRix.UpgradeSupport.BririRixGlobal_definst.GGEXP.ShowExportList()
                Ticker.Dispose()
            Finally
                DeleteExport()
            End Try
            Return Texts.ToArray()
        End Function

        ''' <summary>
        ''' Starts the tool on its line list as ADMIN, as "BririRix LineList" starts, and in it a new sale line, its
        ''' Add and the column window's field button; gives every text of the field picker.
        ''' </summary>
        Public Function FieldPickerTexts() As String()
            Dim Texts As New List(Of String)
            Dim Clicked As New List(Of String)
            Dim Ticker As New Timer With {.Interval = 300}
            AddHandler Ticker.Tick, Sub()
                                        Dim Top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
                                        If Top Is Nothing Then Return
                                        ' Each window's button once (login, the list's New, the line's Add, the column's field picker), then each is closed.
                                        Dim Button As String = If(Top.Name = "frmPassword", "cmdOK", If(Top.Name = "frmLineList", "cmdNew", If(Top.Name = "frmLine", "cmdAdd", If(Top.Name = "frmColExp", "cmdSelectRefInfo", ""))))
                                        Dim Yes As Button = Top.Controls.OfType(Of Button)().FirstOrDefault(Function(c) c.Text.Replace("&", "") = "Yes")
                                        If Top.Name = "frmRefInfoList" Then
                                            Texts.Add(Top.Text)
                                            Collect(Top, Texts)
                                            Top.Close()
                                        ElseIf Button <> "" AndAlso Not Clicked.Contains(Button) Then
                                            Clicked.Add(Button)
                                            If Top.Name = "frmPassword" Then
                                                Top.Controls.Find("txtLogin", True)(0).Text = "ADMIN"
                                                Top.Controls.Find("mskPassword", True)(0).Text = "<ADMIN_PASSWORD>"
                                            End If
                                            ' A new line takes its export type first: Sale.
                                            If Top.Name = "frmLine" Then CObj(Top.Controls.Find("GcmbTypeExp", True)(0)).BoundText = CStr(BririRix.GDeclaration.EExportType.EETSale)
                                            Top.BeginInvoke(New Action(Sub() CType(Top.Controls.Find(Button, True)(0), Button).PerformClick()))
                                        ElseIf Yes IsNot Nothing Then
                                            ' Closing the new column and line unsaved: yes, leave them.
                                            Yes.PerformClick()
                                        Else
                                            If Top.Name = "frmLineList" Then Ticker.Stop()
                                            ' Closed after this tick, so that the ticks go on to answer the window's question.
                                            Top.BeginInvoke(New Action(AddressOf Top.Close))
                                        End If
                                    End Sub
            Ticker.Start()
            GetType(BririRix.GDeclaration).Assembly.EntryPoint.Invoke(Nothing, {New String() {"LineList"}})
            Ticker.Dispose()
            Return Texts.ToArray()
        End Function

        ''' <summary>Deletes this test's export, as the export list's Delete does.</summary>
        Private Shared Sub DeleteExport()
            Dim Export As New BririRix.GExport
            If Export.Find(New GBString(Company), New GBString(ExportCode)) Then Export.Delete(True)
        End Sub

        ''' <summary>The texts of the control's children: captions, labels, buttons, tabs, list items and headings.</summary>
        Private Shared Sub Collect(ByVal Parent As Control, ByVal Texts As List(Of String))
            For Each c As Control In Parent.Controls
                Texts.Add(c.Text)
                If TypeOf c Is ListBox Then Texts.AddRange(CType(c, ListBox).Items.Cast(Of Object)().Select(Function(i) i.ToString()))
                If TypeOf c Is DataGridView Then
                    For Each col As DataGridViewColumn In CType(c, DataGridView).Columns
                        Texts.Add(col.HeaderText)
                    Next
                End If
                Collect(c, Texts)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' An export opened from the export list shows words on every control: its title, frames,
    ''' labels, check box, buttons and the table exports' list headings, no catalogue key.
    ''' </summary>
    <Fact>
    Public Sub AnExportOpenedFromTheExportListShowsNoCatalogueKey()
        Dim Domain As AppDomain = AppDomain.CreateDomain("BririRixTexts", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            Dim Start As Driver = CType(Domain.CreateInstanceAndUnwrap(GetType(Driver).Assembly.FullName, GetType(Driver).FullName), Driver)
            Dim Texts As String() = Start.ExportWindowTexts()
            Assert.Contains(Texts, Function(t) t.EndsWith(" - " & ExportCode))
            Assert.Empty(Texts.Where(Function(t) t.Contains("GMBririRix ")))
        Finally
            AppDomain.Unload(Domain)
        End Try
    End Sub

    ''' <summary>
    ''' The field picker that a line's Add opens (the column window's field button) lists the fields
    ''' by name, grouped by domain ("Client - Name"), with the chosen field's comment, no catalogue key.
    ''' </summary>
    <Fact>
    Public Sub TheFieldPickerOfALineListsFieldNamesAndNoCatalogueKey()
        ' ADMIN's rights are company 1's services: Export and its Update, as the company editor grants them.
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init("GData"))
        ' Only those it lacks, which are the ones taken back.
        Dim Granted As New List(Of String)
        For Each Right As String In {"SExport", "SEUpdate"}
            Dim RS As GBasic.GMDBResultSet = Nothing, Nbr As Integer
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Service_Code FROM CompanyService WHERE Company_Code='1' AND Service_Code=?", RS, Nbr, Right))
            If Nbr = 0 Then
                Assert.True(MDB.ExecuteQuery("INSERT INTO CompanyService (Company_Code, Service_Code) VALUES ('1', ?)", Right))
                Granted.Add(Right)
            End If
        Next
        Dim Domain As AppDomain = AppDomain.CreateDomain("BririRixFields", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            Dim Start As Driver = CType(Domain.CreateInstanceAndUnwrap(GetType(Driver).Assembly.FullName, GetType(Driver).FullName), Driver)
            Dim Texts As String() = Start.FieldPickerTexts()
            Assert.Contains("Operation - Amount", Texts)
            Assert.Contains("Ticket", Texts)
            Assert.Empty(Texts.Where(Function(t) t.Contains("GMBririRix ")))
        Finally
            AppDomain.Unload(Domain)
            For Each Right As String In Granted
                MDB.ExecuteQuery("DELETE FROM CompanyService WHERE Company_Code='1' AND Service_Code=?", Right)
            Next
        End Try
    End Sub
End Class
