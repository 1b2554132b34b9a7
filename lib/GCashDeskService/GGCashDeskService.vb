''' <summary>
''' The cash desk back end: at start the cash desk asks it whether data from the server (GD) must
''' be received for the login, and has it received.
''' Shell only: the back end's own work is written into these members by its author.
''' </summary>
Public NotInheritable Class GGCashDeskService

    Private Shared _myInstance As GGCashDeskService

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property MyInstance() As GGCashDeskService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GGCashDeskService()
            End If
            Return _myInstance
        End Get
    End Property

    ''' <summary>
    ''' True when data must be received from the server before the login goes on.
    ''' </summary>
    Public Function CheckReceiveGD(ByVal login As Torvozo.CashDeskServices.LoginView) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Receives the data from the server; the validation tells whether it was received and why not.
    ''' </summary>
    Public Function ReceiveGD(ByVal login As Torvozo.CashDeskServices.LoginView) As Torvozo.Services.ValidationView
        Return Nothing
    End Function

End Class
