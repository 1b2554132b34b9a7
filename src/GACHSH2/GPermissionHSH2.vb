' Presents an HSH2 ticket permission whose rules depend on its permission type. Code in the same
' assembly sets the type through SetPermissionType and sets purchased and used credit through the
' Friend setters; RemainingCredit is the difference of the two. The credit-based types (points,
' hours, stored value with hand fee) are refundable while credit remains, reloadable while not
' outdated, and valid only with credit left. Other types are never refundable or reloadable and
' depend on the base validity check alone.
Option Explicit On
Option Strict On

Imports GData
Imports GBasic
Imports GSDControl


<Serializable()> Public Class GPermissionHSH2
    Inherits GSDControl.PermissionView
    ''' <summary>
    ''' Message indexes in group 1 for the remaining-credit label shown by GetDisplayProperties.
    ''' </summary>
    Private Enum ELabel
        ELRemainingTimeCredit = 1
        ELRemainingDays
        ELRemainingPoints
    End Enum

    Private Shared Function FindMsg(ByVal num As ELabel) As String
        Return GGlobal.MMessage.FindMessage(1, CType(num, Integer))
    End Function


    Public UTID As String
    Public coding As GHandShake.GGlobal.EACHS2Coding

    ''' <summary>
    ''' Holds the enum value 0 until SetPermissionType is called.
    ''' </summary>
    Private m_PermissionType As GData.GDeclaration.ETicketPermissionType = CType(0, GData.GDeclaration.ETicketPermissionType)

    Public Sub New(ByVal dataCarrierId As GSDControl.DataCarrierIdView)
        MyBase.New(dataCarrierId)
    End Sub

    Public Overrides ReadOnly Property AccessControlType() As GSDControl.GAccessControl.AccessControlTypeEnum
        Get
            Return GSDControl.GAccessControl.AccessControlTypeEnum.EHSH2PERMISSION_CONTROL
        End Get
    End Property

    Public Overrides ReadOnly Property TicketPermissionType() As GData.GDeclaration.ETicketPermissionType
        Get
            Return Me.m_PermissionType
        End Get
    End Property

    Friend Sub SetPermissionType(ByVal value As GData.GDeclaration.ETicketPermissionType)
        Me.m_PermissionType = value
    End Sub

    Private m_CreditPurchased As Integer
    Public Property CreditPurchased() As Integer
        Get
            Return Me.m_CreditPurchased
        End Get
        Friend Set(value As Integer)
            Me.m_CreditPurchased = value
        End Set
    End Property

    Private m_CreditUsed As Integer
    Public Property CreditUsed() As Integer
        Get
            Return Me.m_CreditUsed
        End Get

        Friend Set(value As Integer)
            Me.m_CreditUsed = value
        End Set
    End Property

    ''' <summary>
    ''' Purchased minus used: 10 purchased and 4 used leaves 6. The value goes negative if more was
    ''' used than purchased.
    ''' </summary>
    Public Overrides ReadOnly Property RemainingCredit() As Integer
        Get
            Return Me.CreditPurchased - Me.CreditUsed
        End Get
    End Property

    Public Overrides Function IsRefundable() As Boolean
        Select Case Me.TicketPermissionType
            Case GData.GDeclaration.ETicketPermissionType.ETPTPoints, GData.GDeclaration.ETicketPermissionType.ETPTHour, GData.GDeclaration.ETicketPermissionType.ETPTStoredValueHandFee
                Return Me.RemainingCredit > 0
            Case Else : Return False
        End Select
    End Function

    Public Overrides Function IsReloadable() As Boolean
        Select Case Me.TicketPermissionType
            Case GData.GDeclaration.ETicketPermissionType.ETPTPoints, GData.GDeclaration.ETicketPermissionType.ETPTHour, GData.GDeclaration.ETicketPermissionType.ETPTStoredValueHandFee
                Return Not Me.IsOutdated(Date.Now)
            Case Else
                Return False
        End Select
    End Function

    Public Overrides Function FindReloadTickets(ByVal CompanyCode As String, ByVal CashDeskModelCode As String, ByVal Ticket As GData.GTicket, ByVal PriceGroup As GData.GPriceGroup, ByVal B2BCustomer As GData.GContractCustomer) As GBasic.GItemList
        Return Ticket.GetReloadTicketsHSH2(PriceGroup, CashDeskModelCode)
    End Function

    ''' <summary>
    ''' A used permission is never cancelable. The ticket is looked up first inside the permission's
    ''' price group, when one is set, and then without it; if neither lookup finds it, cancelling is
    ''' refused. For credit-based types the remaining credit must equal the ticket's full unit
    ''' count, so a 10-unit ticket with 10 left can be cancelled but one with 9 left cannot.
    ''' </summary>
    Public Overrides Function IsCancelable() As Boolean
        If Me.IsAlreadyUsed Then Return False

        Dim Ticket As New GTicket
        Dim found As Boolean = False
        If Me.PriceGroupCode <> "" Then
            found = GGlobal.GD.FindTicketWithoutKeyInPG(New GBasic.GBString(Me.PriceGroupCompanyCode), New GBasic.GBString(Me.PriceGroupCode), New GBasic.GBString(Me.TicketCompanyCode), New GBasic.GBString(Me.TicketCode), Me.TicketUsage, Ticket)
        End If
        If Not found Then
            found = GGlobal.GD.FindTicketWithoutKey(New GBasic.GBString(Me.TicketCompanyCode), New GBasic.GBString(Me.TicketCode), Me.TicketUsage, Ticket)
        End If

        If Not found Then
            Return False
        End If

        Select Case Me.TicketPermissionType
            Case GData.GDeclaration.ETicketPermissionType.ETPTPoints, GData.GDeclaration.ETicketPermissionType.ETPTHour, GData.GDeclaration.ETicketPermissionType.ETPTStoredValueHandFee
                If Me.RemainingCredit <> Ticket.PermissionNumberOfUnits.Value Then
                    Return False
                End If

            Case Else

        End Select

        Return True

    End Function

    ''' <summary>
    ''' Only hour permissions qualify, and only when already used and not outdated at the current
    ''' time; And evaluates both operands.
    ''' </summary>
    Public Overrides Function IsPaylaterAble() As Boolean
        Dim TicketPermType As GData.GDeclaration.ETicketPermissionType = Me.TicketPermissionType
        Select Case TicketPermType
            Case GData.GDeclaration.ETicketPermissionType.ETPTHour
                Return Me.IsAlreadyUsed And Not Me.IsOutdated(Date.Now)
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Returns Nothing when there is no ticket, when pay-later does not apply, or when the ticket
    ''' finds no pay-later product for the remaining credit. GetPaylaterDataHSH2 fills in the unit
    ''' count and amount through its arguments.
    ''' </summary>
    Public Overrides Function FindPaylaterData(ByVal Ticket As GData.GTicket, ByVal PriceGroup As GData.GPriceGroup) As PaylaterView
        If Ticket Is Nothing OrElse Not Me.IsPaylaterAble() Then Return Nothing

        Dim NumberOfUnits As Integer = 0
        Dim Amount As New GBasic.GBDouble
        Dim TicketCodeUsage As GTicketCodeUsage = Ticket.GetPaylaterDataHSH2(PriceGroup, Me.RemainingCredit, NumberOfUnits, Amount)

        Dim ReturnedView As GSDControl.PaylaterView = Nothing
        If Not TicketCodeUsage Is Nothing Then
            ReturnedView = New PaylaterView
            ReturnedView.TicketCodeUsage = TicketCodeUsage
            ReturnedView.PermissionNumberOfUnits = NumberOfUnits
            ReturnedView.Amount = CDbl(Amount.Value)
        End If
        Return ReturnedView
    End Function

    ''' <summary>
    ''' Returns at most one entry, for hour, day or point permissions, showing remaining over
    ''' starting credit from Usage_Properties, for example "3 / 10". Other types get an empty array.
    ''' Day permissions appear here even though the other rules in the class do not treat them as
    ''' credit-based.
    ''' </summary>
    Public Overrides Function GetDisplayProperties() As GSDControl.PermissionView.DisplayProperty()
        Dim Data As New List(Of GSDControl.PermissionView.DisplayProperty)
        Dim flag As Boolean = True
        Dim displayedValueIndex As GPermissionHSH2.ELabel

        Select Case CType(Me.TicketPermissionType, GData.GDeclaration.ETicketPermissionType)
            Case GData.GDeclaration.ETicketPermissionType.ETPTHour
                displayedValueIndex = GPermissionHSH2.ELabel.ELRemainingTimeCredit

            Case GData.GDeclaration.ETicketPermissionType.ETPTDays
                displayedValueIndex = GPermissionHSH2.ELabel.ELRemainingDays

            Case GData.GDeclaration.ETicketPermissionType.ETPTPoints
                displayedValueIndex = GPermissionHSH2.ELabel.ELRemainingPoints
            Case Else
                flag = False
        End Select

        If flag Then
            Data.Add(New GSDControl.PermissionView.DisplayProperty(FindMsg(displayedValueIndex), Me.Usage_Properties.RemainingCredit.ToString & " / " & Me.Usage_Properties.StartingCredit.ToString))
        End If

        Return Data.ToArray
    End Function

    ''' <summary>
    ''' Filled from within the assembly; GetMoreInfoProperties returns this array as it is, which is
    ''' Nothing until it is assigned.
    ''' </summary>
    Friend MoreInfoProperties() As GSDControl.PermissionView.MoreInfoProperty

    Public Overrides Function GetMoreInfoProperties() As GSDControl.PermissionView.MoreInfoProperty()
        Return Me.MoreInfoProperties
    End Function

    ''' <summary>
    ''' The base check runs first. Credit-based types must also have credit left, while other types
    ''' are valid whenever the base check passes.
    ''' </summary>
    Public Overrides Function IsValid(ByVal currentDateHour As Date) As Boolean
        If Not MyBase.IsValid(currentDateHour) Then Return False

        Select Case Me.TicketPermissionType
            Case GData.GDeclaration.ETicketPermissionType.ETPTHour, GData.GDeclaration.ETicketPermissionType.ETPTPoints, GData.GDeclaration.ETicketPermissionType.ETPTStoredValueHandFee
                Return Me.RemainingCredit > 0
            Case Else : Return True
        End Select
    End Function

End Class
