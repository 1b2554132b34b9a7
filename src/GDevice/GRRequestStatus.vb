' Holds the outcome of a request. The constructor runs a private initializer that stamps DDate
' with the current time and starts from ERSNone, empty text and zero counts.
Imports GDeclaration
Imports GBasic
Public Class GRRequestStatus

    Public DDate As New GBDate
    Public Status As ERequestStatus
    Public StatusText As String
    Public NumberOfPrinted As Short
    Public Quantity As Short

    Private Sub Class_Initialize_Renamed()

        DDate.Value = Now
        Status = GDeclaration.ERequestStatus.ERSNone
        StatusText = ""
        NumberOfPrinted = 0
        Quantity = 0

    End Sub

    Public Sub New()

        Class_Initialize_Renamed()

    End Sub

End Class
