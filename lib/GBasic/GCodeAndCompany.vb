''' <summary>
''' The key of a row that belongs to a company: its code and the company's code.
''' </summary>
Public Class GCodeAndCompany

    Public Code As New GBString
    Public CompanyCode As New GBString
    Public Label As New GBString

    Public Sub New()
    End Sub

    Public Sub New(ByVal Code As String, ByVal CompanyCode As String)
        Me.Code.Value = Code
        Me.CompanyCode.Value = CompanyCode
    End Sub

    Public Function GetCode() As String
        Return Code.Value
    End Function

    Public Function GetCompanyCode() As String
        Return CompanyCode.Value
    End Function

    ''' <summary>
    ''' The key of the pair in a collection: company code then code.
    ''' </summary>
    Public Function GetKey() As String
        Return CompanyCode.Value & Code.Value
    End Function

    Public Function Duplicate() As GCodeAndCompany
        Dim copy As New GCodeAndCompany(Code.Value, CompanyCode.Value)
        copy.Label.Value = Label.Value
        Return copy
    End Function

    Public Overrides Function ToString() As String
        Return GetKey()
    End Function

End Class

''' <summary>
''' The key of a ticket: company, code and the unit (usage) it is sold in.
''' </summary>
Public Class GTicketCodeUsage

    Public CompanyCode As New GBString
    Public Code As New GBString
    Public MinUnit As Short
    Public Label As New GBString

    Public Sub New()
    End Sub

    Public Sub New(ByVal CompanyCode As String, ByVal Code As String, ByVal MinUnit As Short)
        Me.CompanyCode.Value = CompanyCode
        Me.Code.Value = Code
        Me.MinUnit = MinUnit
    End Sub

    Public Function GetKey() As String
        Return CompanyCode.Value & Code.Value & MinUnit.ToString("00")
    End Function

    Public Overrides Function ToString() As String
        Return GetKey()
    End Function

End Class
