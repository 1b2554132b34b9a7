Imports System.Collections.Generic
Imports System.Windows.Forms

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
End Class
