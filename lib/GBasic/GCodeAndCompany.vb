''' <summary>
''' The key of a row that belongs to a company: its code and the company's code.
''' </summary>
Public Class GCodeAndCompany

    Public Code As String = ""
    Public CompanyCode As String = ""
    Public Label As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal Code As String, ByVal CompanyCode As String)
        Me.Code = Code
        Me.CompanyCode = CompanyCode
    End Sub

    Public Function GetCode() As String
        Return Code
    End Function

    Public Function GetCompanyCode() As String
        Return CompanyCode
    End Function

    ''' <summary>
    ''' The key of the pair in a collection: company code then code.
    ''' </summary>
    Public Function GetKey() As String
        Return CompanyCode & Code
    End Function

    Public Function Duplicate() As GCodeAndCompany
        Dim copy As New GCodeAndCompany(Code, CompanyCode)
        copy.Label = Label
        Return copy
    End Function

    ''' <summary>
    ''' Two keys with the same code and company code are the same key.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As GCodeAndCompany = TryCast(obj, GCodeAndCompany)
        Return other IsNot Nothing AndAlso other.Code = Code AndAlso other.CompanyCode = CompanyCode
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return GetKey().GetHashCode()
    End Function

    Public Overrides Function ToString() As String
        Return GetKey()
    End Function

End Class

''' <summary>
''' The key of a ticket: company, code and the unit (usage) it is sold in.
''' </summary>
Public Class GTicketCodeUsage

    Public CompanyCode As String = ""
    Public Code As String = ""
    Public Usage As Short

    Public Sub New()
    End Sub

    Public Sub New(ByVal CompanyCode As String, ByVal Code As String, ByVal Usage As Short)
        Me.CompanyCode = CompanyCode
        Me.Code = Code
        Me.Usage = Usage
    End Sub

    ''' <summary>
    ''' From a ticket code followed by its usage: the digits (two at most) that end CodeUsage, as
    ''' Code + Right('0' + Usage, 2) and Code + Usage (GTicket.MakeItemList) write it.
    ''' </summary>
    Public Sub New(ByVal CompanyCode As String, ByVal CodeUsage As String)
        Me.CompanyCode = CompanyCode
        Dim n As Integer = 0
        While n < 2 AndAlso n < CodeUsage.Length - 1 AndAlso Char.IsDigit(CodeUsage(CodeUsage.Length - 1 - n))
            n += 1
        End While
        Code = CodeUsage.Substring(0, CodeUsage.Length - n)
        If n > 0 Then Usage = CShort(CodeUsage.Substring(CodeUsage.Length - n))
    End Sub

    Public Function GetKey() As String
        Return CompanyCode & Code & Usage.ToString("00")
    End Function

    Public Overrides Function ToString() As String
        Return GetKey()
    End Function

    ''' <summary>
    ''' Two keys of one ticket and usage are equal, as the dictionaries keyed by them need.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Return TypeOf obj Is GTicketCodeUsage AndAlso DirectCast(obj, GTicketCodeUsage).GetKey() = GetKey()
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return GetKey().GetHashCode()
    End Function

End Class
