''' <summary>
''' The values of a registry key. Linux has no registry: the values of the suite's key
''' (...\Software\Ixnorel, and its Installation subkey) are kept, as SelraLia.GG7 keeps the
''' installation's, in section [IXNOREL] of Ini\GBasic.ini; another key has the section of its
''' path after Software\.
''' </summary>
Public Class GRegistry

    Private mConfig As GConfig
    Private mSection As String = ""

    Public Sub Init(ByVal Root As GDeclaration.HKEY_REGISTRY, ByVal Key As String)
        mConfig = New GConfig(GBGlobal.Instance.GPath & "\Ini\GBasic.ini")
        Dim path As String = Key.Trim("\"c)
        Dim p As Integer = path.IndexOf("Software\", StringComparison.OrdinalIgnoreCase)
        If p >= 0 Then path = path.Substring(p + "Software\".Length)
        If path.EndsWith("\Installation", StringComparison.OrdinalIgnoreCase) Then path = path.Substring(0, path.Length - "\Installation".Length)
        mSection = path
    End Sub

    Public Function ReadString(ByVal Name As String, ByRef Value As String) As Boolean
        Return mConfig.ReadString(mSection, Name, "", Value)
    End Function

    Public Function Delete(ByVal Name As String) As Boolean
        Return mConfig.DeleteKey(mSection, Name)
    End Function

End Class
