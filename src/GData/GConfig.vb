' Carries the application's settings as public fields, each a code pair, a flag or a date, and
' reads and writes them through GMConfig. The shared Find builds an empty GConfig, lets
' GMConfig.Find work on it and returns it only when that call reports success. Update sends the
' current instance back with the caller's commit flag.
Imports GBasic.TypeBasic
Imports GSafe
Imports GDevice

Public Class GConfig
    Public MainCurrency_CompanyCode As New GBasic.GBString
    Public MainCurrency_Code As New GBasic.GBString
    Public TermPayment_CompanyCode As New GBasic.GBString
    Public TermPayment_Code As New GBasic.GBString
    Public CashPayment_CompanyCode As New GBasic.GBString
    Public CashPayment_Code As New GBasic.GBString
    Public UseControlTicketNumber As New GBasic.GBBoolean
    Public NewFontsCodingUnit As New GBasic.GBBoolean
    Public BlockingReason_CompanyCode As New GBasic.GBString
    Public BlockingReason_Code As New GBasic.GBString
    Public StartDate As New GBasic.GBDate
    Public EndDate As New GBasic.GBDate
    Public SaleProfileWithInventory As New GBasic.GBBoolean
    Public EndValidityList_CompanyCode As New GBasic.GBString
    Public EndValidityList_Code As New GBasic.GBString
    ''' <summary>
    ''' Unlike the other fields this is a plain Boolean and starts True, so it stays True unless the
    ''' lookup or a caller changes it.
    ''' </summary>
    Public FrenchFiscalRule As Boolean = True

#Region "SharedMethods"
    '==========================================================================
    'Method : Find
    'Purpose : Find the Config object in database
    'Input : Nothing
    'Return : the GConfig object found, or Nothing
    '==========================================================================
    Public Shared Function Find() As GConfig
        Dim ConfigData As New GConfig()
        If GMConfig.Find(ConfigData) Then
            Find = ConfigData
        Else
            ' Returning Nothing instead of the partly built object means callers must test the
            ' result before reading any field.
            Find = Nothing
        End If
    End Function
#End Region

#Region "LocalMethods"
    '==========================================================================
    'Method : Update
    'Purpose : Interface in between GData and GCollection 
    'Input : GCommit
    'Return : True / False
    '==========================================================================
    Public Function Update(ByVal Gcommit As Boolean) As Boolean
        ' The Boolean from GMConfig.Update is returned as is, with no checks on the fields first.
        Update = GMConfig.Update(Me, Gcommit)
    End Function
#End Region


End Class
