Option Explicit On
Option Strict On

''' <summary>
''' Shifts of the cash desk are GSale's cash states (SCashState) of the cashier at the machine's
''' cash desk; a shift's id is the cash state's internal reference.
''' </summary>
Public Class GShiftService
    Inherits ShiftService

    Private Shared _myInstance As GShiftService
    Public Shared ReadOnly Property MyInstance() As GShiftService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GShiftService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Private Shared Function GetShiftView(state As GSale.GSCashState) As ShiftView
        Return New ShiftView(state.InternalRef.Value, state.UserCode.Value & " " & CStr(state.PositionNumber), state.CreationDate.Value, state.AccountingDate.Value, False, False)
    End Function

    ''' <summary>
    ''' The cash states are kept in GSale, which must answer.
    ''' </summary>
    Public Overrides Function ValidateCurrentShift(login As LoginView) As Torvozo.Services.ValidationView
        If Not GGlobal.MyGSale.TestConnection(True) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The open cash state of the cashier at this cash desk; Nothing when none is open.
    ''' </summary>
    Public Overrides Function GetCurrentShift(login As LoginView) As ShiftView
        Dim desk As GData.GCashDesk = GGCashDeskService.MyInstance.CashDesk
        If Not GGlobal.MyGSale.GetCurrentSCashState(GBasic.GGBasic.GetCompanyCodeFromId(login.UserId), GBasic.GGBasic.GetCodeFromId(login.UserId), desk.CashDeskModel_Code, desk.Code) Then
            Return Nothing
        End If
        Return GetShiftView(GGlobal.MyGSale.SCashState)
    End Function

    ''' <summary>
    ''' A new cash state, current, for the cashier at this cash desk.
    ''' </summary>
    Public Overrides Function CreateShift(login As LoginView) As ShiftView
        Dim desk As GData.GCashDesk = GGCashDeskService.MyInstance.CashDesk
        If Not GGlobal.MyGSale.CreateCurrentSCashState(GBasic.GGBasic.GetCompanyCodeFromId(login.UserId), GBasic.GGBasic.GetCodeFromId(login.UserId), desk.CashDeskModel_Code, desk.Code) Then
            Return Nothing
        End If
        Return GetShiftView(GGlobal.MyGSale.SCashState)
    End Function

    ''' <summary>
    ''' The shift opens when it is the cashier's current cash state.
    ''' </summary>
    Public Overrides Function OpenShift(login As LoginView, shift As ShiftView) As Torvozo.Services.ValidationView
        Dim current As ShiftView = GetCurrentShift(login)
        If current Is Nothing Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(current.Id = shift.Id)
    End Function

    ''' <summary>
    ''' The shift can be closed while it is the cashier's open cash state.
    ''' </summary>
    Public Overrides Function ValidateCloseShift(login As LoginView, shift As ShiftView) As Torvozo.Services.ValidationView
        Return OpenShift(login, shift)
    End Function

    ''' <summary>
    ''' The accounting date the shift will be closed on.
    ''' </summary>
    Public Overrides Function SetShiftAccountingDate(login As LoginView, shift As ShiftView, accountingDate As Date) As Torvozo.Services.ValidationView
        Dim validation As Torvozo.Services.ValidationView = OpenShift(login, shift)
        If Not validation.Value Then
            Return validation
        End If
        GGlobal.MyGSale.SCashState.AccountingDate.Value = accountingDate.Date
        If Not GGlobal.MyGSale.SCashState.Update() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' Stops the cash state on its accounting date: GSale hands it and its sales to the accounting
    ''' database of the company.
    ''' </summary>
    Public Overrides Function CloseShift(login As LoginView, shift As ShiftView, skipTransmission As Boolean) As Torvozo.Services.ValidationView
        Dim validation As Torvozo.Services.ValidationView = OpenShift(login, shift)
        If Not validation.Value Then
            Return validation
        End If
        If Not GGlobal.MyGSale.StopCashDesk(GGlobal.MyGSale.SCashState.AccountingDate) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        GGlobal.MyGSale.DisconnectSCashState()
        Return New Torvozo.Services.ValidationView(True)
    End Function
End Class
