''' <summary>
''' The help file of a program (FileName) and the display of its pages.
''' </summary>
Public Class GMHelp

    Public FileName As String = ""

    ''' <summary>
    ''' Shows the page Topic of the help file over the window Handle.
    ''' </summary>
    ''' <summary>
    ''' Shows the help file at its start page over the window Handle.
    ''' </summary>
    Public Sub Display(ByVal Handle As Integer)
        Windows.Forms.Help.ShowHelp(Windows.Forms.Control.FromHandle(New IntPtr(Handle)), FileName)
    End Sub

    Public Sub DisplayTopic(ByVal Handle As Integer, ByVal Topic As String)
        Windows.Forms.Help.ShowHelp(Windows.Forms.Control.FromHandle(New IntPtr(Handle)), FileName, Windows.Forms.HelpNavigator.Topic, Topic)
    End Sub

End Class
