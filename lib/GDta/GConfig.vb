''' <summary>
''' The partner booking settings of a company (table Config): its access control, the warnings a
''' publication may raise, and the languages, chip types and manufacturers its catalogue offers.
''' </summary>
Public Class GConfig

    Public CompanyCode As New GBString
    Public ACType As GDeclaration.EControlType = GDeclaration.EControlType.ENone
    Public PublishWarning As GDeclaration.EPublishWarning
    Public SupportedLanguages As New List(Of GSupportedLanguage)
    Public SupportedChipTypes As New List(Of GSupportedChipType)
    Public SupportedManufacturers As New List(Of GSupportedManufacturer)
    ' What the sale integration (008 GdtaSale) posts with: the payment types (code and company) of
    ' B2C sales and of CRM orders, the sale more-info that takes the payment transaction, the
    ' payment types of the order attributes PIT_CASH, PIT_CREDITCARD and of two more payments
    ' (with the more-info of their attribute), and the time of day a sales day ends.
    Public B2CPaymentTypeCode As New GBString
    Public B2CPaymentTypeCompanyCode As New GBString
    Public B2CPaymentMoreInfoCode As New GBString
    Public OrderPaymentTypeCode As New GBString
    Public OrderPaymentTypeCompanyCode As New GBString
    Public PITCash As New GBString
    Public PITCreditCard As New GBString
    Public AddPayment1 As New GBString
    Public AddPayment2 As New GBString
    Public AddPay1Attribute As New GBString
    Public AddPay2Attribute As New GBString
    Public SaleTimeLimit As New GBDate(Date.MinValue)
    ' The config with its access control details, as GGDta.GetAllConfigs reads it.
    Friend Persist As GDTAPersist.Config

    Public Sub New()
    End Sub

    Public Sub New(ByVal CompanyCode As String)
        Me.CompanyCode.Value = CompanyCode
    End Sub

    ''' <summary>
    ''' Reads the config of CompanyCode and its lists; False (GB.Error set) when there is none.
    ''' </summary>
    Public Function Find() As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.MDB, "SELECT ACType, PublishWarning FROM Config WHERE CompanyCode=?", rs, CompanyCode.Value) Then Return False
        If rs.EOF Then
            Call (New GBGlobal).GB.Error.InitWithString("DTA config not found", GBasic.GDeclaration.EErrorLevel.ELError, "GConfig", "Find", CompanyCode.Value)
            Return False
        End If
        ACType = CType(CInt(GGDta.Col(rs, "ACType")), GDeclaration.EControlType)
        PublishWarning = CType(CInt(GGDta.Col(rs, "PublishWarning")), GDeclaration.EPublishWarning)

        If Not GGDta.Query(GGDta.MDB, "SELECT B2CPaymentTypeCode, B2CPaymentTypeCompanyCode, B2CPaymentMoreInfoCode, OrderPaymentTypeCode, OrderPaymentTypeCompanyCode, " & _
                           "PITCash, PITCreditCard, AddPayment1, AddPayment2, AddPay1Attribute, AddPay2Attribute, SaleTimeLimit FROM Config WHERE CompanyCode=?", rs, CompanyCode.Value) Then Return False
        B2CPaymentTypeCode.SQLToVB(GGDta.Col(rs, "B2CPaymentTypeCode"))
        B2CPaymentTypeCompanyCode.SQLToVB(GGDta.Col(rs, "B2CPaymentTypeCompanyCode"))
        B2CPaymentMoreInfoCode.SQLToVB(GGDta.Col(rs, "B2CPaymentMoreInfoCode"))
        OrderPaymentTypeCode.SQLToVB(GGDta.Col(rs, "OrderPaymentTypeCode"))
        OrderPaymentTypeCompanyCode.SQLToVB(GGDta.Col(rs, "OrderPaymentTypeCompanyCode"))
        PITCash.SQLToVB(GGDta.Col(rs, "PITCash"))
        PITCreditCard.SQLToVB(GGDta.Col(rs, "PITCreditCard"))
        AddPayment1.SQLToVB(GGDta.Col(rs, "AddPayment1"))
        AddPayment2.SQLToVB(GGDta.Col(rs, "AddPayment2"))
        AddPay1Attribute.SQLToVB(GGDta.Col(rs, "AddPay1Attribute"))
        AddPay2Attribute.SQLToVB(GGDta.Col(rs, "AddPay2Attribute"))
        SaleTimeLimit.SQLToVB(GGDta.Col(rs, "SaleTimeLimit"))

        SupportedLanguages.Clear()
        If Not GGDta.Query(GGDta.MDB, "SELECT LanguageCode FROM SupportedLanguage WHERE CompanyCode=? ORDER BY LanguageCode", rs, CompanyCode.Value) Then Return False
        Do While Not rs.EOF
            Dim sl As New GSupportedLanguage
            sl.LanguageCode = CType(CInt(GGDta.Col(rs, "LanguageCode")), GData.GDeclaration.EListLanguage)
            SupportedLanguages.Add(sl)
            rs.MoveNext()
        Loop

        SupportedChipTypes.Clear()
        If Not GGDta.Query(GGDta.MDB, "SELECT ChipTypeCode FROM SupportedChipType WHERE CompanyCode=? ORDER BY ChipTypeCode", rs, CompanyCode.Value) Then Return False
        Do While Not rs.EOF
            Dim ct As New GSupportedChipType
            ct.ChipTypeCode = CInt(GGDta.Col(rs, "ChipTypeCode"))
            SupportedChipTypes.Add(ct)
            rs.MoveNext()
        Loop

        SupportedManufacturers.Clear()
        If Not GGDta.Query(GGDta.MDB, "SELECT ManufacturerCode FROM SupportedManufacturer WHERE CompanyCode=? ORDER BY ManufacturerCode", rs, CompanyCode.Value) Then Return False
        Do While Not rs.EOF
            Dim sm As New GSupportedManufacturer
            sm.ManufacturerCode.SQLToVB(GGDta.Col(rs, "ManufacturerCode"))
            SupportedManufacturers.Add(sm)
            rs.MoveNext()
        Loop
        Return True
    End Function

End Class

Public Class GSupportedLanguage
    Public LanguageCode As GData.GDeclaration.EListLanguage
End Class

Public Class GSupportedChipType
    Public ChipTypeCode As Integer
End Class

Public Class GSupportedManufacturer
    Public ManufacturerCode As New GBString
End Class
