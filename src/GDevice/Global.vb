' Simple data holders for rental permissions per client, personalized client card data and serial
' port settings. The settings can be parsed from a "baud,parity,databits,stopbits" string and
' copied onto a SerialPort.
Imports SelraLia.GBasic
Imports SelraLia.GGBasic

Public Class GPermissionRental
    Public ClientCode As String
    Public RentalDivisions As GRentalDivisionCollection
End Class
Public Class GRentalDivisionCollection
    Inherits List(Of GDevice.GRRental)
End Class

Public Class GPersoClient
    Public ClientCode As String
    Public CardType As Short
    Public ContractCode As String
    Public EndValidityDate As Date
End Class

Public Class GSerialPortSettings
    Public BaudRate As Integer
    Public DataBits As Integer
    Public StopBits As IO.Ports.StopBits
    Public Parity As IO.Ports.Parity

    Public Sub New()

    End Sub

    ''' <summary>
    ''' "9600,N,8,1" gives BaudRate 9600, Parity None, DataBits 8 and StopBits One. Any other field
    ''' count, a non-numeric number, or a parity or stop-bits value outside the listed
    ''' case-sensitive letters throws ArgumentException.
    ''' </summary>
    Public Sub New(settings As String)
        Dim splitted = settings.Split(","c)
        If splitted.Length <> 4 Then
            Throw New ArgumentException("Invalid string")
        End If

        If Not Integer.TryParse(splitted(0), BaudRate) Then
            Throw New ArgumentException("Invalid baudrate")
        End If

        Select Case splitted(1)
            Case "N"
                Parity = IO.Ports.Parity.None
            Case "E"
                Parity = IO.Ports.Parity.Even
            Case "O"
                Parity = IO.Ports.Parity.Odd
            Case Else
                Throw New ArgumentException("Invalid parity")
        End Select

        If Not Integer.TryParse(splitted(2), DataBits) Then
            Throw New ArgumentException("Invalid data bits")
        End If

        Select Case splitted(3)
            Case "1"
                StopBits = IO.Ports.StopBits.One
            Case "2"
                StopBits = IO.Ports.StopBits.Two
            Case Else
                Throw New ArgumentException("Invalid stop bits")
        End Select
    End Sub

    ''' <summary>
    ''' Only these four port properties are set; other SerialPort settings keep their current
    ''' values.
    ''' </summary>
    Public Sub SetSettingsToSerialPort(serialPort As System.IO.Ports.SerialPort)
        serialPort.BaudRate = BaudRate
        serialPort.DataBits = DataBits
        serialPort.Parity = Parity
        serialPort.StopBits = StopBits
    End Sub
End Class
