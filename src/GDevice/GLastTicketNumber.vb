' Carries a company code, a cash desk code and a ticket number together as one record. Each field
' starts as a new instance, so reading a property before it is set never yields Nothing.
Imports SelraLia
Imports GBasic

Public Class GLastTicketNumber

#Region "Member variables"

    Private mvarCompanyCode As New GBString
    Private mvarCashDeskCode As New GBString
    Private mvarTicketNumber As New GBLong

#End Region

#Region "Properties"
    Public Property CompanyCode() As GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarCompanyCode = value
        End Set
    End Property

    Public Property CashDeskCode() As GBString
        Get
            CashDeskCode = mvarCashDeskCode
        End Get
        Set(ByVal value As GBString)
            mvarCashDeskCode = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing through any setter replaces the initial instance, so later reads of that
    ''' property can return Nothing.
    ''' </summary>
    Public Property TicketNumber() As GBLong
        Get
            TicketNumber = mvarTicketNumber
        End Get
        Set(ByVal value As GBLong)
            mvarTicketNumber = value
        End Set
    End Property
#End Region

End Class
