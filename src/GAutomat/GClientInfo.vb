' Gives outside callers a read-only view of a client record as plain values; only this assembly
' can create it. Gender is mapped from a one-letter code, and a null birth date becomes
' Date.MinValue.
Imports DallaBex.GDeclaration
Imports GData.GDeclaration

Public Class GClientInfo
    Private _client As DallaBex.GClient

    Friend Sub New(ByVal client As DallaBex.GClient)
        _client = client
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _client.Name.Value
        End Get
    End Property

    Public ReadOnly Property SurName() As String
        Get
            Return _client.SurName.Value
        End Get
    End Property

    Public ReadOnly Property Gender() As EGender
        Get
            ' The match is exact and case-sensitive, so lower case, empty or any other value gives
            ' Unknown.
            Select Case _client.Sex.Value
                Case "M"
                    Return EGender.Male
                Case "F"
                    Return EGender.Female
                Case Else
                    Return EGender.Unknown
            End Select
        End Get
    End Property

    Public ReadOnly Property MobileNumber() As String
        Get
            Return _client.MobilNumber.Value
        End Get
    End Property

    Public ReadOnly Property Mail() As String
        Get
            Return _client.Mail.Value
        End Get
    End Property

    Public ReadOnly Property TelephoneNumber() As String
        Get
            Return _client.TelephonNumber.Value
        End Get
    End Property

    Public ReadOnly Property BirthDate() As Date
        Get
            ' Callers must test for Date.MinValue to detect a missing birth date, since Date
            ' cannot be Nothing here.
            If _client.BirthDate.DateIsNull Then Return Date.MinValue
            Return _client.BirthDate.Value
        End Get
    End Property


End Class
