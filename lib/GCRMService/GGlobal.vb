Option Explicit On
Option Strict On

''' <summary>
''' Holds one object per shared library, as GCashDeskService's GGlobal does. Each is created on
''' its first read.
''' </summary>
Friend Module GGlobal
    Private _myGBasic As GBasic.GBGlobal
    Public ReadOnly Property MyGBasic() As GBasic.GGBasic
        Get
            If _myGBasic Is Nothing Then
                _myGBasic = New GBasic.GBGlobal()
            End If
            Return _myGBasic.GB
        End Get
    End Property

    Private _myGData As GData.GDGlobal
    Public ReadOnly Property MyGData() As GData.GGData
        Get
            If _myGData Is Nothing Then
                _myGData = New GData.GDGlobal()
            End If
            Return _myGData.GD
        End Get
    End Property

    Private _myGGC As DallaBex.GGCGlobal
    Public ReadOnly Property MyGGC() As DallaBex.GDallaBex
        Get
            If _myGGC Is Nothing Then
                _myGGC = New DallaBex.GGCGlobal()
            End If
            Return _myGGC.GGC
        End Get
    End Property

    ''' <summary>
    ''' The text of DallaBex's last error, else GBasic's (GData reports through it).
    ''' </summary>
    Friend Function GetExceptionString() As String
        If MyGGC.Error IsNot Nothing AndAlso Not String.IsNullOrEmpty(MyGGC.Error.message.Message) Then
            Return MyGGC.Error.message.Message
        End If
        Return MyGBasic.Error.message.Message
    End Function

    ''' <summary>
    ''' The date stored for a date not known: DallaBex's views read every date up to 1900-01-01 as
    ''' none (GReplaceDateNullByNull), and its readers of clients and orders take no NULL date.
    ''' </summary>
    Friend ReadOnly UnknownDate As New Date(1900, 1, 1)

    ''' <summary>
    ''' A new code of this cash desk: its two-character code and the next counter on seven digits
    ''' (desk AB after 41 gives AB0000042), as DallaBex numbers clients, families and orders.
    ''' </summary>
    Friend Function NewCode(ByVal lastCode As Double) As String
        Return MyGGC.CashDeskCode.Value & (lastCode + 1).ToString("0000000")
    End Function

    ''' <summary>
    ''' The items of a GData info list as choice list entries: the item code is the id.
    ''' </summary>
    Friend Function GetInfoListItems(ByVal companyCode As GBasic.GBString, ByVal infoListCode As GBasic.GBString) As ShortView()
        Dim items As New List(Of GData.GInfoListItem)
        Dim result As New List(Of ShortView)
        If infoListCode.Value <> "" AndAlso MyGData.FindInfoListItems(companyCode, infoListCode, items) Then
            For Each item As GData.GInfoListItem In items
                result.Add(New ShortView(item.Code.Value.Trim(), item.Code.Value.Trim(), item.Label.Value.Trim()))
            Next
        End If
        Return result.ToArray()
    End Function

    ''' <summary>
    ''' The contract customers (B2B customers) of the company, id FormatId(company, code).
    ''' </summary>
    Friend Function GetB2BCustomers(ByVal companyCode As GBasic.GBString) As ShortView()
        Dim customers As New List(Of GData.GContractCustomer)
        Dim result As New List(Of ShortView)
        If MyGData.FindAllContractCustomer(companyCode, customers) Then
            For Each customer As GData.GContractCustomer In customers
                result.Add(New ShortView(GBasic.GGBasic.FormatId(customer.CompanyCode, customer.Code), customer.Code.Value.Trim(), customer.Name.Value.Trim()))
            Next
        End If
        Return result.ToArray()
    End Function
End Module
