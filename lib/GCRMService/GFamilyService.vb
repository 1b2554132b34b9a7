Option Explicit On
Option Strict On

''' <summary>
''' The families of the CRM on DallaBex's families (GFamily); the id is FormatId(company, code).
''' </summary>
Public Class GFamilyService
    Inherits Torvozo.Services.ObjectPadService

    Private Shared _myInstance As GFamilyService
    Public Shared ReadOnly Property MyInstance() As GFamilyService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GFamilyService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' A family not yet stored, with the mailing consent a new DallaBex family has.
    ''' </summary>
    Public Function CreateNewFamily(ByVal login As LoginView) As FamilyView
        Dim view As New FamilyView()
        view.MailingAllowed = New DallaBex.GFamily().Mailing.Value
        Return view
    End Function

End Class
