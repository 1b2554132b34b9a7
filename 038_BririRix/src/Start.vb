''' <summary>
''' Start of the export tool: initialises the export component, logs the user in under the company
''' of GData (as the host did before calling the component) and opens the batch list.
''' </summary>
Module Start
    Sub Main()
        Application.EnableVisualStyles()
        Dim Login As New GUI.GPassword
        With BririRixGlobal_definst.GGEXP
            If .Init(False) AndAlso DallaBexGGCGlobal_definst.GGC.Init(False, "") Then
                Login.AskWithLogin(False)
                If Not Login.canceled AndAlso GDataGDGlobal_definst.GD.FindCompany(GDataGDGlobal_definst.GD.CompanyCode, .Company) _
                    AndAlso GDataGDGlobal_definst.GD.Connect(.Company.Code, New GBString(Login.Login), New GBString(Login.Password), False, .Cashier, New GData.GCashDesk) _
                    AndAlso .ConnectDBUnderCompany() Then
                    ' The host's list named on the command line (NumCounterList, LineList, ...), else the batch list.
                    CallByName(BririRixGlobal_definst.GGEXP, "Show" & If(Command().Trim() = "", "BatchList", Command().Trim()), CallType.Method)
                End If
            End If
        End With
    End Sub
End Module
