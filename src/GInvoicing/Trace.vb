''' <summary>
''' Static logging helper that writes to one shared SelraLia.GTrace for the GInvoicing source. Most
''' writers funnel into WriteArgs, which formats the message with String.Format and prints it as
''' "context: message". WriteArgs swallows any exception from formatting or printing, so logging
''' never throws to callers. WriteStatus keeps the given level when the status is true and switches
''' to Error otherwise. WriteDuration measures from startDate to Now: a start 1.5 seconds earlier
''' logs "Completed in 1.500s". WriteAbortedReason maps the enum to text at Warning level, and
''' values outside the enum log "Undefined reason". The separators print 80 '=' or '-' characters at
''' Info directly.
''' </summary>
Public Class Trace
    Private Shared logFile As New SelraLia.GTrace(SelraLia.TraceSourceEnum.GInvoicing)

    Public Enum AbortedReasonEnum
        NoData = 0
        CancellationNotAllowed = 1
        CashNotAllowed = 2
        FreeNotAllowed = 3
        InvalidPeriod = 4
    End Enum


    Public Shared Sub WriteDuration(ByVal context As String, level As SelraLia.TraceLevel, ByVal startDate As Date)
        Dim endDate As Date = Now
        Dim duration As TimeSpan = endDate.Subtract(startDate)
        Trace.Write(context, level, String.Format("Completed in {0:F3}s", duration.TotalSeconds))
    End Sub

    Public Shared Sub Write(ByVal context As String, level As SelraLia.TraceLevel, ByVal msg As String)
        WriteArgs(context, level, msg)
    End Sub

    Public Shared Sub WriteStatus(ByVal context As String, level As SelraLia.TraceLevel, ByVal msg As String, StatusOK As Boolean)
        If StatusOK Then
            Write(context, level, msg)
        Else
            Write(context, SelraLia.TraceLevel.Error, msg)
        End If
    End Sub

    Public Shared Sub WriteAbortedReason(ByVal context As String, ByVal reason As AbortedReasonEnum)
        Dim strReason As String = "Undefined reason"
        Select Case reason
            Case AbortedReasonEnum.CancellationNotAllowed
                strReason = "cancellation invoices are not allowed"
            Case AbortedReasonEnum.CashNotAllowed
                strReason = "cash invoices are not allowed"
            Case AbortedReasonEnum.FreeNotAllowed
                strReason = "free product invoices are not allowed"
            Case AbortedReasonEnum.InvalidPeriod
                strReason = "invalid period"
            Case AbortedReasonEnum.NoData
                strReason = "no data found"
        End Select
        WriteArgs(context, SelraLia.TraceLevel.Warning, "No invoice created ({0})", strReason)
    End Sub
    Public Shared Sub WriteSectionSeparator()
        logFile.Print(SelraLia.TraceLevel.Info, New String("="c, 80))
    End Sub
    Public Shared Sub WriteChapterSeparator()
        logFile.Print(SelraLia.TraceLevel.Info, New String("-"c, 80))
    End Sub
    Public Shared Sub WriteStart(ByVal context As String)
        WriteArgs(context, SelraLia.TraceLevel.Info, "Start")
    End Sub
    Public Shared Sub WriteEnd(ByVal context As String)
        WriteArgs(context, SelraLia.TraceLevel.Info, "End")
    End Sub
    Public Shared Sub WriteArgs(ByVal context As String, level As SelraLia.TraceLevel, ByVal format As String, ByVal ParamArray args() As Object)
        Try
            Dim s As String = String.Format(format, args)
            logFile.Print(level, "{0}: {1}", context, s)
        Catch ex As Exception
        End Try
    End Sub


End Class
