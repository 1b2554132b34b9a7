Imports System.Globalization

''' <summary>
''' The answer model: GHSHData holds the inquiries and counters of one answer; an inquiry holds the
''' tickets (data carriers), a ticket its permissions, a permission its properties and transactions.
''' Each level is walked with GetFirst*/GetNext*.
''' </summary>
Public Class GHSHData
    Private ReadOnly m_Inquiries As New List(Of GInquiry)
    Private ReadOnly m_Counters As New List(Of GCounter)
    Private m_Index As Integer

    Friend Sub New(ByVal Answer As XmlElement)
        For Each node As XmlElement In Answer.SelectNodes("Inquiry")
            m_Inquiries.Add(New GInquiry(node))
        Next
        For Each node As XmlElement In Answer.SelectNodes("Counter")
            m_Counters.Add(New GCounter(node))
        Next
    End Sub

    Public Function GetInquiry(ByVal InquiryType As EACHS2InquiryType) As GInquiry
        Return m_Inquiries.Find(Function(i) i.InquiryType = InquiryType)
    End Function

    Public Function GetFirstInquiry() As GInquiry
        m_Index = 0
        Return GetNextInquiry()
    End Function

    Public Function GetNextInquiry() As GInquiry
        If m_Index >= m_Inquiries.Count Then Return Nothing
        m_Index += 1
        Return m_Inquiries(m_Index - 1)
    End Function

    Public Function GetCounters() As List(Of GCounter)
        Return m_Counters
    End Function
End Class

Public Class GInquiry
    Public ReadOnly InquiryType As EACHS2InquiryType
    Private ReadOnly m_Tickets As New List(Of GTicket)
    Private m_Index As Integer

    Friend Sub New(ByVal Node As XmlElement)
        InquiryType = CType([Enum].Parse(GetType(EACHS2InquiryType), Node.GetAttribute("Type")), EACHS2InquiryType)
        For Each t As XmlElement In Node.SelectNodes("Ticket")
            m_Tickets.Add(New GTicket(t))
        Next
    End Sub

    Public Function GetFirstTicket() As GTicket
        m_Index = 0
        Return GetNextTicket()
    End Function

    Public Function GetNextTicket() As GTicket
        If m_Index >= m_Tickets.Count Then Return Nothing
        m_Index += 1
        Return m_Tickets(m_Index - 1)
    End Function
End Class

Public Class GTicket
    Public ReadOnly Coding As EACHS2Coding
    Public ReadOnly UTID As String
    Public ReadOnly IsBlocked As Boolean
    Private ReadOnly m_Permissions As New List(Of GPermission)
    Private m_Index As Integer

    Friend Sub New(ByVal Node As XmlElement)
        Coding = CType(CInt(Node.GetAttribute("Coding")), EACHS2Coding)
        UTID = Node.GetAttribute("UTID")
        IsBlocked = Node.GetAttribute("Blocked") = "1"
        For Each p As XmlElement In Node.SelectNodes("Permission")
            m_Permissions.Add(New GPermission(p))
        Next
    End Sub

    Public Function GetNumberOfPermission() As Integer
        Return m_Permissions.Count
    End Function

    Public Function GetFirstPermission() As GPermission
        m_Index = 0
        Return GetNextPermission()
    End Function

    Public Function GetNextPermission() As GPermission
        If m_Index >= m_Permissions.Count Then Return Nothing
        m_Index += 1
        Return m_Permissions(m_Index - 1)
    End Function
End Class

''' <summary>
''' One property of a permission: a type (DAYS, VALIDITY, Product, Price_Group, ...) with an id
''' or a From/To period.
''' </summary>
Public Class GTSProperty
    Public TType As String = ""
    Public Id As String = ""
    Public From As New GBasic.GBDate
    Public TTo As New GBasic.GBDate

    Public Sub New()
    End Sub

    Public Sub New(ByVal TType As String, ByVal Id As String)
        Me.TType = TType
        Me.Id = Id
    End Sub

    Friend Sub New(ByVal Node As XmlElement)
        TType = Node.GetAttribute("Type")
        Id = Node.GetAttribute("Id")
        From = ReadDate(Node, "From")
        TTo = ReadDate(Node, "To")
    End Sub

    Friend Sub Write(ByVal Parent As XmlElement)
        Dim e As XmlElement = AppendElement(Parent, "Property")
        e.SetAttribute("Type", TType)
        e.SetAttribute("Id", Id)
        WriteDate(e, "From", From)
        WriteDate(e, "To", TTo)
    End Sub
End Class

Public Class GPermission

    Public Class HS2MoreInfoProperty
        Public Code As String
        Public CompanyCode As String
        Public Value As String
    End Class

    Public UPId As String = ""
    Public IsBlocked As Boolean
    ''' <summary>True when the answer told whether the permission has been used.</summary>
    Public bKnownTicketUsage As Boolean
    Public PermissionUsed As Boolean
    Public LastDate As New GBasic.GBDate
    Public TSPropertyList As New List(Of GTSProperty)
    Private ReadOnly m_Transactions As New List(Of GTransaction)
    Private m_TransactionIndex As Integer
    Private m_PropertyIndex As Integer

    Public Sub New()
    End Sub

    Friend Sub New(ByVal Node As XmlElement)
        UPId = Node.GetAttribute("UPID")
        IsBlocked = Node.GetAttribute("Blocked") = "1"
        bKnownTicketUsage = Node.HasAttribute("Used")
        PermissionUsed = Node.GetAttribute("Used") = "1"
        LastDate = ReadDate(Node, "LastDate")
        For Each p As XmlElement In Node.SelectNodes("Property")
            TSPropertyList.Add(New GTSProperty(p))
        Next
        For Each t As XmlElement In Node.SelectNodes("Transaction")
            m_Transactions.Add(New GTransaction(t))
        Next
    End Sub

    Friend Sub Write(ByVal Parent As XmlElement)
        Dim e As XmlElement = AppendElement(Parent, "Permission")
        e.SetAttribute("UPID", UPId)
        For Each p As GTSProperty In TSPropertyList
            p.Write(e)
        Next
    End Sub

    Public Sub AddTSProperty(ByVal TSP As GTSProperty)
        TSPropertyList.Add(TSP)
    End Sub

    ''' <summary>The photo of the holder goes with the permission as a PHOTO property naming the file.</summary>
    Public Sub AddTSPropertyPhoto(ByVal UPId As String, ByVal FileName As String)
        TSPropertyList.Add(New GTSProperty("PHOTO", UPId & ":" & FileName))
    End Sub

    Public Function GetFirstTSProperty() As GTSProperty
        m_PropertyIndex = 0
        Return GetNextTSProperty()
    End Function

    Public Function GetNextTSProperty() As GTSProperty
        If m_PropertyIndex >= TSPropertyList.Count Then Return Nothing
        m_PropertyIndex += 1
        Return TSPropertyList(m_PropertyIndex - 1)
    End Function

    Public Function GetFirstTransaction() As GTransaction
        m_TransactionIndex = 0
        Return GetNextTransaction()
    End Function

    Public Function GetNextTransaction() As GTransaction
        If m_TransactionIndex >= m_Transactions.Count Then Return Nothing
        m_TransactionIndex += 1
        Return m_Transactions(m_TransactionIndex - 1)
    End Function

    Private Function FindProperty(ByVal TType As String) As GTSProperty
        Return TSPropertyList.Find(Function(p) p.TType = TType)
    End Function

    Private Function FindPropertyId(ByVal TType As String) As String
        Dim p As GTSProperty = FindProperty(TType)
        If p Is Nothing Then Return ""
        Return p.Id
    End Function

    Public Function GetG7TicketCode() As String
        Return FindPropertyId("Product")
    End Function

    ''' <summary>The UPId is "season-company-cashdesk-ticket-n"; field 4 is the ticket number.</summary>
    Public Function GetG7TicketId() As Integer
        Return UPIdField(3)
    End Function

    Public Function GetG7CashDeskCode() As Integer
        Return UPIdField(2)
    End Function

    Private Function UPIdField(ByVal Index As Integer) As Integer
        Dim parts() As String = UPId.Split("-"c)
        Dim value As Integer
        If parts.Length = 5 AndAlso Integer.TryParse(parts(Index), value) Then Return value
        Return 0
    End Function

    Public Sub GetG7Validity(ByRef StartDate As Date, ByRef EndDate As Date)
        Dim p As GTSProperty = FindProperty("VALIDITY")
        If p Is Nothing Then Return
        StartDate = p.From.Value
        EndDate = p.TTo.Value
    End Sub

    Public Function GetG7PriceGroupCode() As String
        Return FindPropertyId("Price_Group")
    End Function

    ''' <summary>False when the permission has no B2B customer ("_NONE_" or none at all).</summary>
    Public Function GetG7ContractCustomerCode(ByRef Code As String) As Boolean
        Return CustomerCode("B2B_Customer", Code)
    End Function

    Public Function GetG7B2CCustomerCode(ByRef Code As String) As Boolean
        Return CustomerCode("B2C_Customer", Code)
    End Function

    Private Function CustomerCode(ByVal TType As String, ByRef Code As String) As Boolean
        Code = FindPropertyId(TType)
        If Code = "_NONE_" Then Code = ""
        Return Code <> ""
    End Function

    ''' <summary>The additional attributes ("Additional_Attribute-code" = value); Nothing when none.</summary>
    Public Function GetMoreInfoProperties(ByVal CompanyCode As String) As HS2MoreInfoProperty()
        Const prefix As String = "Additional_Attribute-"
        Dim list As New List(Of HS2MoreInfoProperty)
        For Each p As GTSProperty In TSPropertyList
            If p.TType.StartsWith(prefix) Then
                list.Add(New HS2MoreInfoProperty With {.Code = p.TType.Substring(prefix.Length), .CompanyCode = CompanyCode, .Value = p.Id})
            End If
        Next
        If list.Count = 0 Then Return Nothing
        Return list.ToArray()
    End Function
