''' <summary>
''' The coding of texts kept in settings files. Base64: the text's UTF-8 bytes written in Base64,
''' so that any text fits one line of an ini file; Decrypt gives the text back.
''' </summary>
Public Class GCryptor

    Public Enum ECryptorCodingType
        eBase64 = 1
    End Enum

    Private ReadOnly mCoding As ECryptorCodingType

    Public Sub New(ByVal Coding As ECryptorCodingType)
        mCoding = Coding
    End Sub

    Public Function Encrypt(ByVal Text As String) As String
        If String.IsNullOrEmpty(Text) Then Return ""
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Text))
    End Function

    Public Function Decrypt(ByVal Coded As String) As String
        If String.IsNullOrEmpty(Coded) Then Return ""
        Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Coded))
    End Function

End Class
