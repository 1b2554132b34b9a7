Option Strict Off
Option Explicit On

''' <summary>
''' What every kind of contract has: the key, the label and the dates, and the operations that
''' each kind implements in its own table (standard contracts here, the other kinds in the
''' contract modules GDC*). A contract module's contract also names the price group it sells.
''' </summary>
Public MustInherit Class GAbstractGContract

    Protected mvarCompanyCode As New GBasic.GBString
    Protected mvarCode As New GBasic.GBString
    Protected mvarLabel As New GBasic.GBString
    Protected mvarInsertDate As New GBasic.GBDate
    Protected mvarUpdateDate As New GBasic.GBDate
    Protected mvarPriceGroup_CompanyCode As New GBasic.GBString
    Protected mvarPriceGroup_Code As New GBasic.GBString

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property

    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    Public Property UpdateDate() As GBasic.GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

    Public Property PriceGroup_CompanyCode() As GBasic.GBString
        Get
            PriceGroup_CompanyCode = mvarPriceGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_CompanyCode = Value
        End Set
    End Property

    Public Property PriceGroup_Code() As GBasic.GBString
        Get
            PriceGroup_Code = mvarPriceGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_Code = Value
        End Set
    End Property

    Public MustOverride Function AddNew(ByRef GCommit As Boolean) As Boolean
    Public MustOverride Function Delete(ByRef GCommit As Boolean) As Boolean
    Public MustOverride Function Update(ByRef GCommit As Boolean) As Boolean

    ''' <summary>
    ''' The price groups that this contract sells. A kind without its own list sells none.
    ''' </summary>
    Public Overridable Function GetSalePriceGroupeList(ByRef PGList As GBasic.GCollectionGCodeAndCompany) As Boolean
        PGList = New GBasic.GCollectionGCodeAndCompany
        Return True
    End Function

    ''' <summary>
    ''' The window of the back office that shows this contract, when one is open in MDIs.
    ''' </summary>
    Public MustOverride Function IsOpen(ByVal MDIs As Microsoft.VisualBasic.Collection) As System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the back-office window of this contract.
    ''' </summary>
    Public MustOverride Function Show(ByRef frmMain As System.Windows.Forms.Form, ByVal frmList As System.Windows.Forms.Form, ByRef Cashier As GCashier, ByRef CreateFrom As Boolean, ByVal Company As GCompany) As System.Windows.Forms.Form

End Class

''' <summary>
''' A pay-later contract: it gives, for a price group and the credit left, the ticket to issue,
''' its number of units and its amount.
''' </summary>
Public MustInherit Class GAbstractGPaylaterContract
    Inherits GAbstractGContract

    Public MustOverride Function GetPaylaterData(ByVal PriceGroup As GPriceGroup, ByVal RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBasic.GBDouble) As GBasic.GTicketCodeUsage

End Class
