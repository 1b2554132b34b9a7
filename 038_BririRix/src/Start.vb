''' <summary>
''' Start of the export tool: initialises the export component, logs the user in under the company
''' of GData (as the host did before calling the component) and opens the batch list.
''' </summary>
Module Start
    Sub Main(ByVal Args As String())
        Application.EnableVisualStyles()
        Dim Login As New GUI.GPassword
        With BririRixGlobal_definst.GGEXP
            If .Init(False) AndAlso DallaBexGGCGlobal_definst.GGC.Init(False, "") AndAlso GDataGDGlobal_definst.GD.FindCompany(GDataGDGlobal_definst.GD.CompanyCode, .Company) Then
                ' A refused login shows why and asks again, until one connects or the user cancels.
                Do
                    Login.AskWithLogin(False)
                    If Login.canceled Then Exit Sub
                    If GDataGDGlobal_definst.GD.Connect(.Company.Code, New GBString(Login.Login), New GBString(Login.Password), False, .Cashier, New GData.GCashDesk) Then Exit Do
                    GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, False, "", "", Nothing)
                Loop
                ' The host's list named on the command line (NumCounterList, LineList, ...), else the batch list.
                If .ConnectDBUnderCompany() Then CallByName(BririRixGlobal_definst.GGEXP, "Show" & If(Args.Length = 0, "BatchList", Args(0)), CallType.Method)
            End If
        End With
    End Sub
End Module
