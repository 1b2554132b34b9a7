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

        ''' <summary>Deletes this test's export, as the export list's Delete does.</summary>
        Private Shared Sub DeleteExport()
            Dim Export As New BririRix.GExport
            If Export.Find(New GBString(Company), New GBString(ExportCode)) Then Export.Delete(True)
        End Sub

        ''' <summary>The texts of the control's children: captions, labels, buttons, tabs, list headings.</summary>
        Private Shared Sub Collect(ByVal Parent As Control, ByVal Texts As List(Of String))
            For Each c As Control In Parent.Controls
                Texts.Add(c.Text)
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
End Class
