''' <summary>
''' Holds a snapshot of vending machine settings. GConfigAut.GetConfigAutomat fills it through the
''' Friend fields, and the properties expose it read-only to other assemblies. Values stay fixed
''' until GetConfigAutomat runs again, except DynamicPricingMode, which reads GGlobal.bDTAMode on
''' each call, and AutoReceiveInventory, which is always False. Languages keeps slot order and skips
''' negative slots; for example, slots 0, -1, 2, -1, -1, -1 give two languages, from slots 1 and 3.
''' </summary>
Public Class GConfigAutomat
    Friend mvarStopCashDeskHour As Date
    Friend mvarChangeValidityHour As Date
    Friend mvarSendTransactionsHour As Date
    Friend mvarRestartHour As Date
    Friend mvarDisplayMode As GData.GDeclaration.EAutomatDisplayMode
    Friend mvarbReceiptRequired As Boolean
    Friend mvarStartHour As Date
    Friend mvarbDisplayTermAmount As Boolean
    Friend mvarbAutoSendOnDisk As Boolean
    Friend mvarbReload As Boolean
    Friend mvarbExtension As Boolean
    Friend mvarbPayLater As Boolean
    Friend mvarDepositMode As Boolean
    Friend mvarLanguage1 As Short
    Friend mvarLanguage2 As Short
    Friend mvarLanguage3 As Short
    Friend mvarLanguage4 As Short
    Friend mvarLanguage5 As Short
    Friend mvarLanguage6 As Short

    Public ReadOnly Property bAutoSendOnDisk() As Boolean
        Get
            bAutoSendOnDisk = mvarbAutoSendOnDisk
        End Get
    End Property

    Public ReadOnly Property bDisplayTermAmount() As Boolean
        Get
            bDisplayTermAmount = mvarbDisplayTermAmount
        End Get
    End Property

    Public ReadOnly Property bReceiptRequired() As Boolean
        Get
            bReceiptRequired = mvarbReceiptRequired
        End Get
    End Property

    Public ReadOnly Property bExtension() As Boolean
        Get
            bExtension = mvarbExtension
        End Get
    End Property

    Public ReadOnly Property bReload() As Boolean
        Get
            bReload = mvarbReload
        End Get
    End Property

    Public ReadOnly Property PayLaterEnabled() As Boolean
        Get
            PayLaterEnabled = mvarbPayLater
        End Get
    End Property

    Public ReadOnly Property ChangeValidityHour() As DateTime
        Get
            ChangeValidityHour = mvarChangeValidityHour
        End Get
    End Property

    Public ReadOnly Property Languages() As GDeclaration.ELanguageAutomat()
        Get
            Dim l As New List(Of GDeclaration.ELanguageAutomat)

            If mvarLanguage1 >= 0 Then l.Add(CType(mvarLanguage1, GDeclaration.ELanguageAutomat))
            If mvarLanguage2 >= 0 Then l.Add(CType(mvarLanguage2, GDeclaration.ELanguageAutomat))
            If mvarLanguage3 >= 0 Then l.Add(CType(mvarLanguage3, GDeclaration.ELanguageAutomat))
            If mvarLanguage4 >= 0 Then l.Add(CType(mvarLanguage4, GDeclaration.ELanguageAutomat))
            If mvarLanguage5 >= 0 Then l.Add(CType(mvarLanguage5, GDeclaration.ELanguageAutomat))
            If mvarLanguage6 >= 0 Then l.Add(CType(mvarLanguage6, GDeclaration.ELanguageAutomat))

            Return l.ToArray
        End Get
    End Property

    Public ReadOnly Property RestartHour() As Date
        Get
            RestartHour = mvarRestartHour
        End Get
    End Property

    Public ReadOnly Property SendTransactionsHour() As Date
        Get
            SendTransactionsHour = mvarSendTransactionsHour
        End Get
    End Property

    Public ReadOnly Property StartHour() As Date
        Get
            StartHour = mvarStartHour
        End Get
    End Property

    Public ReadOnly Property StopCashDeskHour() As Date
        Get
            StopCashDeskHour = mvarStopCashDeskHour
        End Get
    End Property

    Public ReadOnly Property DisplayMode() As GDeclaration.EAutDisplayMode
        Get
            Return mvarDisplayMode
        End Get
    End Property

    Public ReadOnly Property DynamicPricingMode() As Boolean
        Get
            Return GGlobal.bDTAMode
        End Get
    End Property

    Public ReadOnly Property DepositMode() As Boolean
        Get
            Return mvarDepositMode
        End Get
    End Property

    Public ReadOnly Property AutoReceiveInventory() As Boolean
        Get
            Return False
        End Get
    End Property

End Class