End Class

Public Class GLocation
    Public TType As String = ""
    Public Id As Integer
    Public Name As String = ""

    Friend Sub New(ByVal TType As String, ByVal Id As Integer, ByVal Name As String)
        Me.TType = TType
        Me.Id = Id
        Me.Name = Name
    End Sub
End Class

Public Class GVenue
    Public Entry As Boolean
    Public FirstEntry As Boolean
    Public FirstDayEntry As Boolean
End Class

''' <summary>One passage of a permission at a checkpoint.</summary>
Public Class GTransaction
    Public Id As Integer
    Public DDate As New GBasic.GBDate
    Public Venue As New GVenue
    Public Area As GLocation
    Public Gate As GLocation
    Public Checkpoint As GLocation
    Public UsedValue As Integer
    Public CurrentValue As Integer
    Public Status As Integer

    Friend Sub New(ByVal Node As XmlElement)
        Id = ReadInteger(Node, "Id")
        DDate = ReadDate(Node, "Date")
        Venue.Entry = Node.GetAttribute("Entry") = "1"
        Venue.FirstEntry = Node.GetAttribute("FirstEntry") = "1"
        Venue.FirstDayEntry = Node.GetAttribute("FirstDayEntry") = "1"
        Area = New GLocation("area", 0, Node.GetAttribute("Area"))
        Gate = New GLocation("gate", 0, Node.GetAttribute("Gate"))
        Checkpoint = New GLocation("checkpoint", 0, Node.GetAttribute("Checkpoint"))
        UsedValue = ReadInteger(Node, "UsedValue")
        CurrentValue = ReadInteger(Node, "CurrentValue")
        Status = ReadInteger(Node, "Status")
    End Sub
End Class

Public Class GCounter
    Public Id As Integer
    Public Name As String
    Public TType As EACHS2CounterType
    Public Entries As Integer
    Public Exits As Integer
    Public Locked As Boolean
    Public LowerLimit As Integer
    Public UpperLimit As Integer
    Public Location As GLocation

    Friend Sub New(ByVal Node As XmlElement)
        Id = ReadInteger(Node, "Id")
        Name = Node.GetAttribute("Name")
        TType = CType([Enum].Parse(GetType(EACHS2CounterType), Node.GetAttribute("Type")), EACHS2CounterType)
        Entries = ReadInteger(Node, "Entries")
        Exits = ReadInteger(Node, "Exits")
        Locked = Node.GetAttribute("Locked") = "1"
        LowerLimit = ReadInteger(Node, "LowerLimit")
        UpperLimit = ReadInteger(Node, "UpperLimit")
        If Node.HasAttribute("LocationType") Then
            Location = New GLocation(Node.GetAttribute("LocationType"), ReadInteger(Node, "LocationId"), Node.GetAttribute("LocationName"))
        End If
    End Sub
End Class

''' <summary>
''' A whitelist record: the permissions to add to (INCREASE) or change on (DECREASE) a data carrier,
''' with the date until which the server keeps the record.
''' </summary>
Public Class GWhiteListRecord
    Public Action As EACHS2Action = EACHS2Action.INCREASE_PERMISSION
    Public Expire As New GBasic.GBDate
    Public Permissions As New List(Of GPermission)
    Private m_Coding As EACHS2Coding
    Private m_UTID As String = ""

    Public Sub AddPermission(ByVal Permission As GPermission)
        Permissions.Add(Permission)
    End Sub

    Public Sub SetCodingAndUTID(ByVal Coding As EACHS2Coding, ByVal UTID As String)
        m_Coding = Coding
        m_UTID = UTID
    End Sub

    Friend Sub Write(ByVal Parent As XmlElement)
        Dim e As XmlElement = AppendElement(Parent, "WhiteListRecord")
        e.SetAttribute("Action", Action.ToString())
        e.SetAttribute("Coding", CInt(m_Coding).ToString())
        e.SetAttribute("UTID", m_UTID)
        WriteDate(e, "Expire", Expire)
        For Each p As GPermission In Permissions
            p.Write(e)
        Next
    End Sub
End Class

Friend Module XmlHelper
    Friend Const DateFormat As String = "yyyy-MM-ddTHH:mm:ss"

    Friend Function AppendElement(ByVal Parent As XmlElement, ByVal Name As String) As XmlElement
        Return CType(Parent.AppendChild(Parent.OwnerDocument.CreateElement(Name)), XmlElement)
    End Function

    Friend Function ReadDate(ByVal Node As XmlElement, ByVal Name As String) As GBasic.GBDate
        Dim d As New GBasic.GBDate
        If Node.HasAttribute(Name) Then d.Value = Date.ParseExact(Node.GetAttribute(Name), DateFormat, CultureInfo.InvariantCulture)
        Return d
    End Function

    ''' <summary>Only a date that was set (not the empty date) is written.</summary>
    Friend Sub WriteDate(ByVal Node As XmlElement, ByVal Name As String, ByVal Value As GBasic.GBDate)
        If Value IsNot Nothing AndAlso Value.Value <> Date.MinValue Then Node.SetAttribute(Name, CDate(Value.Value).ToString(DateFormat, CultureInfo.InvariantCulture))
    End Sub

    Friend Function ReadInteger(ByVal Node As XmlElement, ByVal Name As String) As Integer
        Dim v As Integer
        Integer.TryParse(Node.GetAttribute(Name), v)
        Return v
    End Function
End Module
