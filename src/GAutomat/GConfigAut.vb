' Checks that the current cash desk is set up as a vending machine and copies its automat settings
' into a GConfigAutomat. Both methods read GGlobal.UI.CashDesk. GetConfigAutomat fills the Friend
' fields that GConfigAutomat then exposes as read-only properties.
Imports GData.GDeclaration

Friend Class GConfigAut
    Public UserCode As New GBasic.GBString
    Public CashDeskModelCode As New GBasic.GBString
    Public PaymentType As New GBasic.GBString
    Public CashPaymentType As New GBasic.GBString

    Public Function CheckCashDesk() As Boolean
        Dim CDesk As GData.GCashDesk

        CDesk = GGlobal.UI.CashDesk
        ' Only AutomatType 1 or 2 passes; any other value records an error carrying the desk code
        ' and returns False.
        If CDesk.AutomatType.Value <> 1 And CDesk.AutomatType.Value <> 2 Then
            GB.Error.InitWithString("CashDesk is not a Vending Machine", GBasic.GDeclaration.EErrorLevel.ELError, , , CDesk.Code.Value)
            Return False
        End If
        CDesk = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Copies values as they are, without validation; the six language codes are copied raw and
    ''' filtered later by GConfigAutomat.Languages.
    ''' </summary>
    Public Sub GetConfigAutomat(ByVal PCfg As GConfigAutomat)
        Dim CDesk As GData.GCashDesk

        CDesk = GGlobal.UI.CashDesk

        PCfg.mvarChangeValidityHour = CDesk.AutomatChangeValidityHour.Value
        PCfg.mvarStopCashDeskHour = CDesk.AutomatStopCashDeskHour.Value
        PCfg.mvarSendTransactionsHour = CDesk.AutomatSendTransactionsHour.Value
        PCfg.mvarRestartHour = CDesk.AutomatRestartHour.Value
        PCfg.mvarDisplayMode = CDesk.AutomatDisplayMode
        PCfg.mvarbReceiptRequired = CDesk.AutomatReceiptRequired.Value
        PCfg.mvarbDisplayTermAmount = CDesk.AutomatDisplayTermAmount.Value
        PCfg.mvarStartHour = CDesk.AutomatStartHour.Value
        PCfg.mvarbAutoSendOnDisk = CDesk.AutomatSendOnDisk.Value
        PCfg.mvarDepositMode = CDesk.AutomatForceDeposit.Value
        PCfg.mvarLanguage1 = CDesk.AutomatLanguage1
        PCfg.mvarLanguage2 = CDesk.AutomatLanguage2
        PCfg.mvarLanguage3 = CDesk.AutomatLanguage3
        PCfg.mvarLanguage4 = CDesk.AutomatLanguage4
        PCfg.mvarLanguage5 = CDesk.AutomatLanguage5
        PCfg.mvarLanguage6 = CDesk.AutomatLanguage6
        PCfg.mvarbReload = CDesk.AReloadEnabled.Value
        PCfg.mvarbExtension = CDesk.AExtensionEnabled.Value
        PCfg.mvarbPayLater = CDesk.APayLaterEnabled.Value

        CDesk = Nothing
    End Sub

End Class
