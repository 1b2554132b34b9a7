''' <summary>
''' Start of the export tool: initialises the export component, logs the user in under the company
''' that GData or the tool's settings name (as the host did before calling the component) and opens
''' the batch list.
''' </summary>
Module Start
    Sub Main(ByVal Args As String())
        Application.EnableVisualStyles()
        Dim Login As New GUI.GPassword
        With BririRixGlobal_definst.GGEXP
            If Not .Init(False) Then Exit Sub
            ' GData names the company while it holds one; with several, [Param] CompanyCode of
            ' BririRix.ini names it, as the kiosk's ini does (029 GInit.InitAutomat).
            Dim CompanyCode As New GBString(GDataGDGlobal_definst.GD.CompanyCode.Value)
            If GDataGDGlobal_definst.GD.NumberOfCompany > 1 Then GGlobal.Config.ReadString("Param", "CompanyCode", "", CompanyCode.Value, False)
            If Not GDataGDGlobal_definst.GD.FindCompany(CompanyCode, .Company) Then
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, False, "", "", Nothing)
                Exit Sub
            End If
            If Not DallaBexGGCGlobal_definst.GGC.Init(False, "") Then Exit Sub
            ' A refused login shows why and asks again, until one connects or the user cancels.
            Do
                Login.AskWithLogin(False)
                If Login.canceled Then Exit Sub
                If GDataGDGlobal_definst.GD.Connect(.Company.Code, New GBString(Login.Login), New GBString(Login.Password), False, .Cashier, New GData.GCashDesk) Then Exit Do
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, False, "", "", Nothing)
            Loop
            ' The host's list named on the command line (NumCounterList, LineList, ...), else the batch list.
            If .ConnectDBUnderCompany() Then
                CallByName(BririRixGlobal_definst.GGEXP, "Show" & If(Args.Length = 0, "BatchList", Args(0)), CallType.Method)
            Else
                GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error, False, "", "", Nothing)
            End If
        End With
    End Sub
End Module
