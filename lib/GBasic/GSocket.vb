Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' A request and its answer over TCP: the text is sent in UTF-8, the sending side is shut, and
''' the answer is what the server writes until it closes.
''' </summary>
Public Class GSocket

    ''' <summary>
    ''' Sends Send to Host:Port and reads the answer into Response, each way within TimeoutMs.
    ''' False when the server can't be reached; Err and GB.Error then tell why.
    ''' </summary>
    Public Function SendAndReceive(ByVal Host As String, ByVal Port As Integer, ByVal Send As String, ByRef Response As String, ByRef Err As GError, ByVal TimeoutMs As Integer) As Boolean
        Response = ""
        Try
            Using client As New TcpClient
                client.ReceiveTimeout = TimeoutMs
                client.SendTimeout = TimeoutMs
                client.Connect(Host, Port)
                Dim stream As NetworkStream = client.GetStream()
                Dim data() As Byte = Encoding.UTF8.GetBytes(Send)
                stream.Write(data, 0, data.Length)
                client.Client.Shutdown(SocketShutdown.Send)
                Using reader As New StreamReader(stream, Encoding.UTF8)
                    Response = reader.ReadToEnd()
                End Using
            End Using
            Return True
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is IOException
            GBGlobal.Instance.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GSocket", "SendAndReceive", Host & ":" & Port, ex.Message)
            Err = GBGlobal.Instance.Error
            Return False
        End Try
    End Function

End Class
