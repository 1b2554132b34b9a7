Option Explicit On
Option Strict On

''' <summary>
''' Card payments through the payment terminal of the machine's device settings (GDevice,
''' [PaymentTerminal]): the terminal plug-in is installed on its Param; a payment whose type is
''' linked to the terminal is debited there, a payment of another type needs no terminal. With the
''' setting Wait the debit is awaited, else it runs on while the cash desk checks it.
''' </summary>
Public Class GElectronicPaymentService
    Inherits ElectronicPaymentService

    Private Enum LocalizationEnum As Integer
        NoPaymentTerminal
        PaymentRefused
    End Enum

    Private Const _cLocalizationDomain As Integer = 12

    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    ' The debits under way, by electronic payment id.
    Private ReadOnly _debits As New Dictionary(Of String, System.Threading.Tasks.Task(Of TorvoZo.ElectronicPayment.TransactionResult))()

    Private Shared _myInstance As GElectronicPaymentService
    Public Shared ReadOnly Property MyInstance() As GElectronicPaymentService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GElectronicPaymentService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The terminal of the settings; Nothing when the machine has none.
    ''' </summary>
    Private Shared Function FindTerminal(ByRef pt As GDevice.GPT) As TorvoZo.ElectronicPayment.ITerminal
        If Not GGlobal.MyGDevice.Init() Then
            Return Nothing
        End If
        pt = GDevice.GPT.FindPT()
        If pt.PaymentTerminal Is Nothing Then
            Return Nothing
        End If
        Return pt.PaymentTerminal.Terminal
    End Function

    ''' <summary>
    ''' Installs the terminal on its Param, as GUIDevice's terminal test does; a machine without a
    ''' terminal sells without one.
    ''' </summary>
    Public Overrides Function InitPaymentTerminal(login As LoginView) As Torvozo.Services.ValidationView
        Dim pt As GDevice.GPT = Nothing
        Dim terminal As TorvoZo.ElectronicPayment.ITerminal = FindTerminal(pt)
        If pt Is Nothing Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        If terminal Is Nothing Then
            Return New Torvozo.Services.ValidationView(pt.PTCode = "", FindMessage(LocalizationEnum.NoPaymentTerminal))
        End If
        Dim configuration As New TorvoZo.ElectronicPayment.TerminalConfiguration()
        configuration.CommunicationChannel = pt.Param
        configuration.DeviceId = "00"
        If Not terminal.BeginInstall(configuration) Then
            Return New Torvozo.Services.ValidationView(False, FindMessage(LocalizationEnum.NoPaymentTerminal))
        End If
        terminal.EndInstall()
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' A payment type with no link to the terminal gets no answer (the payment stays, as GDevice's
    ''' debit counts it paid); device settings that can't be read fail it.
    ''' </summary>
    Public Overrides Function StartPayment(login As LoginView, shift As ShiftView, transaction As TransactionView, paymentOperation As PaymentOperationView) As ElectronicPaymentView
        Dim pt As GDevice.GPT = Nothing
        Dim terminal As TorvoZo.ElectronicPayment.ITerminal = FindTerminal(pt)
        If pt Is Nothing Then
            Return New ElectronicPaymentView(ElectronicPaymentStatusEnum.Failed, GetExceptionString())
        End If
        If terminal Is Nothing OrElse pt.FindG7PaymentType(GBasic.GGBasic.GetCodeFromId(paymentOperation.PaymentTypeId).Value) Is Nothing Then
            Return Nothing
        End If
        Dim data As New TorvoZo.ElectronicPayment.TransactionData(paymentOperation.Amount)
        If pt.wait Then
            Return GetPaymentView(terminal.Debit(data))
        End If
        Dim payment As New ElectronicPaymentView(ElectronicPaymentStatusEnum.Pending)
        payment.Id = Guid.NewGuid().ToString()
        _debits(payment.Id) = System.Threading.Tasks.Task.Run(Function() terminal.Debit(data))
        Return payment
    End Function

    Private Shared Function GetPaymentView(result As TorvoZo.ElectronicPayment.TransactionResult) As ElectronicPaymentView
        If TypeOf result Is TorvoZo.ElectronicPayment.TransactionDoneResult Then
            Return New ElectronicPaymentView(ElectronicPaymentStatusEnum.Success)
        End If
        Dim failed As TorvoZo.ElectronicPayment.TransactionFailedResult = TryCast(result, TorvoZo.ElectronicPayment.TransactionFailedResult)
        Return New ElectronicPaymentView(ElectronicPaymentStatusEnum.Failed, FindMessage(LocalizationEnum.PaymentRefused) & " " & If(failed Is Nothing, "", CStr(failed.RejectionCode)))
    End Function

    Public Overrides Function CheckPayment(login As LoginView, shift As ShiftView, transaction As TransactionView, paymentOperation As PaymentOperationView, electronicPayment As ElectronicPaymentView) As ElectronicPaymentView
        Dim debit As System.Threading.Tasks.Task(Of TorvoZo.ElectronicPayment.TransactionResult) = Nothing
        If Not _debits.TryGetValue(electronicPayment.Id, debit) OrElse Not debit.IsCompleted Then
            Return electronicPayment
        End If
        _debits.Remove(electronicPayment.Id)
        Return GetPaymentView(If(debit.IsFaulted, Nothing, debit.Result))
    End Function

    ''' <summary>
    ''' Breaks off the terminal's debit under way.
    ''' </summary>
    Public Overrides Function CancelPayment(login As LoginView, shift As ShiftView, transaction As TransactionView, electronicPayment As ElectronicPaymentView) As Torvozo.Services.ValidationView
        Dim pt As GDevice.GPT = Nothing
        Dim terminal As TorvoZo.ElectronicPayment.ITerminal = FindTerminal(pt)
        If terminal IsNot Nothing Then
            terminal.Cancel()
        End If
        If electronicPayment IsNot Nothing Then
            _debits.Remove(electronicPayment.Id)
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function
End Class
