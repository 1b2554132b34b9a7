Imports System.Windows.Forms
Imports System.Threading
Imports GBasic
Imports System.Timers

''' <summary>
''' Drives three panels: status text in panel 0, date in panel 1, time in panel 2.
''' </summary>
Public Class GStatusBar
    Delegate Sub SetPanelTextCallback(ByVal NumPanel As Int16, ByVal Text As String)

    Private StatBar As StatusBar
    ''' <summary>Panel numbers callers pass to State: the row count of a list.</summary>
    Public Enum EStatusPanelNumber
        ECount = 1
    End Enum
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread, so every panel write goes
    ''' through SetPanelText and its Invoke path.
    ''' </summary>
    Private WithEvents tmrDisplay As New Timers.Timer
    Private LastDate As Date
    '
    'Constructor
    Public Sub New(ByVal StatusBar As StatusBar)
        'Link the Status Bar, Init Status Bar.
        StatBar = StatusBar
        Init()
    End Sub

    Private Sub Init()
        Dim lngInd As Int32
        '
        'Set option for Status Bar.
        StatBar.Font = New Font("Courier New", 10)
        StatBar.ShowPanels = True
        'Add a text panel.
        For lngInd = 1 To 3
            StatBar.Panels.Add("")
        Next lngInd
        'Set Panel properties.
        With StatBar
            With .Panels(0)
                .Alignment = HorizontalAlignment.Left
                .AutoSize = StatusBarPanelAutoSize.Spring
            End With
            With .Panels(1)
                .Alignment = HorizontalAlignment.Center
                .Style = StatusBarPanelStyle.Text
                .Width = 100
            End With
            With .Panels(2)
                .Alignment = HorizontalAlignment.Center
                .Style = StatusBarPanelStyle.Text
                .Width = 60
            End With
        End With
        'Set timer property.
        With tmrDisplay
            ' The clock is polled every 2 seconds but redrawn only when the minute changes, so the
            ' time shown lags by at most about 2 seconds.
            .Interval = 2000
            .Start()
        End With
        AddHandler StatBar.Disposed, AddressOf StatBar_Disposed
        'Display initial date/time.
        DisplayDateTime()
    End Sub

    ''' <summary>
    ''' NumPanel is not used; the text always goes to panel 0.
    ''' </summary>
    Public Sub State(ByVal NumPanel As Int16, ByVal Text As String)
        SetPanelText(0, Text)
    End Sub

    Public Sub SetText(ByVal Text As String)
        SetPanelText(0, Text)
    End Sub

    Private Sub tmrDisplay_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrDisplay.Elapsed
        If LastDate.Minute <> Now.Minute Or LastDate.Hour <> Now.Hour Or LastDate.Day <> Now.Day Then
            DisplayDateTime()
        End If
    End Sub


    Private Sub SetPanelText(ByVal NumPanel As Int16, ByVal Text As String)

        'InvokeRequired required compares the thread ID of the
        'calling thread to the thread ID of the creating thread.
        'If these threads are different, it returns true.
        'Attempt to modified from a different thread 
        If StatBar.IsDisposed Then Exit Sub
        If StatBar.InvokeRequired Then

            Dim d As New SetPanelTextCallback(AddressOf SetPanelText)
            ' Invoke runs through the parent control and blocks the timer thread until the UI
            ' thread has applied the text. The status bar must have a parent.
            StatBar.Parent.Invoke(d, New Object() {NumPanel, Text})
        Else
            With StatBar.Panels(NumPanel)
                ' Text is assigned only when it differs, which avoids redrawing on every timer
                ' tick.
                If .Text <> Text Then
                    .Text = Text
                End If
            End With
        End If
    End Sub

    Private Sub StatBar_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
        tmrDisplay.Stop()
        tmrDisplay.Dispose()
    End Sub

    Private Sub DisplayDateTime()
        LastDate = Now
        SetPanelText(CShort(1), LastDate.ToShortDateString)
        SetPanelText(2, LastDate.ToShortTimeString)
    End Sub

End Class
