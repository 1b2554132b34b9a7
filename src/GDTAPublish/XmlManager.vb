' Converts objects to and from XML text with XmlSerializer, returning success as a Boolean and
' handing the result back through a ByRef argument. Serializing uses the constructor's type, while
' deserializing uses the runtime type of the object passed in.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Friend Class XmlManager

    Private _Type As Type

    Sub New(ByVal Type As Type)
        _Type = Type
    End Sub

    Public Function deserialize(ByVal xml As String, ByRef obj As Object) As Boolean
        Dim Deserializer As XmlSerializer
        Dim mReader As StringReader

        Try
            Deserializer = New XmlSerializer(obj.GetType)
            ' Asc returns 63 for '?' and for any character the ANSI code page cannot map, so one
            ' such leading character is dropped. An empty string makes Asc throw, and the method
            ' returns False.
            If Asc(Left(xml, 1)) = 63 Then
                xml = Mid(xml, 2)
            End If
            mReader = New StringReader(xml)
            obj = Deserializer.Deserialize(mReader)
            deserialize = True
        Catch ex As Exception
            deserialize = False
        End Try

    End Function

    Friend Function serialize(ByVal obj As Object, ByRef xml As String) As Boolean
        Dim Mem As MemoryStream = New MemoryStream
        Dim W As XmlTextWriter = New XmlTextWriter(Mem, System.Text.Encoding.UTF8)

        Try
            Dim Serializer As XmlSerializer = New XmlSerializer(_Type)
            Serializer.Serialize(W, obj)
            Mem = W.BaseStream

            Dim UTF As New System.Text.UTF8Encoding
            xml = UTF.GetString(Mem.ToArray)

            If Asc(Left(xml, 1)) = 63 Then
                xml = Mid(xml, 2)
            End If

            serialize = True

        Catch ex As Exception
            serialize = False
        End Try
    End Function

End Class
