' Tests a payment terminal by installing the terminal held in a GDevice.GPT configuration, running
' one debit and turning any non-success result into an exception. The constructor installs the
' driver and subscribes DoTrace, which forwards driver messages to a SelraLia trace. TestPayment
' and CancelPayment use the installed driver. Dispose unsubscribes, releases the driver and clears
' the field.
Imports TorvoZo.ElectronicPayment

''' <summary>
''' Wrapper for test of payment terminal.
''' It performs a classical debit payment and handles the results.
''' </summary>
Friend Class PaymentTerminalTest
    Implements IDisposable

    Private _paymentTerminalDriver As ITerminal
    Private _trace As SelraLia.GTrace 'trace

    ''' <summary>
    ''' BeginInstall must succeed before EndInstall runs. If it returns False or any step throws,
    ''' Dispose unhooks DoTrace and releases the driver before the exception is rethrown.
    ''' </summary>
    Sub New(ByVal ptconf As GDevice.GPT)
        Me._paymentTerminalDriver = ptconf.PaymentTerminal.Terminal
        Try
            AddHandler Me._paymentTerminalDriver.Trace, AddressOf Me.DoTrace

            Dim trc As New TerminalConfiguration
            trc.CommunicationChannel = ptconf.Param
            trc.DeviceId = "00"
            If Not Me._paymentTerminalDriver.BeginInstall(trc) Then Throw New Exception("Error PaymentTerminal.BeginInstall")
            Me._paymentTerminalDriver.EndInstall()
        Catch
            Me.Dispose()
            Throw
        End Try
    End Sub

    Private Sub DoTrace(ByVal sender As Object, ByVal e As TraceEventArgs)
        If e Is Nothing Then Exit Sub
        If String.IsNullOrEmpty(e.Message) Then Exit Sub
        ' The trace object is created only when the first non-empty message arrives.
        If Me._trace Is Nothing Then
            Me._trace = SelraLia.GTrace.GetTrace(SelraLia.TraceSourceEnum.PaymentTerminal, True)
        End If

        Dim lev As SelraLia.TraceLevel
        ' Off and Verbose both map to Verbose.
        Select Case e.Level
            Case Diagnostics.TraceLevel.Error
                lev = SelraLia.TraceLevel.Error
            Case Diagnostics.TraceLevel.Warning
                lev = SelraLia.TraceLevel.Warning
            Case Diagnostics.TraceLevel.Info
                lev = SelraLia.TraceLevel.Info
            Case Else
                lev = SelraLia.TraceLevel.Verbose
        End Select
        Me._trace.Print(lev, e.Message)
    End Sub


    Public Sub TestPayment(ByVal amount As Decimal)
        Dim transaction As New TransactionData(amount)
        Dim Sresult As TransactionResult = Me._paymentTerminalDriver.Debit(transaction)

        ' A done result returns normally. A failed result throws with the name of its rejection
        ' code: code 11 gives "CanceledByUser", and a code with no matching member, such as 5,
        ' gives "5". Any other result type also throws.
        If TypeOf Sresult Is TorvoZo.ElectronicPayment.TransactionDoneResult Then

        ElseIf TypeOf Sresult Is TorvoZo.ElectronicPayment.TransactionFailedResult Then
            Dim tfr As TorvoZo.ElectronicPayment.TransactionFailedResult = DirectCast(Sresult, TorvoZo.ElectronicPayment.TransactionFailedResult)
            ' Payment failed
            Throw New Exception(CType(tfr.RejectionCode, RejectionCodeEnum).ToString)
        Else
            Throw New Exception("Payment Failed. Unknown result type: " + Sresult.GetType.ToString)
        End If

    End Sub
    Public Enum RejectionCodeEnum
        Success
        CardBlocked = 9
        CanceledByUser = 11
        ''' <summary>
        ''' Takes the value 12, following CanceledByUser.
        ''' </summary>
        TerminalNotConnected
        PaymentNotPossible = 16
        TerminalUnknownError = 23
        InvalidAmountDue = 28
        NotImplemented = 999
    End Enum
    Public Sub CancelPayment()
        Try
            ' Any exception from Cancel is swallowed.
            Me._paymentTerminalDriver.Cancel()
        Catch
        End Try
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Later calls exit here because the field was set to Nothing.
        If Me._paymentTerminalDriver Is Nothing Then Exit Sub
        RemoveHandler Me._paymentTerminalDriver.Trace, AddressOf Me.DoTrace
        Try
            DirectCast(Me._paymentTerminalDriver, IDisposable).Dispose()
        Catch
        End Try
        Me._paymentTerminalDriver = Nothing
    End Sub

End Class
