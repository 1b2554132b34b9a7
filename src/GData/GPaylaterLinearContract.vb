' Holds a linear paylater contract: the base contract fields plus a ticket reference (company
' code, code, minimum unit) and a maximum-ticket reference of the same shape. AddNew, Update and
' Delete each run a local validation first and call MPaylaterLinearContract only when it passes,
' so storage never sees a record that failed its checks. Mandatory tests the required fields one
' at a time and stops at the first blank one, recording that error in GGlobal.GDI.Error and
' returning False. GetPaylaterData hands the pricing work to the same module.
Imports GData.GDeclaration
Imports GData.GPrice
Imports GSafe
Imports GData.GTicketNum
Imports GData.GTicket
Imports GBasic

Public Class GPaylaterLinearContract
    Inherits GAbstractGPaylaterContract

    ''' <summary>
    ''' Scopes the Error_Renamed codes passed to Error.Init to this class, so the same number can
    ''' mean something else in another domain.
    ''' </summary>
    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGPaylaterLinearContract

    ''' <summary>
    ''' Members take the implicit values 0 to 3 in this order, and those are the codes reported;
    ''' reordering them changes what each error reports.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryTicket
    End Enum

    Private mvarStatus As Byte 'local copy

    ''' <summary>
    ''' The ticket and maximum-ticket codes start as new GBString objects, so reading .Value works
    ''' before any setter has run.
    ''' </summary>
    Private mvarTicket_CompanyCode As New GBString 'local copy
    Private mvarTicket_Code As New GBString 'local copy
    Private mvarTicket_MinUnit As Short 'local copy
    Private mvarMax_TicketCompanyCode As New GBString 'local copy
    Private mvarMax_TicketCode As New GBString 'local copy
    Private mvarMax_TicketMinUnit As Short 'local copy



    ''' <summary>
    ''' Builds the item list through the shared default builder under the "PaylaterLinear" key for
    ''' the given company.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany) As GItemList

        MakeItemList = GGData.MakeDefaultItemList("PaylaterLinear", Company, False)

    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GItemList

        MakeItemListWithoutCode = GGData.MakeDefaultItemListWithoutCode("PaylaterLinear", Company, False)

    End Function

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    Public Property Ticket_CompanyCode() As GBString
        Get
            Ticket_CompanyCode = mvarTicket_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarTicket_CompanyCode = Value
        End Set
    End Property

    Public Property Ticket_Code() As GBString
        Get
            Ticket_Code = mvarTicket_Code
        End Get
        Set(ByVal Value As GBString)
            mvarTicket_Code = Value
        End Set
    End Property

    Public Property Ticket_MinUnit() As Short
        Get
            Ticket_MinUnit = mvarTicket_MinUnit
        End Get
        Set(ByVal Value As Short)
            mvarTicket_MinUnit = Value
        End Set
    End Property


    Public Property Max_TicketCompanyCode() As GBString
        Get
            Max_TicketCompanyCode = mvarMax_TicketCompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarMax_TicketCompanyCode = Value
        End Set
    End Property


    Public Property Max_TicketCode() As GBString
        Get
            Max_TicketCode = mvarMax_TicketCode
        End Get
        Set(ByVal Value As GBString)
            mvarMax_TicketCode = Value
        End Set
    End Property


    Public Property Max_TicketMinUnit() As Short
        Get
            Max_TicketMinUnit = mvarMax_TicketMinUnit
        End Get
        Set(ByVal Value As Short)
            mvarMax_TicketMinUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns False without touching storage when validation fails; GCommit is passed on ByRef to
    ''' AddNewContract.
    ''' </summary>
    Public Overloads Overrides Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateAddNew()

        If (Ok) Then Ok = MPaylaterLinearContract.AddNewContract(Me, GCommit)

        AddNew = Ok

    End Function

    Public Overloads Overrides Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateDelete()
        If (Ok) Then Ok = MPaylaterLinearContract.DeleteContract(Me, GCommit)

        Delete = Ok

    End Function

    ''' <summary>
    ''' A failed Mandatory check leaves UpdateDate unchanged and skips UpdateContract.
    ''' </summary>
    Public Overloads Overrides Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateUpdate()
        If (Ok) Then Ok = MPaylaterLinearContract.UpdateContract(Me, GCommit)

        Update = Ok

    End Function

    ''' <summary>
    ''' PermissionNumberOfUnits and Amount are ByRef, so whatever
    ''' MPaylaterLinearContract.GetPaylaterData sets in them reaches the caller along with the
    ''' returned code usage.
    ''' </summary>
    Public Overrides Function GetPaylaterData(ByVal PriceGroup As GPriceGroup, ByVal RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBDouble) As GTicketCodeUsage
        Return MPaylaterLinearContract.GetPaylaterData(Me, PriceGroup, RemainingCredit, PermissionNumberOfUnits, Amount)
    End Function

    ''' <summary>
    ''' Checks company code, code, label, then ticket, in that order; because each test is guarded
    ''' by Ok, only the first blank field is reported, e.g. a blank code and a blank label give just
    ''' EMandatoryCode.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim Ok As Boolean


        Ok = True

        If (Ok) Then If (mvarCompanyCode.Value = "") Then GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCompanyCode, EErrorLevel.ELError, "GPaylaterLinearContract", "Mandatory", "", "", 0, "") : Ok = False

        If (Ok) Then If (mvarCode.Value = "") Then GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCode, EErrorLevel.ELError, "GPaylaterLinearContract", "Mandatory", "", "", 0, "") : Ok = False

        If (Ok) Then If (mvarLabel.Value = "") Then GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryLabel, EErrorLevel.ELError, "GPaylaterLinearContract", "Mandatory", "", "", 0, "") : Ok = False

        ' The ticket counts as missing if either its company code or its code is blank; the
        ' minimum unit and the maximum-ticket fields are not checked here.
        If (Ok) Then If (mvarTicket_CompanyCode.Value = "" OrElse mvarTicket_Code.Value = "") Then GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryTicket, EErrorLevel.ELError, "GPaylaterLinearContract", "Mandatory", "", "", 0, "") : Ok = False

        Mandatory = Ok

    End Function

    Private Function ValidateAddNew() As Boolean

        ValidateAddNew = Mandatory()

    End Function

    ''' <summary>
    ''' Deletes pass validation unconditionally, so any refusal comes only from DeleteContract.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Dim Ok As Boolean

        Ok = True

        ValidateDelete = Ok

    End Function

    Private Function ValidateUpdate() As Boolean
        Dim Ok As Boolean

        Ok = Mandatory()
        ' The update stamp is set before UpdateContract runs, so it goes out with the record; it
        ' stays changed even if that call then fails.
        If (Ok) Then UpdateDate.Value = Now

        ValidateUpdate = Ok

    End Function


    ''' <summary>
    ''' Returns Nothing for any MDI collection, so callers never get an open form for this contract
    ''' type.
    ''' </summary>
    Public Overrides Function IsOpen(ByVal MDIs As Collection) As System.Windows.Forms.Form

        IsOpen = Nothing

    End Function

    Public Overrides Function Show(ByRef frmMain As System.Windows.Forms.Form, ByVal frmList As System.Windows.Forms.Form, ByRef Cashier As GCashier, ByRef CreateFrom As Boolean, ByVal Company As GCompany) As System.Windows.Forms.Form

        Show = Nothing

    End Function

    ''' <summary>
    ''' Both dates start at construction time; afterwards only ValidateUpdate refreshes UpdateDate.
    ''' </summary>
    Sub New()

        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now

    End Sub

End Class
