''' <summary>
''' A right (Service): its code, its label and its flag, 32 hexadecimal digits that place it in the
''' tree of rights. A child's flag contains its parent's bits.
''' </summary>
Public Class GService

    Public Code As New GBString
    Public Label As New GBString
    Public Flag As New GBString

    ''' <summary>
    ''' Digits set in the last two places make a mnemo; a flag with one digit set is a department
    ''' (80000000..., 08000000..., 00000400...); more digits set make a service.
    ''' </summary>
    Public ReadOnly Property Level() As GDeclaration.EGSServiceLevel
        Get
            Dim f As String = Flag.Value.Trim()
            If f.Length > 2 AndAlso f.Substring(f.Length - 2).Trim("0"c) <> "" Then
                Return GDeclaration.EGSServiceLevel.EGSService_Mnemo
            ElseIf f.Replace("0", "").Length > 1 Then
                Return GDeclaration.EGSServiceLevel.EGSService_Service
            End If
            Return GDeclaration.EGSServiceLevel.EGSService_Department
        End Get
    End Property

    Public Function AddNew() As Boolean
        Dim Query As String = "INSERT INTO Service (Code,Flag,Label) VALUES (" & Code.VBtoSQL() & "," & Flag.VBtoSQL() & "," & Label.VBtoSQL() & ")"
        Return GSGlobal.GSA.ExecuteQuery(Query)
    End Function

    ''' <summary>
    ''' Writes the flag and the label of the service of this code.
    ''' </summary>
    Public Function Update() As Boolean
        Dim Query As String = "UPDATE Service SET Flag=" & Flag.VBtoSQL() & ",Label=" & Label.VBtoSQL() & " WHERE Code" & Code.VBtoSQLEgal()
        Return GSGlobal.GSA.ExecuteQuery(Query)
    End Function

End Class
