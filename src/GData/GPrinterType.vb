' Copies a device-layer printer type into this data object and, after validation, stores it
' through GGlobal.MPrinting.AddNewPrinterType. PaperSource is not copied but set to 1 for every
' instance.
#If Not GW Then

Imports GBasic.GBasicString
Imports GBasic.GDeclaration
Imports GBasic
Friend Class GPrinterType
    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGPrinterType

    Public Code As Byte
    Public Label As New GBasic.GBString
    Public PaperSource As Short
    Public Speed As Integer
    Public LongWord As Short
    Public Parity As New GBasic.GBString
    Public StopBit As Short
    Public ConnectType As Byte

    ''' <summary>
    ''' Label and Parity are filled through the GBString instances already created by the field
    ''' initializers.
    ''' </summary>
    Public Sub New(ByVal devPrinterType As GDevice.GPrinterType)
        With devPrinterType
            Me.Code = .Code
            Me.Label.Value = .Label
            Me.PaperSource = 1
            Me.Speed = .Speed
            Me.LongWord = .LongWord
            Me.Parity.Value = .Parity
            Me.StopBit = .StopBit
            Me.ConnectType = .ConnectType
        End With
    End Sub

#Region "AddNew"
    ''' <summary>
    ''' Returns False without calling the store when ValidateAddNew fails.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        If ValidateAddNew() Then
            Return GGlobal.MPrinting.AddNewPrinterType(Me, GCommit)
        Else
            Return False
        End If
    End Function
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function
    Private Function Mandatory() As Boolean
        Mandatory = True
    End Function

#End Region
    Private Enum EError
        EMandatoryCode
        EMandatoryLabel
        EMandatoryPaperSource
    End Enum


End Class
#End If
