' Holds one ticket definition keyed by company code, code and minimum unit, keeps its validation
' rules local and forwards storage and lookups to GGlobal.MTicket, GGlobal.GDI, GGlobal.MMoreInfo,
' GGlobal.MDB and MLocalizedLabel. Writers such as AddNew, Update and LinkPackage validate first
' and report failures through GGlobal.GDI.Error.Init with MyDomain and an EError value. Most link,
' more-info, printing-format and support methods first resolve this ticket's GParamTicket row in
' the reserved price group. InPG variants that take a price group prefer that group and fall back
' to the reserved one. Iterators need a FindFirst call before FindNext, and shared helpers build
' pick lists from SQL and pick localized labels.
Imports SelraLia
Imports GDevice
Imports GBasic

''' <summary>
''' Marked serializable so a whole ticket can go through .NET serialization, which also requires the
''' GBasic wrapper types held in its fields to be serializable.
''' </summary>
<Serializable()> _
Public Class GTicket
    ''' <summary>
    ''' Domain tag passed, together with an EError value, to each GGlobal.GDI.Error.Init call in
    ''' this class.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGTicket
    ''' <summary>
    ''' Error numbers reported by the validators. Members without an explicit value count on from
    ''' the previous one. The mandatory codes run 0 to 6, EValidateMinMaxUnit is 9 and
    ''' EValidateOverlap 10, and EValidateMinMaxUnitEq is 19 with the three link-package errors and
    ''' EValidateSale following as 20 to 23. Inserting a member shifts every later implicit value.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryLabel
        EMandatoryType
        EMandatoryPriceMode
        EMandatoryProductTypeCode
        EMandatoryCustomerTypeCode
        EMandatoryUnitCode
        EValidateMinMaxUnit = 9
        EValidateOverlap
        EValidateMinMaxUnitEq = 19
        EValidateLinkPackage1
        EValidateLinkPackage2
        EValidateLinkPackage3
        EValidateSale
    End Enum

    Private _PriceGroupCode As String
    ''' <summary>
    ''' Anyone can read it, but only code in this assembly can set it through the Friend setter.
    ''' Nothing in this class assigns it, so it stays Nothing until other assembly code fills it.
    ''' </summary>
    Public Property PriceGroupCode As String
        Get
            Return _PriceGroupCode
        End Get
        Friend Set(value As String)
            _PriceGroupCode = value
        End Set
    End Property

    ''' <summary>
    ''' True when PriceGroupCode equals GGlobal.GDI.ReservedPriceGroup.Value, the group that most
    ''' instance methods below use as their default price group.
    ''' </summary>
    Public ReadOnly Property IsReservedPriceGroup As Boolean
        Get
            Return PriceGroupCode = GGlobal.GDI.ReservedPriceGroup.Value
        End Get
    End Property

    ''' <summary>
    ''' Validates mandatory fields, a possibly generated code, the unit range and overlap before
    ''' anything is stored. GGlobal.MTicket.AddNewTicket is called only when ValidateAddNew passes,
    ''' so a failed validation writes nothing. GCommit is handed on ByRef.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim bResult As Boolean
        ' ValidateAddNew may assign mvarCode as a side effect, so the code that AddNewTicket sees
        ' can differ from the one the caller left on the object.
        bResult = ValidateAddNew()
        If bResult Then
            bResult = GGlobal.MTicket.AddNewTicket(Me, GCommit)
        End If

        AddNew = bResult
    End Function


    ''' <summary>
    ''' Unwraps the GBString and leaves the price group argument of the string overload as Nothing.
    ''' </summary>
    Public Shared Function FindByExternalRef(ExternalRef As GBString) As GGenericCollection(Of GData.GTicket)
        Return FindByExternalRef(ExternalRef.Value, Nothing)
    End Function

    ''' <summary>
    ''' Fetches GParamTicket rows for ExternalRef, passing priceGroupCode through, then loads the
    ''' full ticket for each row. It returns Nothing when the row lookup returns Nothing. Otherwise
    ''' it returns a new collection, which may be shorter than the row list or empty, because rows
    ''' whose ticket cannot be loaded are skipped without error.
    ''' </summary>
    Public Shared Function FindByExternalRef(ExternalRef As String, Optional priceGroupCode As String = Nothing) As GGenericCollection(Of GData.GTicket)
        Dim lst As GGenericCollection(Of GParamTicket) = GParamTicket.FindByExternalRef(ExternalRef, priceGroupCode)
        If lst Is Nothing Then
            Return Nothing
        Else
            Dim result As New GGenericCollection(Of GData.GTicket)
            For Each paramTicket As GParamTicket In lst
                ' A fresh GTicket for each row keeps every collection entry a separate object;
                ' reusing one instance would make all entries the same ticket.
                Dim Ticket As New GData.GTicket
                ' FindTicket key order: price group company and code, then ticket company, code
                ' and minimum unit, all taken from the parameter row.
                If GGlobal.MTicket.FindTicket(paramTicket.PriceGroup_CompanyCode, paramTicket.PriceGroup_Code, paramTicket.Ticket_CompanyCode, paramTicket.Ticket_Code, paramTicket.Ticket_MinUnit, Ticket) Then
                    result.Add(Ticket)
                End If
            Next
            Return result
        End If
    End Function

    ''' <summary>
    ''' Marked Obsolete. It behaves like the two-argument overload with WithCompanySuppliers set to
    ''' True.
    ''' </summary>
    <Obsolete()> _
    Public Function FindFirst(CompanyCode As GBasic.GBString) As Boolean
        FindFirst = GGlobal.GDI.FindFirstTicket(CompanyCode, True, Me)
    End Function

    ''' <summary>
    ''' Fills Me with the first ticket that GGlobal.GDI.FindFirstTicket returns for CompanyCode;
    ''' continue with FindNext on the same instance. The GCompany overload below goes through
    ''' GGlobal.MTicket instead.
    ''' </summary>
    Public Function FindFirst(CompanyCode As GBasic.GBString, WithCompanySuppliers As Boolean) As Boolean
        FindFirst = GGlobal.GDI.FindFirstTicket(CompanyCode, WithCompanySuppliers, Me)
    End Function

    Public Function FindFirst(ByVal Company As GData.GCompany, WithCompanySuppliers As Boolean) As Boolean
        FindFirst = GGlobal.MTicket.FindFirstTicket(Company, WithCompanySuppliers, Me)
    End Function

    ''' <summary>
    ''' Follows a FindFirst call on the same instance. It refills Me through
    ''' GGlobal.MTicket.FindNextTicket and returns that result, so loops stop on False.
    ''' </summary>
    Public Function FindNext() As Boolean
        FindNext = GGlobal.MTicket.FindNextTicket(Me)
    End Function

    ''' <summary>
    ''' ValidateDelete returns True unconditionally, so this always reaches
    ''' GGlobal.MTicket.DeleteTicket with All and GCommit passed on unchanged.
    ''' </summary>
    Public Function Delete(ByRef All As Boolean, ByRef GCommit As Boolean) As Boolean
        Dim bResult As Boolean
        bResult = ValidateDelete()
        If bResult Then
            bResult = GGlobal.MTicket.DeleteTicket(Me, All, GCommit)
        End If
        Delete = bResult
    End Function

    ''' <summary>
    ''' Codes is passed ByRef to GGlobal.MTicket.ControlLink together with Me, so the callee may
    ''' replace the caller's collection.
    ''' </summary>
    Public Function ControlLink(ByRef Codes As Collection) As Boolean
        ControlLink = GGlobal.MTicket.ControlLink(Me, Codes)
    End Function

    ''' <summary>
    ''' Resolves this ticket's parameter row in the reserved price group and deletes link tickets
    ''' through it. It returns False without deleting when no such row is found.
    ''' </summary>
    Public Function DeleteAllLinkTickets(ByVal GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket
        Dim bResult As Boolean

        ' Lookup pattern used throughout the class: the reserved price group's company is this
        ' ticket's own company, and the backing fields for code and minimum unit complete the key.
        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.DeleteAllLinkTickets(TicketT, GCommit)

        DeleteAllLinkTickets = bResult

    End Function

    ''' <summary>
    ''' Passes Me directly to MTicket.DeleteAllLTForTicket. Unlike DeleteAllLinkTickets, it does not
    ''' depend on first finding a reserved-group parameter row.
    ''' </summary>
    Public Function DeleteAllLinkTicketsForTicket(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MTicket.DeleteAllLTForTicket(Me, GCommit)
    End Function

    ''' <summary>
    ''' Same shape as DeleteAllLinkTickets, but for more-infos: a missing reserved-group row means
    ''' False and no deletion call.
    ''' </summary>
    Public Function DeleteAllMoreInfos(ByVal GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.DeleteAllMoreInfos(TicketT, GCommit)

        DeleteAllMoreInfos = bResult

    End Function

    ''' <summary>
    ''' Passes Me directly, without the reserved-group row lookup that DeleteAllMoreInfos performs.
    ''' </summary>
    Public Function DeleteAllMIForTicket(ByVal Gcommit As Boolean) As Boolean
        Return GGlobal.MTicket.DeleteAllMIForTicket(Me, Gcommit)
    End Function

    ''' <summary>
    ''' Runs Mandatory, ValidateMinMaxUnit and ValidateOverlap and stamps UpdateDate before handing
    ''' Me to MTicket.UpdateTicket.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim bResult As Boolean

        bResult = ValidateUpdate()
        ' UpdateDate was already set to Now by ValidateUpdate, so the in-memory value stays
        ' changed even if UpdateTicket returns False.
        If bResult Then bResult = GGlobal.MTicket.UpdateTicket(Me, GCommit)

        Update = bResult
    End Function

    ''' <summary>
    ''' Both reserved-group rows must resolve, CopyTicket's first and then this ticket's; if either
    ''' lookup fails, nothing is copied and the result is False.
    ''' </summary>
    Public Function CopyMoreInfos(ByVal CopyTicket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim TicketT0 As New GParamTicket, TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(CopyTicket.CompanyCode, GGlobal.GDI.ReservedPriceGroup, CopyTicket.CompanyCode, CopyTicket.Code, CopyTicket.MinUnit, TicketT0)

        If bResult Then bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        ' This ticket's row goes first and CopyTicket's row second. CopyLinkTickets,
        ' CopyPrintingFormats and CopySupports use the same argument order.
        If bResult Then bResult = GGlobal.MTicket.CopyMoreInfos(TicketT, TicketT0, GCommit)

        CopyMoreInfos = bResult
    End Function

    ''' <summary>
    ''' Uses the same two-row lookup as CopyMoreInfos, then calls MTicket.CopyLinkTickets.
    ''' </summary>
    Public Function CopyLinkTickets(ByVal CopyTicket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim TicketT0 As New GParamTicket, TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(CopyTicket.CompanyCode, GGlobal.GDI.ReservedPriceGroup, CopyTicket.CompanyCode, CopyTicket.Code, CopyTicket.MinUnit, TicketT0)

        If bResult Then bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.CopyLinkTickets(TicketT, TicketT0, GCommit)

        CopyLinkTickets = bResult
    End Function

    ''' <summary>
    ''' Attaches the ticket named by ticketKey to this ticket's reserved-group parameter row with
    ''' the given link attributes. It returns False, and makes no link call, when that row is not
    ''' found.
    ''' </summary>
    Public Function LinkTicket(ticketKey As GBasic.GTicketCodeUsage, _
                        LinkTicketType As GDeclaration.ELinkTicketType, _
                        ByVal OnePrinting As GBasic.GBBoolean, _
                        ByVal FreeLink As GBasic.GBBoolean, ByVal QuantityDeducted As GBasic.GBBoolean, ByVal Quantity As Short, _
                        ByVal MoreInfoLink As GBasic.GBBoolean, ByVal SupportUsed As GBasic.GBBoolean, _
                        ByVal GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket, bResult As Boolean

        bResult = True
        If bResult Then bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.LinkTicket(TicketT, ticketKey, LinkTicketType, _
                                       OnePrinting, FreeLink, QuantityDeducted, Quantity, _
                                       MoreInfoLink, SupportUsed, GCommit)
        LinkTicket = bResult
    End Function

    ''' <summary>
    ''' ValidateLinkPackage runs first: Me must be a package, Ticket must be a simple ticket, and
    ''' both must belong to the same company. Unlike LinkTicket, the GTicket objects themselves go
    ''' to MTicket rather than a parameter row.
    ''' </summary>
    Public Function LinkPackage(ByRef Ticket As GTicket, ByRef WithLink As GBasic.GBBoolean, _
                                ByRef RateTax As GBasic.GBDouble, ByRef Quantity As Short, ByRef Use As Short, _
                                ByRef GCommit As Boolean) As Boolean
        Dim bResult As Boolean

        bResult = ValidateLinkPackage(Ticket)
        If bResult Then bResult = GGlobal.MTicket.LinkPackage(Me, Ticket, WithLink, RateTax, Quantity, Use, GCommit)

        LinkPackage = bResult
    End Function


    ''' <summary>
    ''' Delegates the check entirely to GGlobal.MTicket.ValidLinkPackage with Me; no local rules are
    ''' applied.
    ''' </summary>
    Public Function ValidLinkPackage() As Boolean
        ValidLinkPackage = GGlobal.MTicket.ValidLinkPackage(Me)
    End Function

    ''' <summary>
    ''' Resolves the row the same way as LinkTicket, but identifies the linked ticket by a GTicket
    ''' object rather than a GTicketCodeUsage key.
    ''' </summary>
    Public Function UpdateLinkTicket(ByVal LTicket As GTicket, _
                                    ByVal LinkTicketType As GDeclaration.ELinkTicketType, _
                                    ByVal OnePrinting As GBasic.GBBoolean, _
                                    ByVal FreeLink As GBasic.GBBoolean, ByVal QuantityDeducted As GBasic.GBBoolean, ByVal Quantity As Short, _
                                    ByVal MoreInfoLink As GBasic.GBBoolean, ByVal SupportUsed As GBasic.GBBoolean, _
                                    ByVal GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket, bResult As Boolean

        bResult = True
        If bResult Then bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.UpdateLinkTicket(TicketT, LTicket, LinkTicketType, _
                                       OnePrinting, FreeLink, QuantityDeducted, Quantity, _
                                       MoreInfoLink, SupportUsed, GCommit)
        UpdateLinkTicket = bResult
    End Function

    ''' <summary>
    ''' Goes straight to MTicket.UpdateLinkPackage without calling ValidateLinkPackage, so the
    ''' package, simple-ticket and same-company rules are not re-checked here.
    ''' </summary>
    Public Function UpdateLinkPackage(ByRef Ticket As GTicket, ByRef WithLink As GBasic.GBBoolean, _
                                ByRef RateTax As GBasic.GBDouble, ByRef Quantity As Short, ByRef Use As Short, _
                                ByRef GCommit As Boolean) As Boolean
        UpdateLinkPackage = GGlobal.MTicket.UpdateLinkPackage(Me, Ticket, WithLink, RateTax, Quantity, Use, GCommit)
    End Function

    ''' <summary>
    ''' Removes the link keyed by ticketKey from this ticket's reserved-group row. When that row is
    ''' missing it returns False and no unlink call is made.
    ''' </summary>
    Public Function UnLinkTicket(ticketKey As GBasic.GTicketCodeUsage, ByVal GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.UnLinkTicket(TicketT, ticketKey, GCommit)

        UnLinkTicket = bResult
    End Function

    ''' <summary>
    ''' No validation and no row lookup: Me and Ticket go straight to MTicket.UnLinkPackage.
    ''' </summary>
    Public Function UnLinkPackage(ByRef Ticket As GTicket, ByRef GCommit As Boolean) As Boolean
        UnLinkPackage = GGlobal.MTicket.UnLinkPackage(Me, Ticket, GCommit)
    End Function

    ''' <summary>
    ''' Passes Me first and CopyPackage second to MTicket.CopyLinkPackages, without any row lookup.
    ''' </summary>
    Public Function CopyLinkPackages(ByRef CopyPackage As GTicket, ByRef GCommit As Boolean) As Boolean
        CopyLinkPackages = GGlobal.MTicket.CopyLinkPackages(Me, CopyPackage, GCommit)
    End Function

    ''' <summary>
    ''' Starts an iteration over this ticket's links in the reserved price group and fills the ByRef
    ''' outputs for the first link; continue with FindNextLinkTicket. The group company and code are
    ''' passed directly instead of resolving a parameter row.
    ''' </summary>
    Public Function FindFirstLinkTicket(ByRef LTicket As GTicket, ByRef LinkTicketType As GDeclaration.ELinkTicketType, _
                                        ByRef OnePrinting As GBasic.GBBoolean, _
                                        ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, _
                                        ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean
        FindFirstLinkTicket = GGlobal.MTicket.FindFirstLinkTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, Me, LTicket, LinkTicketType, _
                                           OnePrinting, FreeLink, QuantityDeducted, Quantity, _
                                           MoreInfoLink, SupportUsed)
    End Function


    ''' <summary>
    ''' Takes no price group, so it depends on a preceding FindFirstLinkTicket or
    ''' FindFirstLinkTicketInPG call to set where the iteration stands.
    ''' </summary>
    Public Function FindNextLinkTicket(ByRef LTicket As GTicket, ByRef LinkTicketType As GDeclaration.ELinkTicketType, _
                                       ByRef OnePrinting As GBasic.GBBoolean, _
                                       ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, _
                                       ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean
        FindNextLinkTicket = GGlobal.MTicket.FindNextLinkTicket(Me, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
    End Function

    ''' <summary>
    ''' Collects every link returned by FindFirstLinkTicketInPG and FindNextLinkTicketInPG into an
    ''' array, so it shares their fallback to the reserved price group when this ticket has no row
    ''' in priceGroup. It returns an empty array when the first lookup finds nothing.
    ''' </summary>
    Public Function FindAllLinkTicketsInPG(priceGroup As GPriceGroup) As GLinkTicket()
        Dim linkTickets As New List(Of GData.GLinkTicket)
        ' Declared outside the loop because it is a Short passed ByRef. Its value is copied into
        ' each item before the next call overwrites it.
        Dim lnkQuantity As Short
        Dim bFirst As Boolean = True
        Dim bFound As Boolean

        Do
            ' New output objects on each pass give every GLinkTicket its own GTicket. The
            ' GBBoolean holders are read into plain Booleans right after the call.
            Dim lnkTicket As New GTicket
            ' Initial value handed to the ByRef parameter before the Find call.
            Dim lnkType As GDeclaration.ELinkTicketType = GDeclaration.ELinkTicketType.ELTTMandatory
            Dim lnkOnePrinting As New GBasic.GBBoolean
            Dim lnkFreeLink As New GBasic.GBBoolean
            Dim lnkQuantityDeducted As New GBasic.GBBoolean
            Dim lnkMoreInfoLink As New GBasic.GBBoolean
            Dim lnkSupportUsed As New GBasic.GBBoolean

            ' The first pass calls the First variant to set up the iteration; every later pass
            ' calls Next.
            If bFirst Then
                bFirst = False
                bFound = FindFirstLinkTicketInPG(priceGroup, lnkTicket, lnkType, lnkOnePrinting, lnkFreeLink, lnkQuantityDeducted, lnkQuantity, lnkMoreInfoLink, lnkSupportUsed)
            Else
                bFound = FindNextLinkTicketInPG(lnkTicket, lnkType, lnkOnePrinting, lnkFreeLink, lnkQuantityDeducted, lnkQuantity, lnkMoreInfoLink, lnkSupportUsed)
            End If
            ' A False from either call ends collection, and the output objects from that pass are
            ' discarded.
            If Not bFound Then Exit Do

            Dim item As New GLinkTicket()
            item.Ticket = lnkTicket
            item.LinkTicketType = lnkType
            ' The OnePrinting output is stored on the item as PrintedOnMainTicket.
            item.PrintedOnMainTicket = lnkOnePrinting.Value
            item.FreeLink = lnkFreeLink.Value
            item.QuantityDeducted = lnkQuantityDeducted.Value
            item.MoreInfoLink = lnkMoreInfoLink.Value
            item.SupportUsed = lnkSupportUsed.Value
            item.LinkQuantity = lnkQuantity
            linkTickets.Add(item)
        Loop
        Return linkTickets.ToArray()

    End Function

    ''' <summary>
    ''' Uses PriceGroup's company and code when this ticket has a parameter row in that group.
    ''' Otherwise it falls back to the reserved price group under this ticket's company. The TicketT
    ''' that is found serves only as the existence test.
    ''' </summary>
    Public Function FindFirstLinkTicketInPG(ByRef PriceGroup As GPriceGroup, _
                                ByRef LTicket As GTicket, ByRef LinkTicketType As GDeclaration.ELinkTicketType, _
                                ByRef OnePrinting As GBasic.GBBoolean, _
                                ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, _
                                ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean
        Dim TicketT As New GParamTicket

        If GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT) = True Then
            FindFirstLinkTicketInPG = GGlobal.MTicket.FindFirstLinkTicket(PriceGroup.CompanyCode, PriceGroup.Code, Me, LTicket, LinkTicketType, OnePrinting, _
                                       FreeLink, QuantityDeducted, _
                                       Quantity, MoreInfoLink, SupportUsed)
        Else

            FindFirstLinkTicketInPG = GGlobal.MTicket.FindFirstLinkTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, Me, LTicket, LinkTicketType, OnePrinting, _
                                                  FreeLink, QuantityDeducted, _
                                                  Quantity, MoreInfoLink, SupportUsed)
        End If
    End Function


    ''' <summary>
    ''' Makes the same MTicket.FindNextLinkTicket call as FindNextLinkTicket; the group chosen by
    ''' FindFirstLinkTicketInPG is not passed again.
    ''' </summary>
    Public Function FindNextLinkTicketInPG(ByRef LTicket As GTicket, ByRef LinkTicketType As GDeclaration.ELinkTicketType, _
                                           ByRef OnePrinting As GBasic.GBBoolean, _
                                           ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, _
                                           ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean
        FindNextLinkTicketInPG = GGlobal.MTicket.FindNextLinkTicket(Me, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
    End Function

    ''' <summary>
    ''' Looks up one specific link, LinkKey, of this ticket in the reserved price group without
    ''' resolving a parameter row first.
    ''' </summary>
    Public Function FindLinkTicket(LinkKey As GBasic.GTicketCodeUsage, _
                                   ByRef LinkTicketType As GDeclaration.ELinkTicketType, _
                                   ByRef OnePrinting As GBasic.GBBoolean, _
                                   ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, _
                                   ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean
        Dim Ticket As New GBasic.GTicketCodeUsage(CompanyCode.Value, Code.Value, MinUnit)
        ' GCodeAndCompany takes the code first and then the company, so the reserved group's value
        ' is the code and this ticket's company is the company.
        Dim CodeAndCompany As New GBasic.GCodeAndCompany(GGlobal.GDI.ReservedPriceGroup.Value, CompanyCode.Value)

        FindLinkTicket = GGlobal.MTicket.FindLinkTicket(CodeAndCompany, Ticket, LinkKey, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
    End Function


    ''' <summary>
    ''' Attaches the more-info keyed by MoreInfoKey to this ticket's reserved-group row with the
    ''' given flags, date window, use and order. It returns False without linking when the row is
    ''' missing.
    ''' </summary>
    Public Function LinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany, _
                                 ByVal Store As GBasic.GBBoolean, ByVal Obligatory As GBasic.GBBoolean, _
                                 ByVal StartDate As GBasic.GBDate, ByVal EndDate As GBasic.GBDate, _
                                 ByVal Use As Short, ByVal Order As Short, _
                                 ByVal ApplyForAll As GBasic.GBBoolean, _
                                 ByVal GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket, bResult As Boolean

        bResult = True
        If bResult Then bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.LinkMoreInfo(TicketT, MoreInfoKey, _
                                                              Store, Obligatory, StartDate, EndDate, _
                                                              Use, Order, ApplyForAll, GCommit)

        LinkMoreInfo = bResult
    End Function

    ''' <summary>
    ''' Resolves the row the same way as LinkMoreInfo, but identifies the more-info by the GMoreInfo
    ''' object instead of a key.
    ''' </summary>
    Public Function UpdateLinkMoreInfo(ByRef MoreInfo As GMoreInfo, _
                                       ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, _
                                       ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, _
                                       ByRef Use As Short, ByRef Order As Short, _
                                       ByVal ApplyForAll As GBasic.GBBoolean, _
                                       ByRef GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket, bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)
        If bResult Then bResult = GGlobal.MTicket.UpdateLinkMoreInfo(TicketT, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll, GCommit)

        UpdateLinkMoreInfo = bResult
    End Function

    ''' <summary>
    ''' Finds one more-info link for this ticket, preferring PriceGroup when this ticket has a row
    ''' there and otherwise using the reserved group. The lookup itself goes through
    ''' GGlobal.MMoreInfo, not MTicket.
    ''' </summary>
    Public Function FindLinkMoreInfoInPG(ByVal PriceGroup As GPriceGroup, _
                                         ByVal MoreInfoCompanyCode As GBasic.GBString, _
                                         ByVal MoreInfoCode As GBasic.GBString, _
                                         ByRef MoreInfo As GData.GMoreInfo, _
                                         ByRef Store As GBasic.GBBoolean, _
                                         ByRef Obligatory As GBasic.GBBoolean, _
                                         ByRef StartDate As GBasic.GBDate, _
                                         ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        Dim Ticket As New GBasic.GTicketCodeUsage(CompanyCode.Value, Code.Value, MinUnit)
        ' Builds the key in code-then-company order from the two separate arguments.
        Dim MoreInfoKey As New GBasic.GCodeAndCompany(MoreInfoCode.Value, MoreInfoCompanyCode.Value)
        Dim CodeAndCompany As GBasic.GCodeAndCompany
        Dim TicketT As New GParamTicket

        If GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT) Then
            ' The price-group key uses the same code-then-company order.
            CodeAndCompany = New GBasic.GCodeAndCompany(PriceGroup.Code.Value, PriceGroup.CompanyCode.Value)
        Else
            CodeAndCompany = New GBasic.GCodeAndCompany(GGlobal.GDI.ReservedPriceGroup.Value, mvarCompanyCode.Value)
        End If
        FindLinkMoreInfoInPG = GGlobal.MMoreInfo.FindTicketLinkMoreInfo(CodeAndCompany, Ticket, MoreInfoKey, _
                                 MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
    End Function

    ''' <summary>
    ''' Reserved-group-only counterpart of FindLinkMoreInfoInPG, built from the same kind of keys.
    ''' </summary>
    Public Function FindLinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByRef MoreInfo As GMoreInfo, _
                                     ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, _
                                     ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, _
                                     ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        Dim Ticket As New GBasic.GTicketCodeUsage(CompanyCode.Value, Code.Value, MinUnit)
        Dim CodeAndCompany As New GBasic.GCodeAndCompany(GGlobal.GDI.ReservedPriceGroup.Value, mvarCompanyCode.Value)
        FindLinkMoreInfo = GGlobal.MMoreInfo.FindTicketLinkMoreInfo(CodeAndCompany, Ticket, MoreInfoKey, _
                                 MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
    End Function

    ''' <summary>
    ''' Starts iterating this ticket's more-info links in the reserved price group; follow with
    ''' FindNextLinkMoreInfo.
    ''' </summary>
    Public Function FindFirstLinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, _
                                     ByRef Obligatory As GBasic.GBBoolean, _
                                     ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, _
                                     ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        Dim Ticket As New GBasic.GTicketCodeUsage(CompanyCode.Value, Code.Value, MinUnit)
        FindFirstLinkMoreInfo = GGlobal.MMoreInfo.FindFirstTicketLinkMoreInfo(mvarCompanyCode, _
                                          GGlobal.GDI.ReservedPriceGroup, _
                                          Ticket, _
                                          MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
    End Function

    ''' <summary>
    ''' Applies the same price-group preference and reserved-group fallback as
    ''' FindFirstLinkTicketInPG to more-info links.
    ''' </summary>
    Public Function FindFirstLinkMoreInfoInPG(ByVal PriceGroup As GPriceGroup, ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, _
                                     ByRef Obligatory As GBasic.GBBoolean, _
                                     ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, _
                                     ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        Dim Ticket As New GBasic.GTicketCodeUsage(CompanyCode.Value, Code.Value, MinUnit)
        Dim TicketT As New GParamTicket

        If GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT) Then
            FindFirstLinkMoreInfoInPG = GGlobal.MMoreInfo.FindFirstTicketLinkMoreInfo(PriceGroup.CompanyCode, _
                                              PriceGroup.Code, _
                                              Ticket, _
                                              MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
        Else
            FindFirstLinkMoreInfoInPG = GGlobal.MMoreInfo.FindFirstTicketLinkMoreInfo(mvarCompanyCode, _
                                                              GGlobal.GDI.ReservedPriceGroup, _
                                                              Ticket, _
                                                              MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
        End If
    End Function

    ''' <summary>
    ''' FindNextLinkMoreInfo and FindNextLinkMoreInfoInPG make the same call. Neither takes a price
    ''' group, so both continue from the preceding FindFirst call.
    ''' </summary>
    Public Function FindNextLinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, _
                                         ByRef Obligatory As GBasic.GBBoolean, _
                                         ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, _
                                         ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        FindNextLinkMoreInfo = GGlobal.MMoreInfo.FindNextTicketLinkMoreInfo(Me, MoreInfo, Store, Obligatory, _
                                                                   StartDate, EndDate, Use, Order, ApplyForAll)
    End Function

    Public Function FindNextLinkMoreInfoInPG(ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, _
                                         ByRef Obligatory As GBasic.GBBoolean, _
                                         ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, _
                                         ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        FindNextLinkMoreInfoInPG = GGlobal.MMoreInfo.FindNextTicketLinkMoreInfo(Me, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
    End Function

    ''' <summary>
    ''' Removes the more-info keyed by MoreInfoKey from this ticket's reserved-group row. It returns
    ''' False without an unlink call when the row is missing.
    ''' </summary>
    Public Function UnLinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByRef GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.UnLinkMoreInfo(TicketT, MoreInfoKey, GCommit)

        UnLinkMoreInfo = bResult

    End Function

    ''' <summary>
    ''' Always calculates in the reserved price group, using the TicketUsage argument as the
    ''' usage.
    ''' </summary>
    Public Function CalculateStopValidityDate(ByRef StartValidityDate As GBasic.GBDate, ByRef TicketUsage As Short, ByRef StopValidityDate As GBasic.GBDate) As Boolean
        ' Passes this ticket's company as the reserved group's company, matching the key that the
        ' FindParamTicket lookups elsewhere in the class use.
        CalculateStopValidityDate = GGlobal.MTicket.CalculateStopValidityDate(mvarCompanyCode, _
                                          GGlobal.GDI.ReservedPriceGroup, _
                                          Me, StartValidityDate, TicketUsage, StopValidityDate)
    End Function

    ''' <summary>
    ''' Prefers PriceGroup when this ticket has a row there, otherwise the reserved group. The
    ''' MinUnit parameter hides the MinUnit property: the row lookup uses the backing field
    ''' mvarMinUnit, while the parameter value goes to the calculation.
    ''' </summary>
    Public Function CalculateStopValidityDateInPG(ByVal PriceGroup As GPriceGroup, _
                                          ByVal StartValidityDate As GBasic.GBDate, ByVal MinUnit As Short, _
                                          ByRef StopValidityDate As GBasic.GBDate) As Boolean
        Dim TicketT As New GParamTicket

        If GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT) Then
            CalculateStopValidityDateInPG = GGlobal.MTicket.CalculateStopValidityDate(PriceGroup.CompanyCode, _
                                              PriceGroup.Code, _
                                              Me, StartValidityDate, _
                                              MinUnit, StopValidityDate)
        Else
            CalculateStopValidityDateInPG = GGlobal.MTicket.CalculateStopValidityDate(mvarCompanyCode, _
                                              GGlobal.GDI.ReservedPriceGroup, _
                                              Me, StartValidityDate, _
                                              MinUnit, StopValidityDate)
        End If
    End Function

    ''' <summary>
    ''' Deletes this ticket's printing formats of type PFType through its reserved-group row.
    ''' Without that row it returns False.
    ''' </summary>
    Public Function DeleteAllPrintingFormats(ByVal PFType As GDeclaration.EPFType, ByVal GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.DeleteAllPrintingFormats(TicketT, PFType, GCommit)

        DeleteAllPrintingFormats = bResult
    End Function

    ''' <summary>
    ''' Passes Me directly, without the reserved-group row lookup that DeleteAllPrintingFormats
    ''' performs.
    ''' </summary>
    Public Function DeleteAllPrintMaskForTicket(ByVal gcommit As Boolean) As Boolean
        Return GGlobal.MTicket.DeleteAllPrintMaskForTicket(Me, gcommit)
    End Function

    ''' <summary>
    ''' Uses the same two-row pattern as CopyMoreInfos: the source row is resolved first, then this
    ''' ticket's row, and this ticket's row is passed first to the copy.
    ''' </summary>
    Public Function CopyPrintingFormats(ByVal CopyTicket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim TicketT0 As New GParamTicket, TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(CopyTicket.CompanyCode, GGlobal.GDI.ReservedPriceGroup, CopyTicket.CompanyCode, CopyTicket.Code, CopyTicket.MinUnit, TicketT0)

        If bResult Then bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.CopyPrintingFormats(TicketT, TicketT0, GCommit)

        CopyPrintingFormats = bResult
    End Function

    ''' <summary>
    ''' Links printing format PFCompanyCode/PFCode of type PFType to this ticket's reserved-group
    ''' row. It returns False when that row is missing.
    ''' </summary>
    Public Function LinkPrintingFormat(ByVal PFType As GDeclaration.EPFType, ByVal PFCompanyCode As GBasic.GBString, ByVal PFCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.LinkPrintingFormat(TicketT, PFType, PFCompanyCode, PFCode, GCommit)

        LinkPrintingFormat = bResult

    End Function

    ''' <summary>
    ''' Reserved-group lookup for the given support and printer type. FormatType and PrintingFormat
    ''' are passed ByRef to MTicket.FindPrintingFormat together with Me.
    ''' </summary>
    Public Function FindPrintingFormat(ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByVal PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef FormatType As GDeclaration.EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        FindPrintingFormat = GGlobal.MTicket.FindPrintingFormat(mvarCompanyCode, _
                                     GGlobal.GDI.ReservedPriceGroup, _
                                     Me, SupportCompanyCode, SupportCode, _
                                     PrinterTypeCode, FormatType, PrintingFormat)
    End Function

    ''' <summary>
    ''' Uses PriceGroup when this ticket has a row there, otherwise the reserved group under this
    ''' ticket's company.
    ''' </summary>
    Public Function FindPrintingFormatInPG(ByVal PriceGroup As GPriceGroup, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByVal PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef PrintingFormatType As GDeclaration.EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Dim TicketT As New GParamTicket

        If GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT) Then
            FindPrintingFormatInPG = GGlobal.MTicket.FindPrintingFormat(PriceGroup.CompanyCode, _
                                                PriceGroup.Code, Me, _
                                                SupportCompanyCode, SupportCode, _
                                                PrinterTypeCode, PrintingFormatType, PrintingFormat)
        Else

            FindPrintingFormatInPG = GGlobal.MTicket.FindPrintingFormat(mvarCompanyCode, _
                                                GGlobal.GDI.ReservedPriceGroup, Me, _
                                                SupportCompanyCode, SupportCode, _
                                                PrinterTypeCode, PrintingFormatType, PrintingFormat)
        End If
    End Function


    ''' <summary>
    ''' Tests whether the printing format is linked to this ticket. When the ticket has a row in the
    ''' given group, only that group is searched and a miss there returns False. The reserved group
    ''' is consulted only when no such row exists.
    ''' </summary>
    Public Function FindLinkPrintingFormatInPG(ByVal PriceGroup_CompanyCode As GBasic.GBString, _
                                               ByVal PriceGroup_Code As GBasic.GBString, _
                                               ByVal PFType As GDeclaration.EPFType, _
                                               ByVal PFCompanyCode As GBasic.GBString, ByVal PFCode As GBasic.GBString) As Boolean
        Dim TicketT As New GParamTicket, bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(PriceGroup_CompanyCode, PriceGroup_Code, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        ' A single-line If continued with an underscore: the Else belongs to the same statement.
        If bResult Then bResult = GGlobal.MTicket.FindLinkPrintingFormat(TicketT, PFType, PFCompanyCode, PFCode) _
            Else bResult = FindLinkPrintingFormat(PFType, PFCompanyCode, PFCode)

        FindLinkPrintingFormatInPG = bResult
    End Function

    ''' <summary>
    ''' Reserved-group test for a printing-format link. A missing row gives False, the same result
    ''' as an absent link.
    ''' </summary>
    Public Function FindLinkPrintingFormat(ByVal PFType As GDeclaration.EPFType, ByVal PFCompanyCode As GBasic.GBString, ByVal PFCode As GBasic.GBString) As Boolean
        Dim TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.FindLinkPrintingFormat(TicketT, PFType, PFCompanyCode, PFCode)

        FindLinkPrintingFormat = bResult
    End Function

    ''' <summary>
    ''' Deletes supports of SupportType through this ticket's reserved-group row; both arguments are
    ''' passed ByRef to MTicket.
    ''' </summary>
    Public Function DeleteAllSupports(ByRef SupportType As GDeclaration.ETicketSupportType, ByRef GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.DeleteAllSupports(TicketT, SupportType, GCommit)

        DeleteAllSupports = bResult
    End Function

    ''' <summary>
    ''' Passes Me directly, without the reserved-group row lookup that DeleteAllSupports performs.
    ''' </summary>
    Public Function DeleteAllMediaForTicket(ByVal gcommit As Boolean) As Boolean
        Return GGlobal.MTicket.DeleteAllMediaForTicket(Me, gcommit)
    End Function

    ''' <summary>
    ''' Uses the same two-row pattern as CopyMoreInfos, then calls MTicket.CopySupports.
    ''' </summary>
    Public Function CopySupports(ByVal CopyTicket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim TicketT0 As New GParamTicket, TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(CopyTicket.CompanyCode, GGlobal.GDI.ReservedPriceGroup, CopyTicket.CompanyCode, CopyTicket.Code, CopyTicket.MinUnit, TicketT0)

        If bResult Then bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.CopySupports(TicketT, TicketT0, GCommit)

        CopySupports = bResult
    End Function

    ''' <summary>
    ''' Links support SupportCompanyCode/SupportCode of SupportType to this ticket's reserved-group
    ''' row. It returns False when that row is missing.
    ''' </summary>
    Public Function LinkSupport(ByVal SupportType As GDeclaration.ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Dim TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.LinkSupport(TicketT, SupportType, SupportCompanyCode, SupportCode, GCommit)

        LinkSupport = bResult
    End Function


    ''' <summary>
    ''' Fills Supports from the given group's row when it exists, and otherwise through
    ''' FindAllSupports in the reserved group. If the reserved row is also missing, the result is
    ''' False and Supports is never handed to MTicket.
    ''' </summary>
    Public Function FindAllSupportsInPG(ByVal PriceGroup_CompanyCode As GBasic.GBString, ByVal PriceGroup_Code As GBasic.GBString, _
                                        ByVal SupportType As GDeclaration.ETicketSupportType, _
                                        ByRef Supports As List(Of GSupport)) As Boolean
        Dim TicketT As New GParamTicket

        If GGlobal.MTicket.FindParamTicket(PriceGroup_CompanyCode, PriceGroup_Code, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT) Then
            FindAllSupportsInPG = GGlobal.MTicket.FindAllSupports(TicketT, SupportType, Supports)
        Else

            FindAllSupportsInPG = FindAllSupports(SupportType, Supports)
        End If
    End Function

    Public Function FindAllSupports(ByVal SupportType As GDeclaration.ETicketSupportType, _
                                             ByRef Supports As List(Of GSupport)) As Boolean
        Dim TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.FindAllSupports(TicketT, SupportType, Supports)

        FindAllSupports = bResult
    End Function

    ''' <summary>
    ''' Like FindLinkPrintingFormatInPG: an existing row in the given group is searched alone, and
    ''' the reserved group is tried only when that row is missing.
    ''' </summary>
    Public Function FindLinkSupportInPG(ByVal PriceGroup_CompanyCode As GBasic.GBString, ByVal PriceGroup_Code As GBasic.GBString, _
                                         ByVal SupportType As GDeclaration.ETicketSupportType, _
                                         ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString) As Boolean
        Dim TicketT As New GParamTicket, bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(PriceGroup_CompanyCode, PriceGroup_Code, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.FindLinkSupport(TicketT, SupportType, SupportCompanyCode, SupportCode) _
            Else bResult = FindLinkSupport(SupportType, SupportCompanyCode, SupportCode)

        FindLinkSupportInPG = bResult
    End Function

    ''' <summary>
    ''' Reserved-group test for a support link. A missing row gives False, the same result as an
    ''' absent link.
    ''' </summary>
    Public Function FindLinkSupport(ByVal SupportType As GDeclaration.ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString) As Boolean
        Dim TicketT As New GParamTicket
        Dim bResult As Boolean

        bResult = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, TicketT)

        If bResult Then bResult = GGlobal.MTicket.FindLinkSupport(TicketT, SupportType, SupportCompanyCode, SupportCode)

        FindLinkSupport = bResult
    End Function



    ''' <summary>
    ''' Order matters here. Mandatory must pass before a code is generated, because generation reads
    ''' the product type, customer type and unit codes that Mandatory guarantees are filled. A
    ''' generated code stays in mvarCode even if the later unit or overlap checks fail.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        Dim bResult As Boolean

        bResult = Mandatory()
        ' Only an empty code is generated; a code supplied by the caller is kept as is.
        If bResult AndAlso (mvarCode.Value = "") Then
            ' Shortcut when each of the three codes is one character long: they are joined in
            ' product, customer, unit order, so A, B and C give ABC. The operator is And, not
            ' AndAlso, so all three lengths are evaluated.
            If (ProductType_Code.Value.Length = 1) And (CustomerType_Code.Value.Length = 1) And (Unit_Code.Value.Length = 1) Then
                mvarCode.Value = ProductType_Code.Value + CustomerType_Code.Value + Unit_Code.Value
            Else
                ' Otherwise builds key-only objects for the company, product type, customer type
                ' and unit (the unit as a GValidity) and hands them to
                ' GCodeGenerator.GetTicketCode along with mvarCode.Value. A False from it fails
                ' the whole validation.
                Dim Company As New GData.GCompany
                Dim ProductType As New GData.GProductType
                Dim CustomerType As New GData.GCustomerType
                Dim Unit As New GData.GValidity

                Company.Code.Value = mvarCompanyCode.Value
                ProductType.CompanyCode.Value = mvarProductType_CompanyCode.Value
                ProductType.Code.Value = mvarProductType_Code.Value

                CustomerType.CompanyCode.Value = mvarCustomerType_CompanyCode.Value
                CustomerType.Code.Value = mvarCustomerType_Code.Value

                Unit.CompanyCode.Value = mvarUnit_CompanyCode.Value
                Unit.Code.Value = mvarUnit_Code.Value


                bResult = GCodeGenerator.GetTicketCode(Company, ProductType, CustomerType, Unit, mvarCode.Value)
            End If
        End If
        ' The unit range is checked first, and the overlap count runs only when the range is
        ' consistent.
        If bResult Then bResult = ValidateMinMaxUnit()
        If bResult Then bResult = ValidateOverlap()

        ValidateAddNew = bResult
    End Function

    ''' <summary>
    ''' Accepts every ticket; Delete relies on this returning True.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Dim bResult As Boolean

        bResult = True
        ValidateDelete = bResult
    End Function

    ''' <summary>
    ''' Runs the same checks as ValidateAddNew without code generation, so an empty code is not
    ''' filled in on update. On success it stamps UpdateDate with the current time.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim bResult As Boolean

        bResult = Mandatory()
        If bResult Then bResult = ValidateMinMaxUnit()
        If bResult Then bResult = ValidateOverlap()
        If bResult Then UpdateDate.Value = Now

        ValidateUpdate = bResult
    End Function

    ''' <summary>
    ''' Unlike Mandatory, every check here runs even after one fails, so a single call can record up
    ''' to three errors through Error.Init. The result is False if any check failed.
    ''' </summary>
    Private Function ValidateLinkPackage(ByRef Ticket As GTicket) As Boolean
        Dim bResult As Boolean

        bResult = True

        If mvarTType <> GDeclaration.ETicketType.ETTPackage Then
            ' The detail text joins company, code and Str(MinUnit) with spaces. Str puts a leading
            ' space before non-negative numbers, so company C, code X and unit 1 give "C X  1"
            ' with two spaces before the unit.
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EValidateLinkPackage1, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "ValidateLinkPackage", _
                                    mvarCompanyCode.Value & " " & _
                                    mvarCode.Value & " " & _
                                    Str(mvarMinUnit))
            bResult = False
        End If

        If Ticket.TType <> GDeclaration.ETicketType.ETTSimpleTicket Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EValidateLinkPackage2, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "ValidateLinkPackage", _
                                    Ticket.CompanyCode.Value & " " & _
                                    Ticket.Code.Value & " " & _
                                    Str(Ticket.MinUnit))
            bResult = False
        End If

        ' The package and its component must share a company, and only the two company codes go
        ' into the message.
        If mvarCompanyCode.Value <> Ticket.CompanyCode.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EValidateLinkPackage3, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "ValidateLinkTicket", _
                                    mvarCompanyCode.Value & " " & _
                                    Ticket.CompanyCode.Value)
            bResult = False
        End If

        ValidateLinkPackage = bResult
    End Function


    ''' <summary>
    ''' Checks required fields in a fixed order and reports only the first one missing: each later
    ''' test starts with bResult, so none can fire after a failure. The order is company code,
    ''' label, type and price mode, then product type, customer type and unit, with the code checked
    ''' before the company code for each.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim bResult As Boolean

        bResult = True
        If bResult And (mvarCompanyCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EMandatoryCompanyCode, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "Mandatory")
            bResult = False
        End If
        If bResult And (mvarLabel.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                          MyDomain, _
                                          EError.EMandatoryLabel, _
                                          GBasic.GDeclaration.EErrorLevel.ELError, _
                                          "GTicket", "Mandatory")
            bResult = False
        End If
        ' A new ticket starts with TType ETTNone, so this check fails until a type is set.
        ' PriceMode starts at ETPMAutomaticPrice and passes its check.
        If bResult And (mvarTType = GDeclaration.ETicketType.ETTNone) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EMandatoryType, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "Mandatory")
            bResult = False
        End If
        If bResult And (mvarPriceMode = GDeclaration.ETicketPriceMode.ETPMNone) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EMandatoryPriceMode, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "Mandatory")
            bResult = False
        End If
        If bResult And (mvarProductType_Code.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EMandatoryProductTypeCode, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "Mandatory")
            bResult = False
        End If
        ' A missing product type company code is reported with the same EMandatoryProductTypeCode
        ' as a missing product type code. The customer type and unit pairs below follow the same
        ' pattern.
        If bResult And (mvarProductType_CompanyCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EMandatoryProductTypeCode, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "Mandatory")
            bResult = False
        End If
        If bResult And (mvarCustomerType_Code.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EMandatoryCustomerTypeCode, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "Mandatory")
            bResult = False
        End If
        If bResult And (mvarCustomerType_CompanyCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EMandatoryCustomerTypeCode, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "Mandatory")
            bResult = False
        End If
        If bResult And (mvarUnit_Code.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EMandatoryUnitCode, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "Mandatory")
            bResult = False
        End If
        If bResult And (mvarUnit_CompanyCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EMandatoryUnitCode, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "Mandatory")
            bResult = False
        End If

        Mandatory = bResult
    End Function

    ''' <summary>
    ''' Only simple tickets are checked; every other type passes. MTicket.CountOverlapTicket writes
    ''' the number of overlapping tickets into iCount, and any non-zero count records
    ''' EValidateOverlap. If the count call itself returns False with iCount still 0, the method
    ''' returns False without recording an error here.
    ''' </summary>
    Private Function ValidateOverlap() As Boolean
        Dim bResult As Boolean
        Dim iCount As Short

        bResult = True
        iCount = 0
        If mvarTType = GDeclaration.ETicketType.ETTSimpleTicket Then
            bResult = GGlobal.MTicket.CountOverlapTicket(Me, iCount)
            If iCount <> 0 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                        MyDomain, _
                                        EError.EValidateOverlap, _
                                        GBasic.GDeclaration.EErrorLevel.ELError, _
                                        "GTicket", "ValidateOverlap")
                bResult = False
            End If
        End If
        ValidateOverlap = bResult

    End Function

    ''' <summary>
    ''' Both checks always run, so a package with MinUnit above MaxUnit records two errors. A
    ''' package's range must be exactly 1..1: MinUnit 1 with MaxUnit 2 fails through the second
    ''' operand, and MinUnit 2 with MaxUnit 2 fails through the first.
    ''' </summary>
    Private Function ValidateMinMaxUnit() As Boolean
        Dim bResult As Boolean

        bResult = True
        If mvarMinUnit > mvarMaxUnit Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EValidateMinMaxUnit, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "ValidateMinMaxUnit")
            bResult = False
        End If
        If ((mvarTType = GDeclaration.ETicketType.ETTPackage) AndAlso ((mvarMinUnit <> 1) Or (mvarMinUnit <> mvarMaxUnit))) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                    MyDomain, _
                                    EError.EValidateMinMaxUnitEq, _
                                    GBasic.GDeclaration.EErrorLevel.ELError, _
                                    "GTicket", "ValidateMinMaxUnit")
            bResult = False
        End If

        ValidateMinMaxUnit = bResult
    End Function

    Dim mvarEndValidityReference_Code As New GBasic.GBString

    ''' <summary>
    ''' Like most properties below, the getter returns the stored wrapper object itself and the
    ''' setter replaces it. Changing .Value on the returned object therefore changes this ticket,
    ''' which is how ValidateUpdate stamps UpdateDate.
    ''' </summary>
    Public Property EndValidityReference_Code() As GBasic.GBString
        Get
            Return mvarEndValidityReference_Code
        End Get
        Set(Value As GBasic.GBString)
            mvarEndValidityReference_Code = Value
        End Set
    End Property

    Dim mvarEndValidityReference_CompanyCode As New GBasic.GBString

    Public Property EndValidityReference_CompanyCode() As GBasic.GBString
        Get
            Return mvarEndValidityReference_CompanyCode
        End Get
        Set(Value As GBasic.GBString)
            mvarEndValidityReference_CompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to True by the constructor, as is TomorrowSaleAllowed; the other flags in this group
    ''' start False.
    ''' </summary>
    Dim mvarLinkedCancelable As New GBasic.GBBoolean
    Public Property LinkedCancelable() As GBasic.GBBoolean
        Get
            Return mvarLinkedCancelable
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarLinkedCancelable = Value
        End Set
    End Property

    Dim mvarDepositRequired As New GBasic.GBBoolean

    Public Property DepositRequired() As GBasic.GBBoolean
        Get
            Return mvarDepositRequired
        End Get
        Set(Value As GBasic.GBBoolean)
            mvarDepositRequired = Value
        End Set
    End Property

    Dim mvarTomorrowSaleAllowed As New GBasic.GBBoolean

    Public Property TomorrowSaleAllowed() As GBasic.GBBoolean
        Get
            Return mvarTomorrowSaleAllowed
        End Get
        Set(Value As GBasic.GBBoolean)
            mvarTomorrowSaleAllowed = Value
        End Set
    End Property

    Dim mvarB2CRequired As New GBasic.GBBoolean
    Public Property B2CRequired() As GBasic.GBBoolean
        Get
            Return mvarB2CRequired
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarB2CRequired = Value
        End Set
    End Property

    Dim mvarDepositAllowed As New GBasic.GBBoolean
    Public Property DepositAllowed() As GBasic.GBBoolean
        Get
            Return mvarDepositAllowed
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDepositAllowed = Value
        End Set
    End Property

    ''' <summary>
    ''' Not assigned in Class_Initialize_Renamed, so it starts as the GBString from its own New
    ''' initializer.
    ''' </summary>
    Dim mvarExternalRef As New GBasic.GBString
    Public Property ExternalRef() As GBasic.GBString
        Get
            Return mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to a null date by the constructor through SetDateNull.
    ''' </summary>
    Dim mvarValidityDate As New GBasic.GBDate
    Public Property ValidityDate() As GBasic.GBDate
        Get
            ValidityDate = mvarValidityDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarValidityDate = Value
        End Set
    End Property

    Dim mvarEndSeason As New GBasic.GBBoolean
    Public Property EndSeason() As GBasic.GBBoolean
        Get
            EndSeason = mvarEndSeason
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarEndSeason = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at construction time and is set to Now each time ValidateUpdate passes.
    ''' </summary>
    Dim mvarUpdateDate As New GBasic.GBDate
    Public Property UpdateDate() As GBasic.GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to construction time; nothing in this class changes it afterwards.
    ''' </summary>
    Dim mvarInsertDate As New GBasic.GBDate
    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    ''' <summary>
    ''' When this is False, ValidateSale rejects the ticket outright without recording an error. It
    ''' defaults to True.
    ''' </summary>
    Dim mvarValid As New GBasic.GBBoolean
    Public Property Valid() As GBasic.GBBoolean
        Get
            Valid = mvarValid
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarValid = Value
        End Set
    End Property

    Dim mvarDiscount As New GBasic.GBBoolean
    Public Property Discount() As GBasic.GBBoolean
        Get
            Discount = mvarDiscount
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDiscount = Value
        End Set
    End Property

    Dim mvarProrataPrice As New GBasic.GBBoolean
    Public Property ProrataPrice() As GBasic.GBBoolean
        Get
            ProrataPrice = mvarProrataPrice
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarProrataPrice = Value
        End Set
    End Property

    Dim mvarDefaultPrice As New GBasic.GBBoolean
    Public Property DefaultPrice() As GBasic.GBBoolean
        Get
            DefaultPrice = mvarDefaultPrice
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDefaultPrice = Value
        End Set
    End Property

    Dim mvarDuplicate As New GBasic.GBBoolean
    Public Property Duplicate() As GBasic.GBBoolean
        Get
            Duplicate = mvarDuplicate
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDuplicate = Value
        End Set
    End Property

    ''' <summary>
    ''' Mandatory rejects ETPMNone; the constructor sets ETPMAutomaticPrice.
    ''' </summary>
    Dim mvarPriceMode As GDeclaration.ETicketPriceMode
    Public Property PriceMode() As GDeclaration.ETicketPriceMode
        Get
            PriceMode = mvarPriceMode
        End Get
        Set(ByVal Value As GDeclaration.ETicketPriceMode)
            mvarPriceMode = Value
        End Set
    End Property

    Dim mvarOnePrinting As New GBasic.GBBoolean
    Public Property OnePrinting() As GBasic.GBBoolean
        Get
            OnePrinting = mvarOnePrinting
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarOnePrinting = Value
        End Set
    End Property

    Dim mvarPrintable As New GBasic.GBBoolean
    Public Property Printable() As GBasic.GBBoolean
        Get
            Printable = mvarPrintable
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarPrintable = Value
        End Set
    End Property

    ''' <summary>
    ''' Drives several rules. Mandatory rejects ETTNone, ValidateOverlap checks only
    ''' ETTSimpleTicket, ValidateMinMaxUnit forces 1..1 for ETTPackage, and ValidateLinkPackage
    ''' needs a package on Me and a simple ticket as the component.
    ''' </summary>
    Dim mvarTType As GDeclaration.ETicketType
    Public Property TType() As GDeclaration.ETicketType
        Get
            TType = mvarTType
        End Get
        Set(ByVal Value As GDeclaration.ETicketType)
            mvarTType = Value
        End Set
    End Property

    Dim mvarVariableSupport As New GBasic.GBBoolean
    Public Property VariableSupport() As GBasic.GBBoolean
        Get
            VariableSupport = mvarVariableSupport
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarVariableSupport = Value
        End Set
    End Property

    Dim mvarDurationUnit As GDeclaration.ERefUnit
    Public Property DurationUnit() As GDeclaration.ERefUnit
        Get
            DurationUnit = mvarDurationUnit
        End Get
        Set(ByVal Value As GDeclaration.ERefUnit)
            mvarDurationUnit = Value
        End Set
    End Property

    Dim mvarDuration As New GBasic.GBDouble
    Public Property Duration() As GBasic.GBDouble
        Get
            Duration = mvarDuration
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarDuration = Value
        End Set
    End Property

    Dim mvarWithoutUsage As New GBasic.GBBoolean
    Public Property WithoutUsage() As GBasic.GBBoolean
        Get
            WithoutUsage = mvarWithoutUsage
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarWithoutUsage = Value
        End Set
    End Property

    Dim mvarValidityDateType As GDeclaration.EValidityDateMode
    Public Property ValidityDateType() As GDeclaration.EValidityDateMode
        Get
            ValidityDateType = mvarValidityDateType
        End Get
        Set(ByVal Value As GDeclaration.EValidityDateMode)
            mvarValidityDateType = Value
        End Set
    End Property

    ''' <summary>
    ''' Required by Mandatory. ToString shows it according to the company's data presentation, and
    ''' FindBestLabel falls back to it when no localized label exists.
    ''' </summary>
    Dim mvarLabel As New GBasic.GBString
    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' Upper end of the unit range; it must not be below MinUnit. MakeItemListWithoutCode expands
    ''' MinUnit..MaxUnit into one entry per unit.
    ''' </summary>
    Dim mvarMaxUnit As Short
    Public Property MaxUnit() As Short
        Get
            MaxUnit = mvarMaxUnit
        End Get
        Set(ByVal Value As Short)
            mvarMaxUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Part of the ticket key with CompanyCode and Code. Every parameter-row and label lookup in
    ''' this class uses it, so changing it on a loaded ticket redirects those lookups.
    ''' </summary>
    Dim mvarMinUnit As Short

    Public Property MinUnit() As Short
        Get
            MinUnit = mvarMinUnit
        End Get
        Set(ByVal Value As Short)
            mvarMinUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled by ValidateAddNew when left empty; together with CompanyCode and MinUnit it forms the
    ''' key.
    ''' </summary>
    Dim mvarCode As New GBasic.GBString
    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Also serves as the reserved price group's company in each reserved-group lookup, so a ticket
    ''' is looked up in the reserved group under its own company.
    ''' </summary>
    Dim mvarCompanyCode As New GBasic.GBString
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Dim mvarTax_CompanyCode As New GBasic.GBString
    Public Property Tax_CompanyCode() As GBasic.GBString
        Get
            Tax_CompanyCode = mvarTax_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTax_CompanyCode = Value
        End Set
    End Property

    Dim mvarTaxCode As New GBasic.GBString
    Public Property TaxCode() As GBasic.GBString
        Get
            TaxCode = mvarTaxCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTaxCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1; nothing in this class reads it.
    ''' </summary>
    Dim mvarStatus As Byte
    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Required by Mandatory, and with CustomerType_Code and Unit_Code it is the source of a
    ''' generated Code.
    ''' </summary>
    Dim mvarProductType_Code As New GBasic.GBString
    Public Property ProductType_Code() As GBasic.GBString
        Get
            ProductType_Code = mvarProductType_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarProductType_Code = Value
        End Set
    End Property

    Dim mvarProductType_CompanyCode As New GBasic.GBString
    Public Property ProductType_CompanyCode() As GBasic.GBString
        Get
            ProductType_CompanyCode = mvarProductType_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarProductType_CompanyCode = Value
        End Set
    End Property

    Dim mvarCustomerType_Code As New GBasic.GBString
    Public Property CustomerType_Code() As GBasic.GBString
        Get
            CustomerType_Code = mvarCustomerType_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCustomerType_Code = Value
        End Set
    End Property

    Dim mvarCustomerType_CompanyCode As New GBasic.GBString
    Public Property CustomerType_CompanyCode() As GBasic.GBString
        Get
            CustomerType_CompanyCode = mvarCustomerType_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCustomerType_CompanyCode = Value
        End Set
    End Property

    Dim mvarUnit_Code As New GBasic.GBString
    Public Property Unit_Code() As GBasic.GBString
        Get
            Unit_Code = mvarUnit_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarUnit_Code = Value
        End Set
    End Property

    Dim mvarUnit_CompanyCode As New GBasic.GBString
    Public Property Unit_CompanyCode() As GBasic.GBString
        Get
            Unit_CompanyCode = mvarUnit_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarUnit_CompanyCode = Value
        End Set
    End Property

    Dim mvarCalendar_CompanyCode As New GBasic.GBString
    Public Property Calendar_CompanyCode() As GBasic.GBString
        Get
            Calendar_CompanyCode = mvarCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_CompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' When it is non-empty, ValidateSale requires MTicket.FindPeriodType to find a period type for
    ''' the sale date.
    ''' </summary>
    Dim mvarCalendar_Code As New GBasic.GBString
    Public Property Calendar_Code() As GBasic.GBString
        Get
            Calendar_Code = mvarCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets its Value to 0.
    ''' </summary>
    Dim mvarCalendar_Type As New GBasic.GBEnum
    Public Property Calendar_Type() As GBasic.GBEnum
        Get
            Calendar_Type = mvarCalendar_Type
        End Get
        Set(ByVal Value As GBasic.GBEnum)
            mvarCalendar_Type = Value
        End Set
    End Property

    ''' <summary>
    ''' Held as an Integer while the property exposes ESaleValidityRule, so each get and set
    ''' converts between the two. The constructor does not assign it, so it starts at 0.
    ''' </summary>
    Dim mvarSaleValidityRule As Integer
    Public Property SaleValidityRule() As GDeclaration.ESaleValidityRule
        Get
            Return mvarSaleValidityRule
        End Get
        Set(ByVal Value As GDeclaration.ESaleValidityRule)
            mvarSaleValidityRule = Value
        End Set
    End Property

    Dim mvarSupport_CompanyCode As New GBasic.GBString
    Public Property Support_CompanyCode() As GBasic.GBString
        Get
            Support_CompanyCode = mvarSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSupport_CompanyCode = Value
        End Set
    End Property

    Dim mvarSupport_Code As New GBasic.GBString
    Public Property Support_Code() As GBasic.GBString
        Get
            Support_Code = mvarSupport_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSupport_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' Refund-ticket key fields, exposed by properties further down; the constructor does not
    ''' assign them.
    ''' </summary>
    Dim mvarRefundTicket_CompanyCode As New GBasic.GBString
    Dim mvarRefundTicket_Code As New GBasic.GBString
    Dim mvarRefundTicket_MinUnit As New GBasic.GBInteger

    Dim mvarCRetraining As New GBasic.GBBoolean
    Public Property CRetraining() As GBasic.GBBoolean
        Get
            CRetraining = mvarCRetraining
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCRetraining = Value
        End Set
    End Property

    Dim mvarCRetrainingType As GDeclaration.ERetrainingType
    Public Property CRetrainingType() As GDeclaration.ERetrainingType
        Get
            CRetrainingType = mvarCRetrainingType
        End Get
        Set(ByVal Value As GDeclaration.ERetrainingType)
            mvarCRetrainingType = Value
        End Set
    End Property

    Dim mvarCDuplicate As New GBasic.GBBoolean
    Public Property CDuplicate() As GBasic.GBBoolean
        Get
            CDuplicate = mvarCDuplicate
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCDuplicate = Value
        End Set
    End Property

    Dim mvarCSupport_CompanyCode As New GBasic.GBString
    Public Property CSupport_CompanyCode() As GBasic.GBString
        Get
            CSupport_CompanyCode = mvarCSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCSupport_CompanyCode = Value
        End Set
    End Property

    Dim mvarCSupport_Code As New GBasic.GBString
    Public Property CSupport_Code() As GBasic.GBString
        Get
            CSupport_Code = mvarCSupport_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCSupport_Code = Value
        End Set
    End Property

    Dim mvarCVariableSupport As New GBasic.GBBoolean
    Public Property CVariableSupport() As GBasic.GBBoolean
        Get
            CVariableSupport = mvarCVariableSupport
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCVariableSupport = Value
        End Set
    End Property

    Public Property RefundTicket_CompanyCode() As GBasic.GBString
        Get
            RefundTicket_CompanyCode = mvarRefundTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarRefundTicket_CompanyCode = Value
        End Set
    End Property


    Public Property RefundTicket_Code() As GBasic.GBString
        Get
            RefundTicket_Code = mvarRefundTicket_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarRefundTicket_Code = Value
        End Set
    End Property

    Public Property RefundTicket_MinUnit() As GBasic.GBInteger
        Get
            RefundTicket_MinUnit = mvarRefundTicket_MinUnit
        End Get
        Set(ByVal Value As GBasic.GBInteger)
            mvarRefundTicket_MinUnit = Value
        End Set
    End Property


    Dim mvarReloadGroupTicket_CompanyCode As New GBasic.GBString
    Dim mvarReloadGroupTicket_Code As New GBasic.GBString

    Public Property ReloadGroupTicket_CompanyCode() As GBasic.GBString
        Get
            ReloadGroupTicket_CompanyCode = mvarReloadGroupTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarReloadGroupTicket_CompanyCode = Value
        End Set
    End Property

    Public Property ReloadGroupTicket_Code() As GBasic.GBString
        Get
            ReloadGroupTicket_Code = mvarReloadGroupTicket_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarReloadGroupTicket_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at ETPTNone, and PermissionNumberOfUnits starts at 0.
    ''' </summary>
    Dim mvarPermissionType As GDeclaration.ETicketPermissionType
    Public Property PermissionType() As GDeclaration.ETicketPermissionType
        Get
            PermissionType = mvarPermissionType
        End Get
        Set(ByVal Value As GDeclaration.ETicketPermissionType)
            mvarPermissionType = Value
        End Set
    End Property

    Dim mvarPermissionNumberOfUnits As New GBasic.GBLong
    Public Property PermissionNumberOfUnits() As GBasic.GBLong
        Get
            PermissionNumberOfUnits = mvarPermissionNumberOfUnits
        End Get
        Set(ByVal Value As GBasic.GBLong)
            mvarPermissionNumberOfUnits = Value
        End Set
    End Property

    ''' <summary>
    ''' Contract fields for the over and refund cases. The constructor sets each type to ETPCTNone
    ''' and assigns each code pair.
    ''' </summary>
    Dim mvarPaylaterContractOver_CompanyCode As New GBasic.GBString
    Dim mvarPaylaterContractOver_Code As New GBasic.GBString
    Dim mvarPaylaterContractOver_Type As GDeclaration.ETicketPaylaterContractType

    Dim mvarPaylaterContractRefund_CompanyCode As New GBasic.GBString
    Dim mvarPaylaterContractRefund_Code As New GBasic.GBString
    Dim mvarPaylaterContractRefund_Type As GDeclaration.ETicketPaylaterContractType

    Public Property PaylaterContractOver_Code() As GBasic.GBString
        Get
            PaylaterContractOver_Code = mvarPaylaterContractOver_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractOver_Code = Value
        End Set
    End Property

    Public Property PaylaterContractOver_CompanyCode() As GBasic.GBString
        Get
            PaylaterContractOver_CompanyCode = mvarPaylaterContractOver_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractOver_CompanyCode = Value
        End Set
    End Property

    Public Property PaylaterContractOver_Type() As GDeclaration.ETicketPaylaterContractType
        Get
            PaylaterContractOver_Type = mvarPaylaterContractOver_Type
        End Get
        Set(ByVal Value As GDeclaration.ETicketPaylaterContractType)
            mvarPaylaterContractOver_Type = Value
        End Set
    End Property


    Public Property PaylaterContractRefund_Code() As GBasic.GBString
        Get
            PaylaterContractRefund_Code = mvarPaylaterContractRefund_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractRefund_Code = Value
        End Set
    End Property

    Public Property PaylaterContractRefund_CompanyCode() As GBasic.GBString
        Get
            PaylaterContractRefund_CompanyCode = mvarPaylaterContractRefund_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractRefund_CompanyCode = Value
        End Set
    End Property

    Public Property PaylaterContractRefund_Type() As GDeclaration.ETicketPaylaterContractType
        Get
            PaylaterContractRefund_Type = mvarPaylaterContractRefund_Type
        End Get
        Set(ByVal Value As GDeclaration.ETicketPaylaterContractType)
            mvarPaylaterContractRefund_Type = Value
        End Set
    End Property

    Dim mvarDuplicatePrintingFormat_Code As New GBasic.GBString
    Public Property DuplicatePrintingFormat_Code() As GBasic.GBString
        Get
            Return mvarDuplicatePrintingFormat_Code
        End Get
        Set(Value As GBasic.GBString)
            mvarDuplicatePrintingFormat_Code = Value
        End Set
    End Property

    Dim mvarDuplicatePrintingFormat_CompanyCode As New GBasic.GBString
    Public Property DuplicatePrintingFormat_CompanyCode() As GBasic.GBString
        Get
            Return mvarDuplicatePrintingFormat_CompanyCode
        End Get
        Set(Value As GBasic.GBString)
            mvarDuplicatePrintingFormat_CompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared Private, while the other backing fields use Dim; at class level both mean private.
    ''' The constructor does not set it, so it starts at 0.
    ''' </summary>
    Private mvarSortOrder As Long
    Public Property SortOrder() As Long
        Get
            Return mvarSortOrder
        End Get
        Set(ByVal Value As Long)
            mvarSortOrder = Value
        End Set
    End Property

    Private mvarUsedForStock As New GBasic.GBBoolean
    Public Property UsedForStock() As GBasic.GBBoolean
        Get
            Return mvarUsedForStock
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarUsedForStock = Value
        End Set
    End Property

    ''' <summary>
    ''' A ticket with Valid set to False fails with no Error.Init. With Valid True and no calendar
    ''' code it passes. With a calendar code it passes only when MTicket.FindPeriodType finds a
    ''' period type for date d; otherwise EValidateSale is recorded. The PeriodType found is not
    ''' used further.
    ''' </summary>
    Public Function ValidateSale(ByVal d As GBasic.GBDate) As Boolean
        Dim bResult As Boolean
        Dim PeriodType As New GData.GPeriodType

        bResult = True

        If mvarValid.Value = False Then
            bResult = False
        Else
            If mvarCalendar_Code.Value <> "" Then
                bResult = GGlobal.MTicket.FindPeriodType(Me, d, PeriodType)
                If bResult = False Then
                    GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                            MyDomain, _
                                            EError.EValidateSale, _
                                            GBasic.GDeclaration.EErrorLevel.ELError, _
                                            "GTicket", "ValidateSale")
                End If
            End If
        End If

        ValidateSale = bResult
    End Function

    ''' <summary>
    ''' These helpers only delegate to GGlobal.MTicket with the price group, the cash desk model
    ''' code and Me; nothing is computed here.
    ''' </summary>
    Public Function GetReloadTicketsHSH2(ByVal PriceGroup As GPriceGroup, CashDeskModelCode As String) As GBasic.GItemList
        Return GGlobal.MTicket.GetReloadTicketsHSH2(PriceGroup, CashDeskModelCode, Me)
    End Function

    Public Function GetReloadTicketsSki370(ByVal PriceGroup As GPriceGroup, CashDeskModelCode As String) As GBasic.GItemList
        Return GGlobal.MTicket.GetReloadTicketsSki370(PriceGroup, CashDeskModelCode, Me)
    End Function

    ''' <summary>
    ''' RemainingCredit is passed in, PermissionNumberOfUnits and Amount are passed ByRef, and the
    ''' returned GTicketCodeUsage comes straight from MTicket.
    ''' </summary>
    Public Function GetPaylaterDataHSH2(ByVal PriceGroup As GPriceGroup, ByVal RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBasic.GBDouble) As GBasic.GTicketCodeUsage
        Return GGlobal.MTicket.GetPaylaterDataHSH2(PriceGroup, Me, RemainingCredit, PermissionNumberOfUnits, Amount)
    End Function

    ''' <summary>
    ''' Sets the defaults a new ticket starts with: empty codes and label, unit range 1..1, type
    ''' ETTNone, automatic price mode and status 1. Insert and update dates are set to the current
    ''' time and the validity date to null. Printable, valid, default price, linked cancelable and
    ''' tomorrow sale are switched on. Fields not listed keep the value from their own declaration.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarMinUnit = 1
        mvarMaxUnit = 1
        mvarTType = GDeclaration.ETicketType.ETTNone
        mvarLabel.Value = ""
        mvarValidityDateType = GDeclaration.EValidityDateMode.EVDMUnit
        mvarDurationUnit = GDeclaration.ERefUnit.ERUNone
        mvarWithoutUsage.Value = False
        mvarEndSeason.Value = False
        mvarPriceMode = GDeclaration.ETicketPriceMode.ETPMAutomaticPrice
        mvarTax_CompanyCode.Value = ""
        mvarTaxCode.Value = ""
        mvarStatus = 1
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
        mvarProductType_Code.Value = ""
        mvarProductType_CompanyCode.Value = ""
        mvarCustomerType_Code.Value = ""
        mvarCustomerType_CompanyCode.Value = ""
        mvarUnit_CompanyCode.Value = ""
        mvarUnit_Code.Value = ""
        mvarCalendar_CompanyCode.Value = ""
        mvarCalendar_Code.Value = ""
        mvarSupport_CompanyCode.Value = ""
        mvarSupport_Code.Value = ""
        mvarPrintable.Value = True
        mvarOnePrinting.Value = False
        mvarDuplicate.Value = False
        mvarDefaultPrice.Value = True
        mvarProrataPrice.Value = False
        mvarDiscount.Value = False
        mvarValid.Value = True
        mvarVariableSupport.Value = False
        mvarCalendar_Type.Value = 0
        mvarValidityDate.SetDateNull()
        mvarCRetraining.Value = False
        mvarCRetrainingType = GDeclaration.ERetrainingType.ERTTicket
        mvarCDuplicate.Value = False
        mvarCSupport_CompanyCode.Value = ""
        mvarCSupport_Code.Value = ""
        mvarCVariableSupport.Value = False
        mvarReloadGroupTicket_Code.Value = ""
        mvarPermissionType = GDeclaration.ETicketPermissionType.ETPTNone
        mvarPermissionNumberOfUnits.Value = 0
        mvarPaylaterContractOver_Code.Value = ""
        mvarPaylaterContractOver_CompanyCode.Value = ""
        mvarPaylaterContractOver_Type = GDeclaration.ETicketPaylaterContractType.ETPCTNone
        mvarPaylaterContractRefund_Code.Value = ""
        mvarPaylaterContractRefund_CompanyCode.Value = ""
        mvarPaylaterContractRefund_Type = GDeclaration.ETicketPaylaterContractType.ETPCTNone
        mvarB2CRequired.Value = False
        mvarDepositAllowed.Value = False
        mvarLinkedCancelable.Value = True
        mvarTomorrowSaleAllowed.Value = True
        mvarUsedForStock.Value = False
        mvarDepositRequired.Value = False
    End Sub

    ''' <summary>
    ''' Runs the defaults on every construction. Binary deserialization of a Serializable class does
    ''' not call this constructor, so restored tickets take all their field values from the stream.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Delegates to GGlobal.MTicket.GetTypeOfTicket with TicketGroupCode and Me and returns its
    ''' flag unchanged.
    ''' </summary>
    Public Function GetType_Renamed(ByRef TicketGroupCode As GBasic.GBString) As Boolean
        GetType_Renamed = GGlobal.MTicket.GetTypeOfTicket(TicketGroupCode, Me)
    End Function

    ''' <summary>
    ''' Reads every ticket row of the company and expands each MinUnit..MaxUnit range into one item
    ''' per unit. The item holds the unit-suffixed code, the row's company and the label. A failed
    ''' query returns the empty list.
    ''' </summary>
    Public Shared Function MakeItemListWithoutCode(Company As GData.GCompany, WithSuppliers As Boolean) As GBasic.GItemList
        Dim sSQL As String = "SELECT CompanyCode,Code,MinUnit,MaxUnit,Label FROM Ticket"
        Dim myList = New GBasic.GItemList(WithSuppliers, True)
        Dim rdoResult As GBasic.GMDBResultSet = Nothing

        ' Company.Code.VBtoSQLEgal supplies the text placed right after the column name in the
        ' WHERE clause.
        sSQL = sSQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
        sSQL = sSQL & " ORDER BY Code, MinUnit, CompanyCode"
        Dim bResult As Boolean = GGlobal.MDB.ExecuteQueryWithResultNoNbr(sSQL, rdoResult)
        If bResult Then
            Dim myItem As GBasic.GItem
            Dim sCode As String = Nothing
            Dim sCompanyCode As String = Nothing
            Dim mMinUnit As Short = Nothing
            Dim mMaxUnit As Short
            Dim sLabel As String = Nothing
            While Not rdoResult.EOF()
                sCompanyCode = rdoResult.rdoColumns("CompanyCode").Value
                mMinUnit = rdoResult.rdoColumns("MinUnit").Value
                mMaxUnit = rdoResult.rdoColumns("MaxUnit").Value
                sLabel = rdoResult.rdoColumns("Label").Value
                ' When suppliers are included, the row's company code is appended to the label
                ' after a dash.
                If WithSuppliers Then
                    sLabel &= "-" & sCompanyCode
                End If

                ' Each code gets the unit as at least two digits: code AB with units 1..3 gives
                ' AB01, AB02 and AB03, and unit 100 gives AB100. A row with MinUnit above MaxUnit
                ' adds no items.
                For i As Short = mMinUnit To mMaxUnit
                    sCode = Trim(rdoResult.rdoColumns("Code").Value) & i.ToString("00")
                    myItem = New GBasic.GItem(sCode, sCompanyCode, sLabel)
                    myList.Add(myItem)
                Next i

                rdoResult.MoveNext()
            End While
            ' The result set is closed only on the success path, where it was opened.
            rdoResult.Close()
        End If
        Return myList
    End Function


    ''' <summary>
    ''' Uses the same query shape as MakeItemListWithoutCode but produces one item per row, through
    ''' the general overload with IsSortedByCodeAndCompanyCode True and bDisplayCompanyCode False.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GData.GCompany) As GBasic.GItemList
        Dim sSQL As String = "SELECT CompanyCode,Code,MinUnit,MaxUnit,Label FROM Ticket"

        sSQL = sSQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
        sSQL = sSQL & " ORDER BY Code, MinUnit, CompanyCode"
        MakeItemList = MakeItemList(True, False, sSQL, "Code", "CompanyCode", "Label", "MinUnit", "MaxUnit")
    End Function


    ''' <summary>
    ''' Turns each row of the caller's query into one item. The item code is the stored code plus
    ''' the minimum unit, and the label shows the unit range, the optional company and the padded
    ''' name. The caller supplies the column names, so any query returning those columns can be
    ''' used.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal IsSortedByCodeAndCompanyCode As Boolean, ByVal bDisplayCompanyCode As Boolean, ByVal query As String, ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal LabelField As String, ByVal MinUnitField As String, ByVal MaxUnitField As String) As GBasic.GItemList
        Dim mList = New GBasic.GItemList(bDisplayCompanyCode, IsSortedByCodeAndCompanyCode)
        Dim myItem As GBasic.GItem
        Dim iMin As Short
        Dim rdoResult As GBasic.GMDBResultSet = Nothing
        Dim sCode As New GBasic.GBString
        Dim sCompanyCode As New GBasic.GBString

        Dim bResult As Boolean = GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, rdoResult)
        If bResult Then
            Do While Not rdoResult.EOF()
                ' sCode is reused for the name later in the loop, so the code must be copied into
                ' myItem first.
                sCode.SQLToVB(rdoResult.rdoColumns(CodeField).Value)
                iMin = rdoResult.rdoColumns(MinUnitField).Value

                myItem = New GBasic.GItem
                ' Str puts a leading space before positive numbers, hence the Trim. Code AB with
                ' MinUnit 1 becomes AB1, with no zero padding, unlike MakeItemListWithoutCode.
                myItem.Code = sCode.Value & Trim(Str(iMin))

                sCompanyCode.SQLToVB(rdoResult.rdoColumns(CompanyCodeField).Value)
                myItem.Suffix = sCompanyCode.Value

                ' iMin is reused here to hold MaxUnit for the label, and next it holds the padding
                ' width.
                iMin = rdoResult.rdoColumns(MaxUnitField).Value
                myItem.Label = myItem.Code & ".." & Trim(Str(iMin))
                ' The padding lines names up in a column 10 characters wide, or 12 when
                ' GGlobal.GDI.IsLongProductCode is set. For AB1..3, which is 6 characters, the
                ' name is preceded by 4 spaces. The width is measured before any company suffix is
                ' added, so a suffix pushes the name further right.
                iMin = CType(IIf(GGlobal.GDI.IsLongProductCode, 12, 10) - myItem.Label.Length, Short)

                If bDisplayCompanyCode Then
                    myItem.Label &= "-" & sCompanyCode.Value
                End If

                sCode.SQLToVB(rdoResult.rdoColumns(LabelField).Value)
                ' PadLeft to Length + iMin adds exactly iMin leading spaces.
                myItem.Label &= sCode.Value.PadLeft(sCode.Value.Length + iMin)

                mList.Add(myItem)
                rdoResult.MoveNext()
            Loop
            rdoResult.Close()
        End If
        MakeItemList = mList
    End Function

    ''' <summary>
    ''' Produces one item per distinct company, code and label combination and ignores units. A code
    ''' with several unit ranges but one label appears once, and one with different labels appears
    ''' once per label.
    ''' </summary>
    Public Shared Function MakeCodeList(company As GCompany) As GBasic.GItemList
        Dim sSQL As String = "SELECT DISTINCT CompanyCode,Code,Label FROM Ticket"

        sSQL = sSQL & " WHERE CompanyCode" & company.Code.VBtoSQLEgal()
        sSQL = sSQL & " ORDER BY Code, CompanyCode"

        Dim iter As New GBasic.GItemList(False, True)
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim code As New GBasic.GBString
        Dim companyCodeBs As New GBasic.GBString

        Dim bResult As Boolean = GGlobal.MDB.ExecuteQueryWithResultNoNbr(sSQL, result)
        If bResult Then
            Do While Not result.EOF()
                code.SQLToVB(result.rdoColumns("Code").Value)

                Dim myItem = New GBasic.GItem
                myItem.Code = code.Value()

                companyCodeBs.SQLToVB(result.rdoColumns("CompanyCode").Value)
                myItem.Suffix = companyCodeBs.Value
                ' The code wrapper is reused for the label once the code has been copied into
                ' myItem.
                code.SQLToVB(result.rdoColumns("Label").Value)
                myItem.Label = code.Value

                iter.Add(myItem)
                result.MoveNext()
            Loop
            result.Close()
        End If
        Return iter
    End Function

    ''' <summary>
    ''' Lists each product type and unit number used by the company's tickets, one item per unit
    ''' number. Overlapping ranges of the same product type and unit are merged so that no number
    ''' appears twice. Rows whose product type or unit cannot be loaded are skipped.
    ''' </summary>
    Public Shared Function MakeItemListProductType(ByVal Company As GData.GCompany, ByVal WithSuppliers As Boolean, displayCode As Boolean) As GBasic.GItemList
        ' The list's company display follows Company.IsOtherConfigSuppliers; WithSuppliers only
        ' shapes the WHERE clause through ConfigCodeToSQLEgal.
        Dim myList = New GBasic.GItemList(Company.IsOtherConfigSuppliers, True)
        Dim sSQL As String
        Dim rdoResult As GBasic.GMDBResultSet = Nothing
        Dim bResult As Boolean
        Dim PreviousProductType As New GProductType
        Dim PreviousUnit As New GUnit
        Dim iMin As Short
        Dim iMax As Short
        ' Highest unit already listed for the current product type and unit, used to clip or skip
        ' overlapping ranges.
        Dim iMaxPreviousUnitMinUnit As Integer

        ' The ORDER BY keeps the rows of one product type and unit adjacent and sorted by MinUnit
        ' and MaxUnit, which the comparisons with the previous row below rely on.
        sSQL = "SELECT DISTINCT ProductType_CompanyCode, ProductType_Code, Unit_CompanyCode, Unit_Code, MinUnit, MaxUnit FROM Ticket WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers) & " ORDER BY ProductType_CompanyCode, ProductType_Code, Unit_CompanyCode, Unit_Code, MinUnit, MaxUnit"
        bResult = GGlobal.MDB.ExecuteQueryWithResultNoNbr(sSQL, rdoResult)
        If Not bResult Then
            Return myList
        Else
            Dim CurrentProductType As New GBasic.GBString
            Dim CurrentUnit As New GBasic.GBString
            Dim CurrentUnitCompanyCode As New GBasic.GBString
            Dim CurrentProductTypeCompanyCode As New GBasic.GBString

            Do While Not rdoResult.EOF()
                CurrentProductTypeCompanyCode.SQLToVB(rdoResult.rdoColumns("ProductType_CompanyCode").Value)
                CurrentProductType.SQLToVB(rdoResult.rdoColumns("ProductType_Code").Value)
                CurrentUnitCompanyCode.SQLToVB(rdoResult.rdoColumns("Unit_CompanyCode").Value)
                CurrentUnit.SQLToVB(rdoResult.rdoColumns("Unit_Code").Value)
                iMin = rdoResult.rdoColumns("MinUnit").Value
                iMax = rdoResult.rdoColumns("MaxUnit").Value
                ' For the same product type and unit as the previous listed row, a range ending at
                ' or below the last listed unit adds nothing and is skipped; otherwise its start
                ' moves past it. Example: 1..3 lists 1, 2 and 3, then 2..5 lists only 4 and 5,
                ' then 4..5 is skipped.
                If (PreviousProductType.Code.Value = CurrentProductType.Value) And (PreviousProductType.CompanyCode.Value = CurrentProductTypeCompanyCode.Value) Then
                    If (PreviousUnit.Code.Value = CurrentUnit.Value) And (PreviousUnit.CompanyCode.Value = CurrentUnitCompanyCode.Value) Then
                        If iMax <= iMaxPreviousUnitMinUnit Then
                            rdoResult.MoveNext()
                            Continue Do
                        Else
                            If iMin <= iMaxPreviousUnitMinUnit Then iMin = iMaxPreviousUnitMinUnit + 1
                        End If
                    Else
                        ' Same product type but a new unit: the unit is loaded into PreviousUnit
                        ' and its full range is listed. A row whose unit cannot be found is
                        ' skipped.
                        If Not GGlobal.GDI.FindUnit(CurrentUnitCompanyCode, CurrentUnit, PreviousUnit) Then
                            rdoResult.MoveNext()
                            Continue Do
                        End If
                    End If
                Else
                    ' New product type: both it and its unit must load, or the row is skipped and
                    ' the high-water mark keeps its old value. OrElse skips the unit lookup once
                    ' the product type lookup fails.
                    If Not GGlobal.GDI.FindProductType(CurrentProductTypeCompanyCode, CurrentProductType, PreviousProductType) OrElse
                        Not GGlobal.GDI.FindUnit(CurrentUnitCompanyCode, CurrentUnit, PreviousUnit) Then
                        rdoResult.MoveNext()
                        Continue Do
                    End If
                End If
                ' Items use the loaded objects' codes and labels: product type P, unit U and
                ' number 4 give code PU4 and a label made of both labels and 4. With displayCode,
                ' the code padded to 5 characters goes in front of the label.
                For i As Short = iMin To iMax
                    Dim RawCode = PreviousProductType.Code.Value & PreviousUnit.Code.Value & i.ToString
                    Dim Label = PreviousProductType.Label.Value & " " & PreviousUnit.Label.Value & " " & i.ToString
                    If displayCode Then
                        Label = RawCode.PadRight(5) & Label
                    End If

                    ' Every item carries Company.Code as its company, whatever company the row's
                    ' product type or unit belongs to.
                    Dim myItem As New GBasic.GItem(RawCode, Company.Code.Value, Label)
                    myList.Add(myItem)
                Next i
                ' Updated only for rows that were listed; skipped rows leave it unchanged.
                iMaxPreviousUnitMinUnit = iMax
                rdoResult.MoveNext()
            Loop
            rdoResult.Close()
            Return myList
        End If
    End Function

    ''' <summary>
    ''' Lists each unit code and unit number used by the company's tickets, merging overlapping
    ''' ranges of the same unit in the same way as MakeItemListProductType.
    ''' </summary>
    Public Shared Function MakeItemListUnitAndUsage(ByVal Company As GData.GCompany, ByVal WithSuppliers As Boolean, displayCode As Boolean) As GBasic.GItemList
        Dim myList = New GBasic.GItemList(Company.IsOtherConfigSuppliers, True)
        Dim sSQL = "SELECT DISTINCT Unit_CompanyCode, Unit_Code, MinUnit, MaxUnit FROM Ticket WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers) & " ORDER BY Unit_CompanyCode, Unit_Code, MinUnit, MaxUnit"
        Dim rdoResult As GBasic.GMDBResultSet = Nothing
        Dim bResult As Boolean = GGlobal.MDB.ExecuteQueryWithResultNoNbr(sSQL, rdoResult)
        If Not bResult Then
            Return myList
        Else
            ' Nothing until the first row, so the first row always takes the lookup branch.
            Dim PreviousUnit As GUnit = Nothing

            Dim iMin As Short
            Dim iMax As Short
            Dim iMaxPreviousUnitMinUnit As Integer

            Do While Not rdoResult.EOF()
                Dim CurrentUnit As New GBasic.GBString
                Dim CurrentUnitCompanyCode As New GBasic.GBString
                CurrentUnitCompanyCode.SQLToVB(rdoResult.rdoColumns("Unit_CompanyCode").Value)
                CurrentUnit.SQLToVB(rdoResult.rdoColumns("Unit_Code").Value)
                iMin = rdoResult.rdoColumns("MinUnit").Value
                iMax = rdoResult.rdoColumns("MaxUnit").Value

                If PreviousUnit IsNot Nothing AndAlso (PreviousUnit.Code.Value = CurrentUnit.Value) AndAlso (PreviousUnit.CompanyCode.Value = CurrentUnitCompanyCode.Value) Then
                    If iMax <= iMaxPreviousUnitMinUnit Then
                        rdoResult.MoveNext()
                        Continue Do
                    Else
                        If iMin <= iMaxPreviousUnitMinUnit Then iMin = iMaxPreviousUnitMinUnit + 1
                    End If
                Else
                    ' When GDataProxy.GetUnit gives Nothing, the row is skipped. PreviousUnit is
                    ' then Nothing, so the next row takes this branch again.
                    PreviousUnit = GDataProxy.GetUnit(CurrentUnitCompanyCode, CurrentUnit)
                    If PreviousUnit Is Nothing Then
                        rdoResult.MoveNext()
                        Continue Do
                    End If
                End If
                For i As Short = iMin To iMax
                    Dim RawCode = CurrentUnit.Value & i.ToString
                    ' The label comes from the validity that GDataProxy.GetValidity finds for this
                    ' unit and number. When none is found, it is the number followed by the unit's
                    ' label.
                    Dim validity As GValidity = GDataProxy.GetValidity(PreviousUnit.CompanyCode, PreviousUnit.Code, i)
                    Dim Label As String
                    If validity IsNot Nothing Then
                        Label = validity.Label.Value
                    Else
                        Label = i.ToString & " " & PreviousUnit.Label.Value
                    End If

                    If displayCode Then
                        ' The code is the unit code followed by the number, so unit U with number
                        ' 3 gives U3; with displayCode it is padded to 3 characters and placed
                        ' before the label.
                        Label = RawCode.PadRight(3) & Label
                    End If
                    Dim myItem = New GBasic.GItem(RawCode, Company.Code.Value, Label)
                    myList.Add(myItem)
                Next i
                iMaxPreviousUnitMinUnit = iMax
                rdoResult.MoveNext()
            Loop
            rdoResult.Close()
            Return myList
        End If
    End Function

    ''' <summary>
    ''' Removes every localized label of this ticket, keyed by company, code and minimum unit under
    ''' the ETicket object type.
    ''' </summary>
    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
        Return GData.MLocalizedLabel.DeleteAll(CompanyCode, Code, MinUnit, GDeclaration.ELocalizationObjectType.ETicket, GCommit)
    End Function

    ''' <summary>
    ''' Uses the same key as DeleteLocalizedLabels but is limited to one Language.
    ''' </summary>
    Public Function DeleteLocalizedLabel(ByVal Language As GDeclaration.EListLanguage, ByVal GCommit As Boolean) As Boolean
        Return GData.MLocalizedLabel.DeleteAll(CompanyCode, Code, MinUnit, GDeclaration.ELocalizationObjectType.ETicket, Language, GCommit)
    End Function

    ''' <summary>
    ''' Stores LabelView under this ticket's company, code and minimum unit with the ETicket object
    ''' type.
    ''' </summary>
    Public Function AddNewLocalizedLabel(ByVal LabelView As GData.GLabelView, ByVal GCommit As Boolean) As Boolean
        Return GData.MLocalizedLabel.AddNew(CompanyCode, Code, MinUnit, LabelView, GDeclaration.ELocalizationObjectType.ETicket, GCommit)
    End Function

    ''' <summary>
    ''' Tries a localized label in ExpectedLanguage, then in the default language, then the ticket's
    ''' own Label reported in the default language. It returns False only when none of these exist.
    ''' The final fallback writes into Label, so callers pass an existing GLabelView.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Integer, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        Dim Ticket As New GTicket

        ' MinUnit arrives as an Integer and is narrowed to Short for the localized lookup.
        If FindBestLocalizedLabel(CompanyCode, Code, MinUnit, ExpectedLanguage, Label) Then
            FindBestLabel = True
        ElseIf GGlobal.GDI.FindTicket(CompanyCode, Code, MinUnit, Ticket) Then
            Label.Label = Ticket.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
            FindBestLabel = True
        Else
            FindBestLabel = False
        End If
    End Function

    ''' <summary>
    ''' Always returns a new GLabelView, holding either the best localized label or the ticket's
    ''' Label in the default language.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal Ticket As GTicket, ByVal ExpectedLanguage As GDeclaration.EListLanguage) As GData.GLabelView
        Dim Label As New GLabelView

        If Not FindBestLocalizedLabel(Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, ExpectedLanguage, Label) Then
            Label.Label = Ticket.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
        End If

        Return Label
    End Function

    ''' <summary>
    ''' The second lookup is skipped when ExpectedLanguage already is the default language, since it
    ''' would only repeat the first.
    ''' </summary>
    Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Short, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GData.GLabelView) As Boolean
        If FindTicketLabel(CompanyCode, Code, MinUnit, ExpectedLanguage, False, Label) Then
            FindBestLocalizedLabel = True
        Else
            If ExpectedLanguage <> GGlobal.GDI.DefaultLanguage Then
                If FindTicketLabel(CompanyCode, Code, MinUnit, GGlobal.GDI.DefaultLanguage, False, Label) Then
                    FindBestLocalizedLabel = True
                    Exit Function
                End If
            End If
            FindBestLocalizedLabel = False
        End If
    End Function

    ''' <summary>
    ''' Thin wrapper over MLocalizedLabel.Find for the ETicket object type; Language is passed on
    ''' ByRef.
    ''' </summary>
    Public Shared Function FindTicketLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Short, ByRef Language As GDeclaration.EListLanguage, ByVal withErrMsgBox As Boolean, ByRef Label As GData.GLabelView) As Boolean
        FindTicketLabel = MLocalizedLabel.Find(CompanyCode, Code, MinUnit, Language, GDeclaration.ELocalizationObjectType.ETicket, Label)
    End Function

    ''' <summary>
    ''' Returns whatever MLocalizedLabel.FindAll gives for this key under the ETicket object type.
    ''' </summary>
    Public Shared Function FindAllLabels(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Short) As GLabelView()
        Return MLocalizedLabel.FindAll(CompanyCode, Code, MinUnit, GDeclaration.ELocalizationObjectType.ETicket)
    End Function

    ''' <summary>
    ''' Formats the ticket according to the company's product data presentation: name only, code
    ''' then name, or name then code in parentheses. Without a presentation, or with another
    ''' representation, the type name from Object.ToString is returned.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim Presentation As GDataPresentation = GDataProxy.GetDataPresentation(CompanyCode.Value, GDeclaration.EDataType.EDTProduct)
        ' The code part is the code plus MinUnit, followed by ..MaxUnit when the range spans
        ' several units: AB with 1..3 gives AB1..3, and with 2..2 it gives AB2. This local Code
        ' hides the Code property inside the method.
        Dim Code As String = IIf(mvarMinUnit = mvarMaxUnit, mvarCode.Value & mvarMinUnit, mvarCode.Value & mvarMinUnit & ".." & mvarMaxUnit).ToString()

        If Presentation IsNot Nothing Then
            Select Case Presentation.Representation
                Case GDeclaration.ERepresentation.ERName
                    Return mvarLabel.Value
                Case GDeclaration.ERepresentation.ERCodeName
                    Return Code & " " & mvarLabel.Value
                Case GDeclaration.ERepresentation.ERNameCode
                    Return mvarLabel.Value & " (" & Code & ")"
            End Select
        End If

        Return MyBase.ToString
    End Function

End Class
