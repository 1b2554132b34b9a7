Imports System.IO
Imports System.Xml.Serialization

Namespace GACDTA

    ''' <summary>
    ''' The log of the remote service calls (GPath\Log\GACDTA_Services.log): sections, chapters,
    ''' texts, and requests and responses written as XML with the time the call took.
    ''' </summary>
    Public Class ServiceLogFile
        Private mLog As GBasic.GLogFile

        Private Function LogFile() As GBasic.GLogFile
            If mLog Is Nothing Then
                Dim gb As GBasic.GGBasic = New GBasic.GBGlobal().GB
                Directory.CreateDirectory(gb.GPath & "\Log")
                mLog = New GBasic.GLogFile
                mLog.Init(gb.GPath & "\Log\GACDTA_Services.log")
            End If
            Return mLog
        End Function

        Public Sub LogSection(ByVal Title As String)
            LogFile().Log("==== " & Title & " ====")
        End Sub

        Public Sub LogChapter(ByVal Title As String)
            LogFile().Log("---- " & Title)
        End Sub

        Public Sub Log(ByVal Level As SelraLia.TraceLevel, ByVal Text As String)
            LogFile().Log(Level.ToString() & ": " & Text)
        End Sub

        ''' <summary>A request or response as XML (Nothing is written as such).</summary>
        Public Sub Log(ByVal Level As SelraLia.TraceLevel, ByVal Message As Object)
            If Message Is Nothing OrElse TypeOf Message Is String Then
                Log(Level, CStr(Message))
                Return
            End If
            Using w As New StringWriter
                Try
                    Dim s As New XmlSerializer(Message.GetType())
                    s.Serialize(w, Message)
                Catch ex As Exception
                    w.Write(Message.GetType().FullName & " (" & ex.Message & ")")
                End Try
                LogFile().Log(Level.ToString() & ": " & w.ToString())
            End Using
        End Sub

        ''' <summary>A response and the time since the call started.</summary>
        Public Sub Log(ByVal Level As SelraLia.TraceLevel, ByVal Message As Object, ByVal StartTime As Date)
            Log(Level, Message)
            LogFile().Log(Level.ToString() & ": duration " & CLng((Now - StartTime).TotalMilliseconds) & " ms")
        End Sub
    End Class

End Namespace
