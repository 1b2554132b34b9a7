Imports System.Collections.Generic
Imports System.Windows.Forms

' A test that makes a second company would change what the other classes' GData reads at its start.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The export tool's start as a user meets it: its login window, then the batch list. The tool
''' starts once a process (its component initialises once), so it starts in a domain of its own.
''' </summary>
Public Class LoginTests

    ''' <summary>Starts the tool and answers its windows; gives the refusals seen and whether the batch list came.</summary>
    Public Class Driver
        Inherits MarshalByRefObject

        Public Function Run(ByVal Passwords As String()) As Integer()
            Dim Left As New Queue(Of String)(Passwords)
            Dim Refusals As Integer, BatchListShown As Integer
            Dim Ticker As New Timer With {.Interval = 300}
            AddHandler Ticker.Tick, Sub()
                                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                            If f.Name = "frmPassword" AndAlso f.Visible AndAlso Left.Count > 0 Then
                                                f.Controls.Find("txtLogin", True)(0).Text = "ADMIN"
                                                f.Controls.Find("mskPassword", True)(0).Text = Left.Dequeue()
                                                CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                            ElseIf f.Name = "frmBatchList" Then
                                                BatchListShown = 1
                                                f.Close()
                                            ElseIf f.Modal AndAlso f.Name <> "frmPassword" Then
                                                ' The box that tells why the login failed.
                                                Refusals += 1
                                                f.Close()
                                            End If
                                        Next
                                    End Sub
            Ticker.Start()
            GetType(BririRix.GDeclaration).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
            Ticker.Dispose()
            Return {Refusals, Left.Count, BatchListShown}
        End Function

        ''' <summary>The company that the tool logged the user in under.</summary>
        Public Function LoggedCompany() As String
            Return BririRix.GGlobal.GGEXPI.Cashier.CompanyCode.Value
        End Function
    End Class

    ''' <summary>
    ''' A wrong password shows why the login failed and the login window comes back; the right one
    ''' opens the batch list.
    ''' </summary>
    <Fact>
    Public Sub AWrongPasswordIsRefusedAndAskedAgainAndTheRightOneOpensTheBatchList()
        Dim Domain As AppDomain = AppDomain.CreateDomain("BririRix", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            Dim Start As Driver = CType(Domain.CreateInstanceAndUnwrap(GetType(Driver).Assembly.FullName, GetType(Driver).FullName), Driver)
            Assert.Equal({1, 0, 1}, Start.Run({"wrong", "<ADMIN_PASSWORD>"}))
        Finally
            AppDomain.Unload(Domain)
        End Try
    End Sub

    ''' <summary>
    ''' With a second company, made as GuiData's new-company window makes it, GData names no company:
    ''' the login is that of the company that [Param] CompanyCode of BririRix.ini names. (The
    ''' company's GAccount database is made by db/setup, which ./run runs, so the batch list that
    ''' follows is refused here with its message.)
    ''' </summary>
    <Fact>
    Public Sub WithTwoCompaniesTheLoginIsThatOfTheCompanyTheSettingsName()
        Dim GD As GData.GGData = BririRix.UpgradeSupport.GDataGDGlobal_definst.GD
        Assert.True(GD.Init())
        Dim Company As New GData.GCompany
        Company.Code.Value = "902"
        Company.Name.Value = "Second company"
        Dim Ini As String = IO.Path.Combine(Environment.GetEnvironmentVariable("G7PATH"), "Ini", "BririRix.ini")
        Dim Settings As String = IO.File.ReadAllText(Ini)
        Dim Domain As AppDomain = AppDomain.CreateDomain("BririRix", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            GD.BeginTransaction()
            Dim Made As Boolean = Company.AddNew(False) AndAlso Company.Init(False)
            GD.EndTransaction(Made)
            Assert.True(Made, GD.Error.ToString())
            IO.File.AppendAllText(Ini, "[Param]" & vbLf & "CompanyCode=902" & vbLf)

            Dim Start As Driver = CType(Domain.CreateInstanceAndUnwrap(GetType(Driver).Assembly.FullName, GetType(Driver).FullName), Driver)
            Assert.Equal(0, Start.Run({"<ADMIN_PASSWORD>"})(1))
            Assert.Equal("902", Start.LoggedCompany())
        Finally
            AppDomain.Unload(Domain)
            IO.File.WriteAllText(Ini, Settings)
            ' Deleted as GuiData's company list deletes a company.
            GD.BeginTransaction()
            GSafe.GSGlobal.GSA.BeginTransaction()
            Dim Deleted As Boolean = Company.DeleteAll(Company.Code, False) AndAlso GSafe.GSGlobal.GSA.DeleteAll(Company.Code, False)
            GSafe.GSGlobal.GSA.EndTransaction(Deleted)
            GD.EndTransaction(Deleted)
        End Try
    End Sub
End Class
