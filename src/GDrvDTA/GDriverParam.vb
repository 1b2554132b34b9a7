' Holds one printer's driver codes and keeps six of them in a config section named "Printer" plus
' PrinterId, so PrinterId 3 maps to section "Printer3". PrinterId must be set before Load, Save or
' Delete, since each builds the section name from it. Load fills fields from that section, Save
' replaces the section, Delete removes it, and IsValid checks the fields in memory.
' UserCompanyCode and ContractorServiceURL are never read or written by these methods.
Imports GBasic
Imports GData
Imports GUI
Imports GDevice

Public Class GDriverParam
    Public PrinterId As Double
    Public UserCompanyCode As New GBasic.GBString
    Public ContractorServiceURL As New GBasic.GBString
    Public Partner_CompanyCode As New GBasic.GBString
    Public Partner_Code As New GBasic.GBString
    Public Contract_CompanyCode As New GBasic.GBString
    Public Contract_Code As New GBasic.GBString
    Public DataCarrierInfoCode As New GBasic.GBString
    Public DataCarrierInfoCompanyCode As New GBasic.GBString
    ''' <summary>
    ''' Supplied once by the constructor and shared by Load, Save and Delete.
    ''' </summary>
    Private _config As GBasic.GConfig
    Private _printerCode As Short = 0
    Public Sub New(ByVal Config As GBasic.GConfig)
        MyBase.New()
        _config = Config
    End Sub


    Public Sub Load()

        Dim section As String = "Printer" + PrinterId.ToString
        Dim value As String = ""

        ' An empty or missing entry leaves the field's current value in place, so Load only ever
        ' overwrites fields with non-empty text.
        _config.ReadString(section, "Partner_CompanyCode", "", value)
        If Not value = "" Then
            Partner_CompanyCode.Value = value
        End If
        ' Reset so that the next key's check starts from empty rather than from the previous key's
        ' text.
        value = ""
        _config.ReadString(section, "Partner_Code", "", value)
        If Not value = "" Then
            Partner_Code.Value = value
        End If
        value = ""
        _config.ReadString(section, "Contract_CompanyCode", "", value)
        If Not value = "" Then
            Contract_CompanyCode.Value = value
        End If
        value = ""
        _config.ReadString(section, "Contract_Code", "", value)
        If Not value = "" Then
            Contract_Code.Value = value
        End If
        value = ""
        _config.ReadString(section, "DataCarrierInfoCode", "", value)
        If Not value = "" Then
            DataCarrierInfoCode.Value = value
        End If
        value = ""
        _config.ReadString(section, "DataCarrierInfoCompanyCode", "", value)
        If Not value = "" Then
            DataCarrierInfoCompanyCode.Value = value
        End If
    End Sub

    Public Sub Save()
        Dim values(6) As String
        Dim paramName(6) As String
        Dim section As String = "Printer" + PrinterId.ToString

        paramName(0) = "Partner_CompanyCode"
        values(0) = Partner_CompanyCode.Value
        paramName(1) = "Partner_Code"
        values(1) = Partner_Code.Value
        paramName(2) = "Contract_CompanyCode"
        values(2) = Contract_CompanyCode.Value
        paramName(3) = "Contract_Code"
        values(3) = Contract_Code.Value
        paramName(4) = "DataCarrierInfoCode"
        values(4) = DataCarrierInfoCode.Value
        paramName(5) = "DataCarrierInfoCompanyCode"
        values(5) = DataCarrierInfoCompanyCode.Value

        ' Clearing the section first means keys not in this list do not survive; empty fields are
        ' still written as empty entries.
        _config.DeleteSection(section)
        ' The count of 6 matches the filled indexes 0 to 5.
        _config.WriteSection(section, 6, paramName, values)


    End Sub

    Public Sub Delete()
        Dim section As String = "Printer" + PrinterId.ToString
        _config.DeleteSection(section)
    End Sub
    Public Function IsValid() As Boolean
        ' Every code must be non-empty, and the URL only has to be well formed, so a relative path
        ' such as "svc/api" passes.
        Return Me.UserCompanyCode.Value <> "" And Me.Partner_CompanyCode.Value <> "" And Me.Partner_Code.Value <> "" And Me.Partner_Code.Value <> "" And Me.Contract_CompanyCode.Value <> "" And Me.Contract_Code.Value <> "" And Me.DataCarrierInfoCompanyCode.Value <> "" And Me.DataCarrierInfoCode.Value <> "" And System.Uri.IsWellFormedUriString(Me.ContractorServiceURL.Value, UriKind.RelativeOrAbsolute)
    End Function


End Class
