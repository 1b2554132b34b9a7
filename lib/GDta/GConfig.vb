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
