' Holds a non-linear paylater contract whose tickets are kept as separate links rather than as
' fields on the contract. AddNew, Update and Delete run a local validation and reach
' MPaylaterNoLinearContract only when it passes; Mandatory stops at the first blank required field
' and records its error in GGlobal.GDI.Error. The link methods forward to the module instance held
' by GGlobal.MPaylaterNoLinearContract, passing this contract and the caller's GCommit flag.
Imports GData.GDeclaration
Imports GData.GPrice
Imports GSafe
Imports GData.GTicketNum
Imports GData.GTicket
Imports GBasic

Public Class GPaylaterNoLinearContract
    Inherits GAbstractGPaylaterContract

    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGPaylaterNoLinearContract

    ''' <summary>
    ''' The implicit values 0 to 2 are the error codes reported under MyDomain; unlike the linear
    ''' contract there is no ticket entry.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    Private mvarStatus As Byte 'local copy


    ''' <summary>
    ''' Uses the "PaylaterNoLinear" key with the shared default builder.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany) As GItemList

        MakeItemList = GGData.MakeDefaultItemList("PaylaterNoLinear", Company, False)

    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GItemList

        MakeItemListWithoutCode = GGData.MakeDefaultItemListWithoutCode("PaylaterNoLinear", Company, False)

    End Function

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Validation gates AddNewContract; on failure the error is already recorded and nothing is
    ''' stored.
    ''' </summary>
    Public Overloads Overrides Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateAddNew()

        If (Ok) Then Ok = MPaylaterNoLinearContract.AddNewContract(Me, GCommit)

        AddNew = Ok

    End Function

    Public Overloads Overrides Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateDelete()
        If (Ok) Then Ok = MPaylaterNoLinearContract.DeleteContract(Me, GCommit)

        Delete = Ok

    End Function

    Public Overloads Overrides Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateUpdate()
        If (Ok) Then Ok = MPaylaterNoLinearContract.UpdateContract(Me, GCommit)

        Update = Ok

    End Function

    ''' <summary>
    ''' PermissionNumberOfUnits and Amount are ByRef, so the module's results reach the caller.
    ''' </summary>
    Public Overrides Function GetPaylaterData(ByVal PriceGroup As GPriceGroup, ByVal RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBDouble) As GTicketCodeUsage
        Return MPaylaterNoLinearContract.GetPaylaterData(Me, PriceGroup, RemainingCredit, PermissionNumberOfUnits, Amount)
    End Function

    ''' <summary>
    ''' Only company code, code and label are required, checked in that order, and the first blank
    ''' one ends the checks; linked tickets are not checked.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim Ok As Boolean


        Ok = True

        If (Ok) Then If (mvarCompanyCode.Value = "") Then GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCompanyCode, EErrorLevel.ELError, "GPaylaterNoLinearContract", "Mandatory", "", "", 0, "") : Ok = False

        If (Ok) Then If (mvarCode.Value = "") Then GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCode, EErrorLevel.ELError, "GPaylaterNoLinearContract", "Mandatory", "", "", 0, "") : Ok = False

        If (Ok) Then If (mvarLabel.Value = "") Then GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryLabel, EErrorLevel.ELError, "GPaylaterNoLinearContract", "Mandatory", "", "", 0, "") : Ok = False

        Mandatory = Ok

    End Function

    ''' <summary>
    ''' No checks apply to deletion; the outcome rests on DeleteContract.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Dim Ok As Boolean

        Ok = True

        ValidateDelete = Ok

    End Function

    Private Function ValidateUpdate() As Boolean
        Dim Ok As Boolean

        Ok = Mandatory()
        ' UpdateDate is set only after Mandatory succeeds and before UpdateContract, so a rejected
        ' update leaves it unchanged.
        If (Ok) Then UpdateDate.Value = Now

        ValidateUpdate = Ok

    End Function

    Private Function ValidateAddNew() As Boolean

        ValidateAddNew = Mandatory()

    End Function

    ''' <summary>
    ''' Link and unlink forward the ticket and GCommit without any check of their own; the return
    ''' value is the module's result.
    ''' </summary>
    Public Function LinkTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean
        LinkTicket = GGlobal.MPaylaterNoLinearContract.LinkTicket(Me, Ticket, GCommit)
    End Function

    Public Function UnLinkTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean
        UnLinkTicket = GGlobal.MPaylaterNoLinearContract.UnLinkTicket(Me, Ticket, GCommit)
    End Function

    ''' <summary>
    ''' The caller's dictionary, keyed by GTicketCodeUsage, is passed ByRef to the module, which may
    ''' fill it or replace it.
    ''' </summary>
    Public Function GetIncludedTickets(ByRef tickets As Dictionary(Of GTicketCodeUsage, GTicket)) As Boolean
        Return GGlobal.MPaylaterNoLinearContract.GetIncludedTickets(Me, tickets)
    End Function

    Public Function DeleteAllLink(ByVal GCommit As Boolean) As Boolean
        DeleteAllLink = GGlobal.MPaylaterNoLinearContract.DeleteAllLinkContract(Me, GCommit)
    End Function

    ''' <summary>
    ''' Passes this contract first and CopyContract second to the module's CopyLinks.
    ''' </summary>
    Public Function CopyLinks(ByVal CopyContract As GPaylaterNoLinearContract, ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPaylaterNoLinearContract.CopyLinks(Me, CopyContract, GCommit)
    End Function


    ''' <summary>
    ''' Always Nothing, so no form is ever reported open for this type.
    ''' </summary>
    Public Overrides Function IsOpen(ByVal MDIs As Collection) As System.Windows.Forms.Form

        IsOpen = Nothing

    End Function

    Public Overrides Function Show(ByRef frmMain As System.Windows.Forms.Form, ByVal frmList As System.Windows.Forms.Form, ByRef Cashier As GCashier, ByRef CreateFrom As Boolean, ByVal Company As GCompany) As System.Windows.Forms.Form

        Show = Nothing

    End Function

    ''' <summary>
    ''' Insert and update dates both start at construction time.
    ''' </summary>
    Sub New()

        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now

    End Sub

End Class
