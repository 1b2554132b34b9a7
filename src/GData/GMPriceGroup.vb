Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Imports System.Runtime.InteropServices
Imports System.Text

Friend Class GMPriceGroup

    ''' <summary>
    ''' The values are passed, together with MyDomain, as message identifiers to GDI.Error.Init and
    ''' MMessage.FindMessage, so each number selects one text of this domain; changing a value
    ''' changes which message or column caption appears. The values 10 and 12 are not assigned to
    ''' any member.
    ''' </summary>
    Private Enum Error_Renamed
        EFindPriceGroup = 0
        EFindPrice = 1
        EFindDefaultPriceGroup = 2
        EFindPriceWithDate = 3

        ELblContractCustomer = 4

        ELblCashDeskModel = 5

        ELblBlockContract = 6
        EValidateLinkBlock = 7

        ELblPriceGroup = 8

        EValidateLinkBed = 9
        ELblBedContract = 11
        ElblBedDayContract = 13
        EValidateLinkReservation = 14
        ElblReservationContract = 15
        EValidateLinkRide = 16
        ElblRideContract = 17

        EValidateLinkComm = 18

        EColumnCode = 19
        EColumnName = 20
        EColumnCompanyCode = 21
    End Enum
    ''' <summary>
    ''' Domain sent with every Error_Renamed value, so all error texts, link labels and column
    ''' captions of this class are looked up in the same message domain.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMPriceGroup
    ''' <summary>
    ''' Cursor shared by FindFirstTicket, InitTicket and FindNextTicket; it stays open between those
    ''' calls and FindNextTicket closes it at end of data. DeletePriceGroup and ControlLink also
    ''' close it when it is still set, which ends a ticket enumeration started earlier.
    ''' </summary>
    Public MyResult As GBasic.GMDBResultSet
    ''' <summary>
    ''' Cursor kept open between FindFirst and FindNext: FindFirst opens it and FindNext closes it
    ''' at the end, so FindNext needs a preceding FindFirst that returned True and must not be
    ''' called again after it returned False.
    ''' </summary>
    Private Result As GBasic.GMDBResultSet
    ''' <summary>
    ''' Page size for the objects pad. UpdateObjectsPadTable and GetObjectsPadPage both divide row
    ''' counts by it, so the page one computes matches the rows the other returns only while they
    ''' share this value; 120 matching rows make 3 pages.
    ''' </summary>
    Private Const ObjectsPerPage As Integer = 50

    ''' <summary>
    ''' Appends every price group of CompanyCode except the reserved one to PriceGroups. The list
    ''' must already exist, since rows are added to it rather than assigned. The Finally block
    ''' closes the result set even when a row fails to convert; the return value only tells whether
    ''' the query ran, so an empty company still returns True with nothing added.
    ''' </summary>
    Public Function FindAllPriceGroup(ByVal CompanyCode As GBasic.GBString, ByRef PriceGroups As List(Of GPriceGroup)) As Boolean
        Dim MySQL As String

        Dim RecordSet As GBasic.GMDBResultSet = Nothing
        Dim PriceGroup As New GPriceGroup
        Try
            MySQL = " SELECT CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate,"
            MySQL &= "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode,"
            MySQL &= "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder"
            MySQL &= " FROM PriceGroup"
            MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            ' Code is compared with the VBtoSQLDiff fragment of GDI.ReservedPriceGroup, which
            ' keeps the reserved group out of this list; GetCDMAllowedPGList uses the same
            ' condition for its fallback list.
            MySQL = MySQL & " AND Code" & GGlobal.GDI.ReservedPriceGroup.VBtoSQLDiff
            ' The ORDER BY text comes from GDI.OrderByClause for the price category data type, the
            ' same ordering FindFirst, FindPriceGroupListWithLabel and GetCDMAllowedPGList use, so
            ' all price group lists come back in one consistent order.
            MySQL &= GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTPriceCategory, "")
            FindAllPriceGroup = GGlobal.MDB.ExecuteQueryWithResultNoNbr(MySQL, RecordSet)
            If FindAllPriceGroup Then
                Do While Not RecordSet.EOF
                    InitPriceGroup(RecordSet, PriceGroup)
                    PriceGroups.Add(PriceGroup)
                    ' A new GPriceGroup is needed for the next row because the list keeps a
                    ' reference to the one just added; refilling the same instance would leave
                    ' every list entry showing the last row read.
                    PriceGroup = Nothing
                    PriceGroup = New GPriceGroup
                    RecordSet.MoveNext()
                Loop
            End If

        Finally
            If (Not RecordSet Is Nothing) Then
                RecordSet.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Opens a cursor over the price groups matching Company.ConfigCodeToSQLEgal(WithSuppliers) and
    ''' loads the first row into PriceGroup; the remaining rows are read with FindNext. With zero
    ''' rows the cursor is closed at once and the error context records the company code, so a False
    ''' result means FindNext must not be called.
    ''' </summary>
    Public Function FindFirst(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef PriceGroup As GPriceGroup) As Boolean
        Dim MySQL As String
        Dim NbrResult As Integer

        FindFirst = True
        MySQL = " SELECT CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate,"
        MySQL &= "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode,"
        MySQL &= "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder"
        MySQL &= " FROM PriceGroup"
        MySQL = MySQL & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        MySQL &= GGlobal.GDI.OrderByClause(Company.Code, GDeclaration.EDataType.EDTPriceCategory, "")
        ' NbrResult is the row count reported with the result set; the query itself can succeed
        ' with no rows, which is why zero is turned into False separately below.
        FindFirst = GGlobal.MDB.ExecuteQueryWithResult(MySQL, Result, NbrResult)
        If (NbrResult = 0) Then
            Result.Close()
            FindFirst = False
        End If
        If FindFirst Then
            InitPriceGroup(Result, PriceGroup)
        End If
        If Not FindFirst Then
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "FindFirst"
            GGlobal.GDI.Error.Info = Company.Code.Value
        End If
    End Function

    ''' <summary>
    ''' Moves the shared Result cursor forward and loads the new row into PriceGroup. At end of data
    ''' it closes the cursor and returns False with PriceGroup unchanged. It depends on Result
    ''' having been opened by a FindFirst call that returned True.
    ''' </summary>
    Public Function FindNext(ByRef PriceGroup As GPriceGroup) As Boolean
        FindNext = True
        Result.MoveNext()
        If Result.EOF Then
            FindNext = False
            Result.Close()
        End If
        If FindNext Then
            InitPriceGroup(Result, PriceGroup)
        End If
    End Function
    ''' <summary>
    ''' Lists the distinct product types used by tickets of the price group's company. When the
    ''' price group has a ticket group (a non-empty Group_Code), GroupTicket is joined so only
    ''' tickets linked to that group count. Returns False, adding nothing, when no product type
    ''' matches or the query fails.
    ''' </summary>
    Public Function FindProductTypes(ByVal PriceGroup As GPriceGroup, ByRef ProductTypes As GCollectionGProductType) As Boolean
        Dim MySQL As String
        Dim MyProductTypeResult As GBasic.GMDBResultSet = Nothing
        Dim NbrResult As Integer
        Dim ProductType As GProductType

        FindProductTypes = True
        MySQL = "SELECT DISTINCT ProductType.*"
        MySQL &= " FROM ProductType, Ticket"
        ' GroupTicket is added to FROM here and its join conditions in the block below under the
        ' same test; both places must change together or the query gets an unjoined table or an
        ' unknown one.
        If (PriceGroup.Group_Code IsNot Nothing) AndAlso (PriceGroup.Group_Code.Value.Length > 0) Then
            MySQL &= ", GroupTicket"
        End If
        MySQL = MySQL & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        If (PriceGroup.Group_Code IsNot Nothing) AndAlso (PriceGroup.Group_Code.Value.Length > 0) Then
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL &= " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL &= " AND GroupTicket.Ticket_Code=Ticket.Code"
            ' MinUnit is part of the join because a ticket row is identified by company, code and
            ' MinUnit together; matching on code alone would pull in the ticket's other unit
            ' ranges.
            MySQL &= " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
        End If
        MySQL &= " AND Ticket.ProductType_CompanyCode=ProductType.CompanyCode"
        MySQL &= " AND Ticket.ProductType_Code=ProductType.Code"
        MySQL &= GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTProductCategory, "ProductType")
        FindProductTypes = GGlobal.MDB.ExecuteQueryWithResult(MySQL, MyProductTypeResult, NbrResult)
        ' A successful query with no rows closes the result at once and returns False, so callers
        ' can tell an empty answer apart from a filled collection.
        If (NbrResult = 0) Then
            If Not MyProductTypeResult Is Nothing Then MyProductTypeResult.Close()
            FindProductTypes = False
        End If
        If FindProductTypes Then
            Do While Not MyProductTypeResult.EOF
                ProductType = New GProductType
                InitProductType(MyProductTypeResult, ProductType)
                ProductTypes.Add(ProductType)
                ProductType = Nothing
                MyProductTypeResult.MoveNext()
            Loop
        End If
        If Not MyProductTypeResult Is Nothing Then MyProductTypeResult.Close()
    End Function
    ''' <summary>
    ''' Copies one ProductType row into an existing object: each wrapped field converts its database
    ''' value through SQLToVB, while SortOrder is assigned directly and relies on Option Strict Off
    ''' for the conversion.
    ''' </summary>
    Private Sub InitProductType(ByRef ProductTypeResult As GBasic.GMDBResultSet, ByRef ProductType As GProductType)
        ProductType.CompanyCode.SQLToVB(ProductTypeResult.rdoColumns("CompanyCode").Value)
        ProductType.Code.SQLToVB(ProductTypeResult.rdoColumns("Code").Value)
        ProductType.Label.SQLToVB(ProductTypeResult.rdoColumns("Label").Value)
        ProductType.InsertDate.SQLToVB(ProductTypeResult.rdoColumns("InsertDate").Value)
        ProductType.UpdateDate.SQLToVB(ProductTypeResult.rdoColumns("UpdateDate").Value)
        ProductType.SortOrder = ProductTypeResult.rdoColumns("SortOrder").Value
    End Sub
    ''' <summary>
    ''' Same query shape as FindProductTypes, for customer types, with two optional filters: a
    ''' product type, applied only when both its company code and code are non-empty, and a unit,
    ''' applied only when both unit codes are non-empty. Usage is only used together with the unit
    ''' filter.
    ''' </summary>
    Public Function FindCustomerTypes(ByVal PriceGroup As GPriceGroup, ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByVal Unit_CompanyCode As GBasic.GBString, ByVal Unit_Code As GBasic.GBString, ByVal Usage As Short, ByRef CustomerTypes As GCollectionGCustomerType) As Boolean
        Dim MySQL As String
        Dim MyCustomerTypeResult As GBasic.GMDBResultSet = Nothing
        Dim NbrResult As Integer
        Dim CustomerType As GCustomerType

        FindCustomerTypes = True
        MySQL = "SELECT DISTINCT CustomerType.*"
        MySQL &= " FROM CustomerType, Ticket"
        If (PriceGroup.Group_Code IsNot Nothing) AndAlso (PriceGroup.Group_Code.Value.Length > 0) Then
            MySQL &= ", GroupTicket"
        End If
        MySQL = MySQL & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        If (PriceGroup.Group_Code IsNot Nothing) AndAlso (PriceGroup.Group_Code.Value.Length > 0) Then
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL &= " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL &= " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySQL &= " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
        End If
        If ProductType_CompanyCode IsNot Nothing AndAlso ProductType_CompanyCode.Value.Length > 0 AndAlso
                ProductType_Code IsNot Nothing AndAlso ProductType_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND Ticket.ProductType_CompanyCode" & ProductType_CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND Ticket.ProductType_Code" & ProductType_Code.VBtoSQLEgal
        End If
        If Unit_CompanyCode IsNot Nothing AndAlso Unit_CompanyCode.Value.Length > 0 AndAlso
                Unit_Code IsNot Nothing AndAlso Unit_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND Ticket.Unit_CompanyCode" & Unit_CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND Ticket.Unit_Code" & Unit_Code.VBtoSQLEgal
            ' With a unit given, only tickets whose inclusive MinUnit..MaxUnit range contains
            ' Usage are kept: Usage 3 matches a ticket covering 1 to 5 but not one covering 4 to
            ' 6.
            MySQL = MySQL & " AND Ticket.MinUnit <= " & Usage.ToString
            MySQL = MySQL & " AND Ticket.MaxUnit >= " & Usage.ToString
        End If
        MySQL &= " AND Ticket.CustomerType_CompanyCode=CustomerType.CompanyCode"
        MySQL &= " AND Ticket.CustomerType_Code=CustomerType.Code"

        MySQL &= GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTConsumerCategory, "CustomerType")
        FindCustomerTypes = GGlobal.MDB.ExecuteQueryWithResult(MySQL, MyCustomerTypeResult, NbrResult)
        If (NbrResult = 0) Then
            If Not MyCustomerTypeResult Is Nothing Then MyCustomerTypeResult.Close()
            FindCustomerTypes = False
        End If
        If FindCustomerTypes Then
            Do While Not MyCustomerTypeResult.EOF
                CustomerType = New GCustomerType
                InitCustomerType(MyCustomerTypeResult, CustomerType)
                CustomerTypes.Add(CustomerType)
                CustomerType = Nothing
                MyCustomerTypeResult.MoveNext()
            Loop
        End If
        ' On the zero-row path the cursor was already closed above and FindCustomerTypes is False,
        ' so this close only applies after rows were read.
        If Not MyCustomerTypeResult Is Nothing And FindCustomerTypes Then MyCustomerTypeResult.Close()
    End Function
    Private Sub InitCustomerType(ByVal CustomerTypeResult As GBasic.GMDBResultSet, ByRef CustomerType As GCustomerType)
        CustomerType.CompanyCode.SQLToVB(CustomerTypeResult.rdoColumns("CompanyCode").Value)
        CustomerType.Code.SQLToVB(CustomerTypeResult.rdoColumns("Code").Value)
        CustomerType.Label.SQLToVB(CustomerTypeResult.rdoColumns("Label").Value)
        CustomerType.InsertDate.SQLToVB(CustomerTypeResult.rdoColumns("InsertDate").Value)
        CustomerType.UpdateDate.SQLToVB(CustomerTypeResult.rdoColumns("UpdateDate").Value)
        CustomerType.SortOrder = CustomerTypeResult.rdoColumns("SortOrder").Value
    End Sub
    ''' <summary>
    ''' Lists the distinct units used by the price group's tickets, optionally narrowed to one
    ''' product type when both its codes are non-empty. Unlike the other lists it sorts by unit
    ''' company code and code instead of GDI.OrderByClause.
    ''' </summary>
    Public Function FindUnits(ByVal PriceGroup As GPriceGroup, ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByRef Units As GCollectionGUnit) As Boolean
        Dim MySQL As String
        Dim MyUnitResult As GBasic.GMDBResultSet = Nothing
        Dim NbrResult As Integer
        Dim Unit As GUnit

        FindUnits = True
        MySQL = "SELECT DISTINCT Unit.*"
        MySQL &= " FROM Unit, Ticket"
        If (PriceGroup.Group_Code IsNot Nothing) AndAlso (PriceGroup.Group_Code.Value.Length > 0) Then
            MySQL &= ", GroupTicket"
        End If
        MySQL = MySQL & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        If (PriceGroup.Group_Code IsNot Nothing) AndAlso (PriceGroup.Group_Code.Value.Length > 0) Then
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL &= " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL &= " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySQL &= " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
        End If
        If ProductType_CompanyCode IsNot Nothing AndAlso ProductType_CompanyCode.Value.Length > 0 AndAlso
                ProductType_Code IsNot Nothing AndAlso ProductType_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND Ticket.ProductType_CompanyCode" & ProductType_CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND Ticket.ProductType_Code" & ProductType_Code.VBtoSQLEgal
        End If
        MySQL &= " AND Ticket.Unit_CompanyCode=Unit.CompanyCode"
        MySQL &= " AND Ticket.Unit_Code=Unit.Code"
        MySQL &= " ORDER BY Unit.CompanyCode, Unit.Code"
        FindUnits = GGlobal.MDB.ExecuteQueryWithResult(MySQL, MyUnitResult, NbrResult)
        If (NbrResult = 0) Then
            If Not MyUnitResult Is Nothing Then MyUnitResult.Close()
            FindUnits = False
        End If
        If FindUnits Then
            Do While Not MyUnitResult.EOF
                Unit = New GUnit
                InitUnit(MyUnitResult, Unit)
                Units.Add(Unit)
                Unit = Nothing
                MyUnitResult.MoveNext()
            Loop
        End If
        If Not MyUnitResult Is Nothing Then MyUnitResult.Close()
    End Function
    ''' <summary>
    ''' Copies one Unit row; RefUnit and NumberOfRefUnit are the values FindPriceWithDate later uses
    ''' to decide whether and how to split a price by reference unit.
    ''' </summary>
    Private Sub InitUnit(ByVal UnitResult As GBasic.GMDBResultSet, ByRef Unit As GUnit)
        Unit.CompanyCode.SQLToVB(UnitResult.rdoColumns("CompanyCode").Value)
        Unit.Code.SQLToVB(UnitResult.rdoColumns("Code").Value)
        Unit.Label.SQLToVB(UnitResult.rdoColumns("Label").Value)
        Unit.RefUnit = UnitResult.rdoColumns("RefUnit").Value
        Unit.NumberOfRefUnit.Value = UnitResult.rdoColumns("NumberOfRefUnit").Value
        Unit.InsertDate.SQLToVB(UnitResult.rdoColumns("InsertDate").Value)
        Unit.UpdateDate.SQLToVB(UnitResult.rdoColumns("UpdateDate").Value)
    End Sub

    ''' <summary>
    ''' Returns every unit count that a matching ticket accepts, by expanding each distinct
    ''' MinUnit/MaxUnit pair into all integers between them. Rows (1,3) and (5,5) give 1, 2, 3 and
    ''' 5; overlapping rows such as (1,3) and (2,4) call Add a second time for 2 and 3. There is no
    ''' ORDER BY, so values follow row order.
    ''' </summary>
    Public Function FindValidities(ByVal PriceGroup As GPriceGroup, ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByVal Unit_CompanyCode As GBasic.GBString, ByVal Unit_Code As GBasic.GBString, ByRef Validities As GBasic.GCollectionInteger) As Boolean
        Dim MySQL As String
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim NbrResult As Integer
        Dim minunit, maxunit, I As Integer

        FindValidities = True
        MySQL = "SELECT DISTINCT Ticket.MinUnit, Ticket.MaxUnit"
        MySQL &= " FROM Ticket"
        If (PriceGroup.Group_Code IsNot Nothing) AndAlso (PriceGroup.Group_Code.Value.Length > 0) Then
            MySQL &= ", GroupTicket"
        End If
        MySQL = MySQL & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        If (PriceGroup.Group_Code IsNot Nothing) AndAlso (PriceGroup.Group_Code.Value.Length > 0) Then
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL &= " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL &= " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySQL &= " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
        End If
        If ProductType_CompanyCode IsNot Nothing AndAlso ProductType_CompanyCode.Value.Length > 0 AndAlso
                ProductType_Code IsNot Nothing AndAlso ProductType_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND Ticket.ProductType_CompanyCode" & ProductType_CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND Ticket.ProductType_Code" & ProductType_Code.VBtoSQLEgal
        End If
        If Unit_CompanyCode IsNot Nothing AndAlso Unit_CompanyCode.Value.Length > 0 AndAlso
                Unit_Code IsNot Nothing AndAlso Unit_Code.Value.Length > 0 Then
            MySQL = MySQL & " AND Ticket.Unit_CompanyCode" & Unit_CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND Ticket.Unit_Code" & Unit_Code.VBtoSQLEgal
        End If

        FindValidities = GGlobal.MDB.ExecuteQueryWithResult(MySQL, RS, NbrResult)
        If (NbrResult = 0) Then
            If Not RS Is Nothing Then RS.Close()
            FindValidities = False
        End If
        If FindValidities Then
            Do While Not RS.EOF
                minunit = RS.rdoColumns("MinUnit").Value
                maxunit = RS.rdoColumns("MaxUnit").Value
                ' The range is inclusive at both ends; a row whose MinUnit is greater than its
                ' MaxUnit adds nothing, since a VB For loop with a start above its end does not
                ' run.
                For I = minunit To maxunit
                    Validities.Add(I)
                Next I
                RS.MoveNext()
            Loop
        End If
        If Not RS Is Nothing Then RS.Close()
    End Function
    ''' <summary>
    ''' Loads every ticket of the price group's company, restricted to its ticket group when
    ''' Group_Code is set, into products. Only the Ticket columns are filled; the ParamTicket fields
    ''' that FindFirstTicket adds are not read here.
    ''' </summary>
    Public Function FindProducts(ByVal PriceGroup As GPriceGroup, ByVal products As GCollectionGTicket) As Boolean
        Dim MySQL As String
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim NbrResult As Integer
        Dim product As GTicket

        FindProducts = True
        MySQL = "SELECT DISTINCT Ticket.*"
        MySQL &= " FROM Ticket"
        If (PriceGroup.Group_Code IsNot Nothing) AndAlso (PriceGroup.Group_Code.Value.Length > 0) Then
            MySQL &= ", GroupTicket"
        End If
        MySQL = MySQL & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        If (PriceGroup.Group_Code IsNot Nothing) AndAlso (PriceGroup.Group_Code.Value.Length > 0) Then
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL &= " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL &= " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySQL &= " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
        End If
        MySQL &= GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTProduct, "Ticket")
        FindProducts = GGlobal.MDB.ExecuteQueryWithResult(MySQL, RS, NbrResult)
        If (NbrResult = 0) Then
            If Not RS Is Nothing Then RS.Close()
            FindProducts = False
        End If
        If FindProducts Then
            Do While Not RS.EOF
                product = New GTicket
                InitProduct(RS, product)
                ' Tickets are keyed by GGBasic.FormatId of company code, code and MinUnit, the
                ' same three-part identity used by the GroupTicket join, so one ticket code with
                ' several unit ranges gives several distinct entries.
                products.Add(product, GBasic.GGBasic.FormatId(product.CompanyCode, product.Code, product.MinUnit))
                product = Nothing
                RS.MoveNext()
            Loop
        End If
        If Not RS Is Nothing And FindProducts Then RS.Close()
    End Function
    ''' <summary>
    ''' Copies the Ticket row into a GTicket, the Type column going to TType. The column list
    ''' matches InitTicket, but this version reads the result set it is given instead of MyResult.
    ''' </summary>
    Private Sub InitProduct(ByVal productResult As GBasic.GMDBResultSet, ByRef product As GTicket)
        product.CompanyCode.SQLToVB(productResult.rdoColumns("CompanyCode").Value)
        product.Code.SQLToVB(productResult.rdoColumns("Code").Value)
        product.MinUnit = productResult.rdoColumns("MinUnit").Value
        product.MaxUnit = productResult.rdoColumns("MaxUnit").Value
        product.TType = productResult.rdoColumns("Type").Value
        product.Label.SQLToVB(productResult.rdoColumns("Label").Value)
        product.InsertDate.SQLToVB(productResult.rdoColumns("InsertDate").Value)
        product.UpdateDate.SQLToVB(productResult.rdoColumns("UpdateDate").Value)
        product.ProductType_CompanyCode.SQLToVB(productResult.rdoColumns("ProductType_CompanyCode").Value)
        product.ProductType_Code.SQLToVB(productResult.rdoColumns("ProductType_Code").Value)
        product.CustomerType_CompanyCode.SQLToVB(productResult.rdoColumns("CustomerType_CompanyCode").Value)
        product.CustomerType_Code.SQLToVB(productResult.rdoColumns("CustomerType_Code").Value)
        product.Unit_CompanyCode.SQLToVB(productResult.rdoColumns("Unit_CompanyCode").Value)
        product.Unit_Code.SQLToVB(productResult.rdoColumns("Unit_Code").Value)
        product.SortOrder = productResult.rdoColumns("SortOrder").Value
    End Sub
    ''' <summary>
    ''' Opens MyResult over the price group's tickets and loads the first one through InitTicket,
    ''' which also requires a ParamTicket row for that ticket. Without a ticket group the company
    ''' code is passed as a query parameter; with one, tickets are joined to GroupTicket on company,
    ''' code and MinUnit. FindNextTicket continues on the same cursor.
    ''' </summary>
    Public Function FindFirstTicket(ByVal PriceGroup As GPriceGroup, ByRef Ticket As GTicket) As Boolean
        Dim MySQL As String
        Dim NbrResult As Integer
        Dim Values() As Object = Nothing

        FindFirstTicket = True
        MySQL = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,"
        MySQL &= "InsertDate,UpdateDate,ProductType_CompanyCode,ProductType_Code,"
        MySQL &= "CustomerType_CompanyCode,CustomerType_Code,Unit_CompanyCode,Unit_Code,SortOrder"
        ' The empty-string test decides whether the group restricts tickets; Group_Code.Value is
        ' read directly here, so Group_Code must be set on the object, whereas the other Find
        ' methods also accept Nothing.
        If PriceGroup.Group_Code.Value = "" Then
            MySQL = MySQL & " FROM Ticket "
            ' The ? placeholder is filled from Values by ExecuteQueryWithResult; in the
            ' ticket-group branch Values stays Nothing and the codes are written into the SQL text
            ' instead.
            MySQL = MySQL & " WHERE Ticket.CompanyCode=?"
            Values = {PriceGroup.CompanyCode.Value}
            MySQL &= GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTProduct, "Ticket")
        Else
            MySQL = MySQL & " FROM Ticket,GroupTicket "
            MySQL = MySQL & " WHERE GroupTicket.Group_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
            MySQL = MySQL & " AND GroupTicket.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
            MySQL &= " AND GroupTicket.Ticket_Code=Ticket.Code"
            MySQL &= " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
            MySQL &= " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
            MySQL &= GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTProduct, "Ticket")
        End If
        FindFirstTicket = GGlobal.MDB.ExecuteQueryWithResult(MySQL, MyResult, NbrResult, Values)
        If (NbrResult = 0) Then
            If Not MyResult Is Nothing Then MyResult.Close()
            FindFirstTicket = False
        End If
        If FindFirstTicket Then
            ' A successful query can still end as False here, when InitTicket finds no ParamTicket
            ' row for the first ticket; the error context is then set below.
            FindFirstTicket = InitTicket(PriceGroup, Ticket)
        End If
        If Not FindFirstTicket Then
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "FindFirstTicket"
        End If
    End Function

    ''' <summary>
    ''' Loads the current MyResult row into Ticket and completes it from a ParamTicket row: first
    ''' the one for this price group, then, if none exists, the one stored under
    ''' GDI.ReservedPriceGroup. Returns False only when both lookups fail, leaving Ticket with its
    ''' database columns but without any of the parameter fields.
    ''' </summary>
    Private Function InitTicket(ByVal PriceGroup As GPriceGroup, ByRef Ticket As GTicket) As Boolean
        Dim ParamTicket As New GParamTicket

        InitTicket = True

        Ticket.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Ticket.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Ticket.MinUnit = MyResult.rdoColumns("MinUnit").Value
        Ticket.MaxUnit = MyResult.rdoColumns("MaxUnit").Value
        Ticket.TType = MyResult.rdoColumns("Type").Value
        Ticket.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        Ticket.InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
        Ticket.UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
        Ticket.ProductType_CompanyCode.SQLToVB(MyResult.rdoColumns("ProductType_CompanyCode").Value)
        Ticket.ProductType_Code.SQLToVB(MyResult.rdoColumns("ProductType_Code").Value)
        Ticket.CustomerType_CompanyCode.SQLToVB(MyResult.rdoColumns("CustomerType_CompanyCode").Value)
        Ticket.CustomerType_Code.SQLToVB(MyResult.rdoColumns("CustomerType_Code").Value)
        Ticket.Unit_CompanyCode.SQLToVB(MyResult.rdoColumns("Unit_CompanyCode").Value)
        Ticket.Unit_Code.SQLToVB(MyResult.rdoColumns("Unit_Code").Value)
        Ticket.SortOrder = MyResult.rdoColumns("SortOrder").Value

        If Not GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, ParamTicket) Then
            ' The fallback key uses Ticket.CompanyCode as the price group company, so the reserved
            ' group's parameters are taken from the ticket owner's company rather than from the
            ' price group's company.
            If Not GGlobal.MTicket.FindParamTicket(Ticket.CompanyCode,
                        GGlobal.GDI.ReservedPriceGroup,
                        Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, ParamTicket) Then
                InitTicket = False
            End If
        End If
        If InitTicket Then
            Ticket.ValidityDateType = ParamTicket.ValidityDateType
            Ticket.Duration.Value = ParamTicket.Duration.Value
            Ticket.DurationUnit = ParamTicket.DurationUnit
            Ticket.Printable.Value = ParamTicket.Printable.Value
            Ticket.OnePrinting.Value = ParamTicket.OnePrinting.Value
            Ticket.PriceMode = ParamTicket.PriceMode
            Ticket.Tax_CompanyCode.Value = ParamTicket.Tax_CompanyCode.Value
            Ticket.TaxCode.Value = ParamTicket.TaxCode.Value
            Ticket.DefaultPrice.Value = ParamTicket.DefaultPrice.Value
            Ticket.ProrataPrice.Value = ParamTicket.ProrataPrice.Value
            Ticket.Discount.Value = ParamTicket.Discount.Value
            Ticket.Valid.Value = ParamTicket.Valid.Value
            Ticket.Calendar_CompanyCode.Value = ParamTicket.Calendar_CompanyCode.Value
            Ticket.Calendar_Code.Value = ParamTicket.Calendar_Code.Value
            Ticket.Calendar_Type.Value = ParamTicket.Calendar_Type.Value
            Ticket.Support_CompanyCode.Value = ParamTicket.Support_CompanyCode.Value
            Ticket.Support_Code.Value = ParamTicket.Support_Code.Value
        End If
    End Function
    ''' <summary>
    ''' Moves MyResult forward and loads the next ticket. Returns False at end of data, after
    ''' closing the cursor, or when InitTicket finds no parameters for that ticket. PriceGroup
    ''' should be the one given to FindFirstTicket, because it selects the ParamTicket rows.
    ''' </summary>
    Public Function FindNextTicket(ByVal PriceGroup As GPriceGroup, ByRef Ticket As GTicket) As Boolean
        FindNextTicket = True
        MyResult.MoveNext()
        If MyResult.EOF Then
            MyResult.Close()
            FindNextTicket = False
        End If

        If FindNextTicket Then
            FindNextTicket = InitTicket(PriceGroup, Ticket)
        End If
    End Function
    ''' <summary>
    ''' Inserts one PriceGroup row from every field of PriceGroup. With GCommit True the insert runs
    ''' inside its own transaction, ended with the insert's outcome; with GCommit False no
    ''' transaction call is made, so the statement runs inside whatever the caller has opened. On
    ''' failure the error context records company code and code.
    ''' </summary>
    Public Function AddNewPriceGroup(ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String

        AddNewPriceGroup = True

        MySQL = " Insert Into PriceGroup (CompanyCode,Code,Type,Label,Exclusive,Sale,"
        MySQL &= "Loyalty,InsertDate,UpdateDate,Group_CompanyCode,Group_Type,Group_Code,"
        MySQL &= "BPriceGroup_CompanyCode,BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder)"
        MySQL = MySQL & " values (" & PriceGroup.CompanyCode.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Code.VBtoSQL
        ' PGType, and further down Calendar_Type and SortOrder, are concatenated as numbers
        ' without quoting, while string, boolean and date fields go through their VBtoSQL
        ' conversions.
        MySQL = MySQL & "," & PriceGroup.PGType
        MySQL = MySQL & "," & PriceGroup.Label.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Exclusive.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & PriceGroup.Sale.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & PriceGroup.Loyalty.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & PriceGroup.InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & PriceGroup.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & PriceGroup.Group_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Group_Type.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Group_Code.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.BPriceGroup_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.BPriceGroup_Code.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Calendar_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.Calendar_Code.VBtoSQL
        ' The reserved price group is stored with NULL in Calendar_Type; InitPriceGroup skips that
        ' column when it is DBNull, so reading the reserved group back leaves the object's
        ' Calendar_Type as it was.
        If PriceGroup.Code.Value <> GGlobal.GDI.ReservedPriceGroup.Value Then
            MySQL = MySQL & "," & PriceGroup.Calendar_Type
        Else
            MySQL = MySQL & ",NULL"
        End If
        MySQL = MySQL & "," & PriceGroup.ExternalRef.VBtoSQL
        MySQL = MySQL & "," & PriceGroup.SortOrder
        MySQL = MySQL & ")"

        ' BeginTransaction's result gates the insert: if opening fails, the statement is not run
        ' and EndTransaction is still called, with False. The same pattern is used by every
        ' single-statement write in this class.
        If GCommit Then
            AddNewPriceGroup = GGlobal.MDB.BeginTransaction()
        End If
        If AddNewPriceGroup Then
            AddNewPriceGroup = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewPriceGroup)
        End If

        If Not AddNewPriceGroup Then
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "AddNewPriceGroup"
            GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
        End If
    End Function
    ''' <summary>
    ''' Rewrites the editable columns of the group identified by CompanyCode and Code and stamps
    ''' UpdateDate with the current time. Type, the ticket group columns, the calendar columns and
    ''' InsertDate are not in the SET list, so changes to them on the object are not saved here.
    ''' Transactions follow the GCommit pattern of AddNewPriceGroup.
    ''' </summary>
    Public Function UpdatePriceGroup(ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String
        Dim UpdateDate As New GBasic.GBDate

        UpdatePriceGroup = True

        UpdateDate.Value = Now()
        MySQL = " UPDATE PriceGroup SET "
        MySQL = MySQL & " Label = " & PriceGroup.Label.VBtoSQL
        MySQL = MySQL & ", Exclusive = " & PriceGroup.Exclusive.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & ", Sale = " & PriceGroup.Sale.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & ", Loyalty = " & PriceGroup.Loyalty.VBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & ", BPriceGroup_CompanyCode = " & PriceGroup.BPriceGroup_CompanyCode.VBtoSQL
        MySQL = MySQL & ", BPriceGroup_Code = " & PriceGroup.BPriceGroup_Code.VBtoSQL
        MySQL = MySQL & ", UpdateDate = " & UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & ",ExternalRef=" & PriceGroup.ExternalRef.VBtoSQL
        MySQL = MySQL & ",SortOrder=" & PriceGroup.SortOrder
        MySQL = MySQL & " WHERE CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Code" & PriceGroup.Code.VBtoSQLEgal

        If GCommit Then
            UpdatePriceGroup = GGlobal.MDB.BeginTransaction()
        End If
        If UpdatePriceGroup Then
            UpdatePriceGroup = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdatePriceGroup)
        End If
        If Not UpdatePriceGroup Then
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "UpdatePriceGroup"
            GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
        End If
    End Function
    ''' <summary>
    ''' Makes SortOrder follow the order of PriceGroups. Every group of each listed company is first
    ''' set to 0, the listed groups then get 1, 2, 3 and so on in list order, and finally any group
    ''' still at 0 in the last processed company receives the next number. Example: a company with
    ''' five groups and a list of three gives the listed ones 1, 2 and 3 and both others 4.
    ''' </summary>
    Public Function UpdatePriceGroupSortOrder(ByVal PriceGroups As List(Of GPriceGroup), ByVal GCommit As Boolean) As Boolean
        UpdatePriceGroupSortOrder = False

        Dim MySQL As String
        Dim MySortOrder As Long = 1
        Dim CurrentCompanyCode As New GBasic.GBString

        ' With GCommit True, ResetCompanyPriceGroupSortOrder opens and ends its own transaction
        ' before the numbering transaction below is opened, so the reset and the numbering are
        ' separate units of work.
        If Me.ResetCompanyPriceGroupSortOrder(PriceGroups, GCommit) Then
            UpdatePriceGroupSortOrder = True
            If GCommit Then
                UpdatePriceGroupSortOrder = GGlobal.MDB.BeginTransaction
            End If

            For Each priceGroup As GPriceGroup In PriceGroups
                MySQL = "UPDATE PriceGroup SET"
                MySQL = MySQL & " SortOrder=" & MySortOrder
                MySQL = MySQL & " WHERE CompanyCode" & priceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND Code" & priceGroup.Code.VBtoSQLEgal

                If UpdatePriceGroupSortOrder Then
                    UpdatePriceGroupSortOrder = GGlobal.MDB.ExecuteQuery(MySQL)
                End If
                ' CurrentCompanyCode ends up holding the company of the last entry reached, and
                ' only that company's leftover rows are numbered after the loop.
                CurrentCompanyCode.Value = priceGroup.CompanyCode.Value
                MySortOrder += 1

                ' The first failing UPDATE stops the loop and records which group failed; the
                ' leftover update is then skipped and the transaction is ended with False.
                If Not UpdatePriceGroupSortOrder Then
                    GGlobal.GDI.Error.Class = "GMPriceGroup"
                    GGlobal.GDI.Error.Method = "UpdatePriceGroupSortOrder"
                    GGlobal.GDI.Error.Info = priceGroup.CompanyCode.Value & " " & priceGroup.Code.Value

                    Exit For
                End If
            Next

            ' All unlisted groups get the same value, one past the last number used in the loop,
            ' so they sort after the listed ones and keep no order among themselves.
            If UpdatePriceGroupSortOrder Then
                MySQL = "UPDATE PriceGroup SET"
                MySQL = MySQL & " SortOrder=" & MySortOrder
                MySQL = MySQL & " WHERE CompanyCode" & CurrentCompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND SortOrder=0"

                UpdatePriceGroupSortOrder = GGlobal.MDB.ExecuteQuery(MySQL)

                If Not UpdatePriceGroupSortOrder Then
                    GGlobal.GDI.Error.Class = "GMPriceGroup"
                    GGlobal.GDI.Error.Method = "UpdatePriceGroupSortOrder"
                    GGlobal.GDI.Error.Info = CurrentCompanyCode.Value
                End If
            End If

            If GCommit Then
                GGlobal.MDB.EndTransaction(UpdatePriceGroupSortOrder)
            End If
        End If
    End Function
    ''' <summary>
    ''' Sets SortOrder to 0 for every price group of each company appearing in PriceGroups; a
    ''' company listed several times is reset once per entry with the same statement. It stops at
    ''' the first failing update and, with GCommit True, ends its transaction with that outcome. The
    ''' error context names the method ResetPriceGroupSortOrder.
    ''' </summary>
    Private Function ResetCompanyPriceGroupSortOrder(ByVal PriceGroups As List(Of GPriceGroup), ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String

        ResetCompanyPriceGroupSortOrder = True
        If GCommit Then
            ResetCompanyPriceGroupSortOrder = GGlobal.MDB.BeginTransaction()
        End If
        For Each priceGroup As GPriceGroup In PriceGroups
            If Not ResetCompanyPriceGroupSortOrder Then Exit For
            MySQL = "UPDATE PriceGroup SET SortOrder=0"
            MySQL = MySQL & " WHERE CompanyCode" & priceGroup.CompanyCode.VBtoSQLEgal
            ResetCompanyPriceGroupSortOrder = GGlobal.MDB.ExecuteQuery(MySQL)
        Next
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResetCompanyPriceGroupSortOrder)
        End If
        If Not ResetCompanyPriceGroupSortOrder Then
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "ResetPriceGroupSortOrder"
            GGlobal.GDI.Error.Info = String.Empty
        End If
    End Function
    ''' <summary>
    ''' Deletes a price group and its dependent rows. With All False it first refuses, through
    ''' GDI.Error.Init with a module-specific message, when any connected module still references
    ''' the group; with All True it skips those checks and removes or clears the references itself.
    ''' Each step runs only while RecordSetNumber is still True, so the first link found or failure
    ''' stops everything after it.
    ''' </summary>
    Public Function DeletePriceGroup(ByVal PriceGroup As GPriceGroup, ByVal All As Boolean, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String
        Dim RecordSetNumber As Boolean
        Dim RecordSet As GBasic.GMDBResultSet = Nothing
        Dim NbrResult As Integer

        RecordSetNumber = True

        'Check ContractPriceGroup
        If All = False Then
            ' The cash desk contract check runs only when the GDCB connection exists; each module
            ' check below is likewise skipped when its connection is Nothing, so a module that is
            ' not connected never blocks the delete.
            If Not GGlobal.GDI.GDCB Is Nothing Then
                MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.GDI.GDCB.ExecuteQueryWithResult(MySQL, RecordSet, NbrResult)
                If RecordSetNumber Then
                    If NbrResult > 0 Then
                        ' The refusal is reported with EValidateLinkBlock at error level ELError;
                        ' setting RecordSetNumber to False skips all later checks and the whole
                        ' delete.
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EValidateLinkBlock, GBasic.GDeclaration.EErrorLevel.ELError, "GMPriceGroup", "DeletePriceGroup")
                        RecordSetNumber = False
                    End If
                End If
                RecordSet.Close()
            End If
        End If

        'Check Contract of Bed Publication
        If (All = False) And (RecordSetNumber <> 0) Then
            ' RecordSetNumber is Boolean; under Option Strict Off the comparison with 0 in the
            ' test above converts True to -1, so it reads as "no earlier check refused or failed".
            If Not GGlobal.GDI.GDCBedDay Is Nothing Then
                MySQL = "SELECT CompanyCode,Code FROM Contract"
                MySQL = MySQL & " WHERE CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                ' The bed and reservation Contract tables are also filtered on CompanyCode equal
                ' to the price group's company, so only contracts of that company count as links
                ' here.
                MySQL = MySQL & " AND PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.GDI.GDCBedDay.ExecuteQueryWithResult(MySQL, RecordSet, NbrResult)
                If RecordSetNumber Then
                    If NbrResult > 0 Then
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EValidateLinkBed, GBasic.GDeclaration.EErrorLevel.ELError, "GMPriceGroup", "DeletePriceGroup")
                        RecordSetNumber = False
                    End If
                End If
                RecordSet.Close()
            End If
        End If

        'check with contract of reservation module
        If (All = False) And (RecordSetNumber <> 0) Then
            If Not GGlobal.GDI.GDCReservation Is Nothing Then
                MySQL = "SELECT CompanyCode,Code FROM Contract"
                MySQL = MySQL & " WHERE CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.GDI.GDCReservation.ExecuteQueryWithResult(MySQL, RecordSet, NbrResult)
                If RecordSetNumber Then
                    If NbrResult > 0 Then
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EValidateLinkReservation, GBasic.GDeclaration.EErrorLevel.ELError, "GMPriceGroup", "DeletePriceGroup")
                        RecordSetNumber = False
                    End If
                End If
                RecordSet.Close()
            End If
        End If

        'Check ContractPriceGroup of communication module
        If (All = False) And (RecordSetNumber <> 0) Then
            If Not GGlobal.GDI.GDCComm Is Nothing Then
                MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.GDI.GDCComm.ExecuteQueryWithResult(MySQL, RecordSet, NbrResult)
                If RecordSetNumber Then
                    If NbrResult > 0 Then
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EValidateLinkComm, GBasic.GDeclaration.EErrorLevel.ELError, "GMPriceGroup", "DeletePriceGroup")
                        RecordSetNumber = False
                    End If
                End If
                RecordSet.Close()
            End If
        End If

        'Check ConstractPriceGroup and ContractPriceGroupLink Of Driver Module
        If (All = False) And (RecordSetNumber <> 0) Then
            If Not GGlobal.GDI.GDCRide Is Nothing Then
                MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.GDI.GDCRide.ExecuteQueryWithResult(MySQL, RecordSet, NbrResult)
                If Not RecordSet Is Nothing Then
                    RecordSet.Close()
                End If
                ' For the ride module a link exists either through ContractPriceGroup or, when
                ' that query found no rows, through ContractPriceGroupLink on either its
                ' IPriceGroup or its RPriceGroup column pair; NbrResult from whichever query ran
                ' last decides.
                If (RecordSetNumber And (NbrResult = 0)) Then
                    MySQL = " SELECT CompanyCode,Contract_Code"
                    MySQL &= " FROM ContractPriceGroupLink"
                    MySQL = MySQL & " WHERE (IPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND IPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    MySQL = MySQL & " ) OR ( RPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND RPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    MySQL &= ")"
                    RecordSetNumber = GGlobal.GDI.GDCRide.ExecuteQueryWithResult(MySQL, RecordSet, NbrResult)
                    If Not RecordSet Is Nothing Then
                        RecordSet.Close()
                    End If
                End If
                If (RecordSetNumber And (NbrResult > 0)) Then
                    GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EValidateLinkRide, GBasic.GDeclaration.EErrorLevel.ELError, "GMPriceGroup", "DeletePriceGroup")
                    RecordSetNumber = False
                End If
            End If
        End If

        ' Deletion starts only when no link was found. With GCommit True a transaction is opened
        ' on the main database and then on each module connection that exists, and opening stops
        ' at the first one that fails.
        If RecordSetNumber = True Then
            If GCommit Then
                RecordSetNumber = GGlobal.MDB.BeginTransaction()
                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCB Is Nothing Then
                        RecordSetNumber = GGlobal.GDI.GDCB.BeginTransaction
                    End If
                End If
                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCBedDay Is Nothing Then
                        RecordSetNumber = GGlobal.GDI.GDCBedDay.BeginTransaction
                    End If
                End If
                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCReservation Is Nothing Then
                        RecordSetNumber = GGlobal.GDI.GDCReservation.BeginTransaction
                    End If
                End If
                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCComm Is Nothing Then
                        RecordSetNumber = GGlobal.GDI.GDCComm.BeginTransaction
                    End If
                End If
                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCRide Is Nothing Then
                        RecordSetNumber = GGlobal.GDI.GDCRide.BeginTransaction
                    End If
                End If
            End If

            ' Child tables keyed by PriceGroup_CompanyCode and PriceGroup_Code are emptied before
            ' the PriceGroup row itself is deleted, in a fixed order: prices, print formats,
            ' supports, extra information, link tickets and ticket parameters.
            If RecordSetNumber = True Then
                MySQL = " DELETE FROM Price "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.MDB.ExecuteQuery(MySQL)
            End If

            If RecordSetNumber = True Then
                MySQL = " DELETE FROM PriceGroupTicketPrintFormat "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.MDB.ExecuteQuery(MySQL)
            End If

            If RecordSetNumber = True Then
                MySQL = " DELETE FROM PriceGroupTicketSupport "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.MDB.ExecuteQuery(MySQL)
            End If

            If RecordSetNumber = True Then
                MySQL = " DELETE FROM PriceGroupTicketMoreInfo "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.MDB.ExecuteQuery(MySQL)
            End If

            If RecordSetNumber = True Then
                MySQL = " DELETE FROM PriceGroupLinkTicket "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.MDB.ExecuteQuery(MySQL)
            End If

            If RecordSetNumber = True Then
                MySQL = " DELETE FROM ParamTicket "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.MDB.ExecuteQuery(MySQL)
            End If

            ' With All True, contract references are handled as well: ContractPriceGroup rows are
            ' deleted in the main database and in the cash desk, ride and communication databases;
            ' bed and reservation contracts keep their rows but get both price group columns set
            ' to NULL; ride link rows are deleted for both column pairs.
            If All = True Then
                If RecordSetNumber = True Then
                    MySQL = " DELETE FROM ContractPriceGroup "
                    MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    RecordSetNumber = GGlobal.MDB.ExecuteQuery(MySQL)
                End If

                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCB Is Nothing Then
                        MySQL = " DELETE FROM ContractPriceGroup "
                        MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                        MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                        RecordSetNumber = GGlobal.GDI.GDCB.ExecuteQuery(MySQL)
                    End If
                End If

                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCBedDay Is Nothing Then
                        MySQL = "UPDATE Contract SET"
                        MySQL &= " PriceGroup_CompanyCode=NULL"
                        MySQL &= ",PriceGroup_Code=NULL"
                        MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                        MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                        RecordSetNumber = GGlobal.GDI.GDCBedDay.ExecuteQuery(MySQL)
                    End If
                End If

                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCReservation Is Nothing Then
                        MySQL = "UPDATE Contract SET"
                        MySQL &= " PriceGroup_CompanyCode=NULL"
                        MySQL &= ",PriceGroup_Code=NULL"
                        MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                        MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                        RecordSetNumber = GGlobal.GDI.GDCReservation.ExecuteQuery(MySQL)
                    End If
                End If

                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCRide Is Nothing Then
                        MySQL = "DELETE FROM ContractPriceGroup"
                        MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                        MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                        RecordSetNumber = GGlobal.GDI.GDCRide.ExecuteQuery(MySQL)
                    End If
                End If

                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCRide Is Nothing Then
                        MySQL = "DELETE FROM ContractPriceGroupLink"
                        MySQL = MySQL & " WHERE RPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                        MySQL = MySQL & " AND RPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                        RecordSetNumber = GGlobal.GDI.GDCRide.ExecuteQuery(MySQL)
                    End If
                End If

                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCRide Is Nothing Then
                        MySQL = "DELETE FROM ContractPriceGroupLink"
                        MySQL = MySQL & " WHERE IPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                        MySQL = MySQL & " AND IPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                        RecordSetNumber = GGlobal.GDI.GDCRide.ExecuteQuery(MySQL)
                    End If
                End If

                If RecordSetNumber = True Then
                    If Not GGlobal.GDI.GDCComm Is Nothing Then
                        MySQL = "DELETE FROM ContractPriceGroup "
                        MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                        MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                        RecordSetNumber = GGlobal.GDI.GDCComm.ExecuteQuery(MySQL)
                    End If
                End If
                ' Links from cash desk models are removed only on the All path; with All False
                ' this table is neither checked nor cleared.
                If RecordSetNumber = True Then
                    'Delete CashDeskModel Links
                    MySQL = " DELETE FROM CashDeskModelPriceGroup "
                    MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                    MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                    RecordSetNumber = GGlobal.MDB.ExecuteQuery(MySQL)
                End If
            End If

            ' Localized labels of the group are deleted before the PriceGroup row, and a failure
            ' here stops the final delete.
            If RecordSetNumber = True Then
                'Label Deletion
                RecordSetNumber = MLocalizedLabel.DeleteAll(PriceGroup.CompanyCode, PriceGroup.Code, 0, GDeclaration.ELocalizationObjectType.EPriceGroup, False)
            End If

            If RecordSetNumber = True Then
                MySQL = " DELETE FROM PriceGroup "
                MySQL = MySQL & " WHERE CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND Code" & PriceGroup.Code.VBtoSQLEgal
                RecordSetNumber = GGlobal.MDB.ExecuteQuery(MySQL)
            End If

            ' Every connection that exists is ended with the same RecordSetNumber, so all of them
            ' receive one shared outcome for the delete.
            If GCommit Then
                GGlobal.MDB.EndTransaction(RecordSetNumber)
                If Not GGlobal.GDI.GDCB Is Nothing Then
                    GGlobal.GDI.GDCB.EndTransaction(RecordSetNumber)
                End If
                If Not GGlobal.GDI.GDCBedDay Is Nothing Then
                    GGlobal.GDI.GDCBedDay.EndTransaction(RecordSetNumber)
                End If
                If Not GGlobal.GDI.GDCReservation Is Nothing Then
                    GGlobal.GDI.GDCReservation.EndTransaction(RecordSetNumber)
                End If
                If Not GGlobal.GDI.GDCComm Is Nothing Then
                    GGlobal.GDI.GDCComm.EndTransaction(RecordSetNumber)
                End If
                If Not GGlobal.GDI.GDCRide Is Nothing Then
                    GGlobal.GDI.GDCRide.EndTransaction(RecordSetNumber)
                End If
            End If
            If Not MyResult Is Nothing Then MyResult.Close()
            ' This generic context is only written when the delete path itself ran and failed; a
            ' refused delete keeps the link error already set by Error.Init.
            If RecordSetNumber = False Then
                GGlobal.GDI.Error.Class = "GMPriceGroup"
                GGlobal.GDI.Error.Method = "DeletePriceGroup"
                GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
            End If
        End If

        DeletePriceGroup = RecordSetNumber
    End Function

    ''' <summary>
    ''' Sets SortOrder to 0 on every PriceGroup row of every company, since the statement has no
    ''' WHERE clause, using the same GCommit transaction pattern as the other writes.
    ''' </summary>
    Public Function ResetPriceGroupSortOrder(ByVal GCommit As Boolean) As Boolean
        ResetPriceGroupSortOrder = True

        Dim MySQL As String

        MySQL = "UPDATE PriceGroup SET"
        MySQL &= " SortOrder=0"

        If GCommit Then
            ResetPriceGroupSortOrder = GGlobal.MDB.BeginTransaction()
        End If
        If ResetPriceGroupSortOrder Then
            ResetPriceGroupSortOrder = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResetPriceGroupSortOrder)
        End If

        If Not ResetPriceGroupSortOrder Then
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "ResetPriceGroupSortOrder"
            GGlobal.GDI.Error.Info = String.Empty
        End If
    End Function
    ''' <summary>
    ''' Builds a readable list of everything that references the price group: each entry in Codes is
    ''' a translated label, a space, then the referencing company code and contract or model code
    ''' joined by " - ". WithPriceGroup becomes True when another price group uses this one as its
    ''' base group. The checks run in a fixed order, the first failing query stops all later ones,
    ''' and False means a query failure, not that links exist. MyResult is closed at the end if
    ''' still set.
    ''' </summary>
    Public Function ControlLink(ByVal PriceGroup As GPriceGroup, ByRef WithPriceGroup As Boolean, ByRef Codes As GBasic.GCollectionString) As Boolean
        Dim MySQL As String
        Dim RecordSet As GBasic.GMDBResultSet = Nothing
        Dim RecordSetNbr As Boolean
        Dim Nbr As Integer
        Dim I As Short
        Dim Text As String

        'Business variable
        RecordSetNbr = True
        WithPriceGroup = False

        'Text of links
        Dim ContractCustomerLink As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblContractCustomer)
        ' All link labels are fetched once before the checks, so each loop only concatenates text.
        Dim BlockContractLink As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblBlockContract)
        GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblBedContract)
        Dim BedDayContractLink As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ElblBedDayContract)
        Dim ReservationContractLink As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ElblReservationContract)
        Dim CashDeskModelLink As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblCashDeskModel)
        Dim PriceGroupLink As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ELblPriceGroup)
        Dim RideContractLink As String = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.ElblRideContract)

        'Check Customer Contracts 
        MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
        MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
        If RecordSetNbr Then
            RecordSetNbr = GGlobal.MDB.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
        End If
        If RecordSetNbr Then
            ' The loop is bounded by the count returned with the result set; the later checks use
            ' 1 To Nbr, which also runs Nbr times, so either form reads each row once.
            For I = 0 To Nbr - 1
                ' Trim removes surrounding spaces from both codes before they are joined to the
                ' label.
                Text = ContractCustomerLink & " " & Trim(RecordSet.rdoColumns("CompanyCode").Value) & " - " & Trim(RecordSet.rdoColumns("Contract_Code").Value)
                Codes.Add(Text)
                RecordSet.MoveNext()
            Next I
            RecordSet.Close()
        End If

        'Check Block Contract of cashdesk module
        If (RecordSetNbr = True) Then
            If Not GGlobal.GDI.GDCB Is Nothing Then
                MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                If RecordSetNbr Then
                    RecordSetNbr = GGlobal.GDI.GDCB.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
                End If
                If RecordSetNbr Then
                    For I = 0 To Nbr - 1
                        Text = BlockContractLink & " " & Trim(RecordSet.rdoColumns("CompanyCode").Value) & " - " & Trim(RecordSet.rdoColumns("Contract_Code").Value)
                        Codes.Add(Text)
                        RecordSet.MoveNext()
                    Next I
                    RecordSet.Close()
                End If
            End If
        End If


        'Check Contract of Bed Publication 
        If (RecordSetNbr = True) Then
            If Not GGlobal.GDI.GDCBedDay Is Nothing Then
                MySQL = "SELECT CompanyCode, Code"
                MySQL &= " FROM Contract"
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                If RecordSetNbr Then
                    RecordSetNbr = GGlobal.GDI.GDCBedDay.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
                End If
                If RecordSetNbr Then
                    For I = 1 To Nbr
                        Text = BedDayContractLink & " " & Trim(RecordSet.rdoColumns("CompanyCode").Value) & " - " & Trim(RecordSet.rdoColumns("Code").Value)
                        Codes.Add(Text)
                        RecordSet.MoveNext()
                    Next I
                    RecordSet.Close()
                End If
            End If
        End If

        'Check Contracts of the ride module
        If (RecordSetNbr = True) Then
            ' For the ride module both ContractPriceGroup and the RPriceGroup column pair of
            ' ContractPriceGroupLink are listed, each entry under the same ride contract label.
            If Not GGlobal.GDI.GDCRide Is Nothing Then
                MySQL = " SELECT CompanyCode,Contract_Code FROM ContractPriceGroup "
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                If RecordSetNbr Then
                    RecordSetNbr = GGlobal.GDI.GDCRide.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
                End If
                If RecordSetNbr Then
                    For I = 1 To Nbr
                        Text = RideContractLink & " " & Trim(RecordSet.rdoColumns("CompanyCode").Value) & " - " & Trim(RecordSet.rdoColumns("Contract_Code").Value)
                        Codes.Add(Text)
                        RecordSet.MoveNext()
                    Next I
                    RecordSet.Close()
                End If

                MySQL = "SELECT CompanyCode, Contract_Code"
                MySQL &= " FROM ContractPriceGroupLink"
                MySQL = MySQL & " WHERE RPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND RPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                If RecordSetNbr Then
                    RecordSetNbr = GGlobal.GDI.GDCRide.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
                End If
                If RecordSetNbr Then
                    For I = 1 To Nbr
                        Text = RideContractLink & " " & Trim(RecordSet.rdoColumns("CompanyCode").Value) & " - " & Trim(RecordSet.rdoColumns("Contract_Code").Value)
                        Codes.Add(Text)
                        RecordSet.MoveNext()
                    Next I
                    RecordSet.Close()
                End If
            End If
        End If


        'Check With Reservation Module
        If (RecordSetNbr = True) Then
            If Not GGlobal.GDI.GDCReservation Is Nothing Then
                MySQL = "SELECT CompanyCode, Code"
                MySQL &= " FROM Contract"
                MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
                If RecordSetNbr Then
                    RecordSetNbr = GGlobal.GDI.GDCReservation.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
                End If
                If RecordSetNbr Then
                    For I = 1 To Nbr
                        Text = ReservationContractLink & " " & Trim(RecordSet.rdoColumns("CompanyCode").Value) & " - " & Trim(RecordSet.rdoColumns("Code").Value)
                        Codes.Add(Text)
                        RecordSet.MoveNext()
                    Next I
                    RecordSet.Close()
                End If
            End If
        End If

        ' Check if exists in CashDeskModelPriceGroup
        MySQL = " SELECT CashDeskModel_CompanyCode,CashDeskModel_Code FROM CashDeskModelPriceGroup "
        MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
        If RecordSetNbr Then
            RecordSetNbr = GGlobal.MDB.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
        End If
        If RecordSetNbr Then
            For I = 0 To Nbr - 1
                Text = CashDeskModelLink & " " & Trim(RecordSet.rdoColumns("CashDeskModel_CompanyCode").Value) & " - " & Trim(RecordSet.rdoColumns("CashDeskModel_Code").Value)
                Codes.Add(Text)
                RecordSet.MoveNext()
            Next I
            RecordSet.Close()
        End If

        ' Check if exists in PriceGroup
        MySQL = " SELECT CompanyCode,Code FROM PriceGroup "
        ' A price group whose BPriceGroup columns point at this group uses it as its base; this is
        ' the only check that sets WithPriceGroup, which tells the caller another price group
        ' depends on this one.
        MySQL = MySQL & " WHERE BPriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND BPriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
        If RecordSetNbr Then
            RecordSetNbr = GGlobal.MDB.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
        End If
        If RecordSetNbr Then
            For I = 0 To Nbr - 1
                WithPriceGroup = True
                Text = PriceGroupLink & " " & Trim(RecordSet.rdoColumns("CompanyCode").Value) & " - " & Trim(RecordSet.rdoColumns("Code").Value)
                Codes.Add(Text)
                RecordSet.MoveNext()
            Next I
            RecordSet.Close()
        End If

        'Ending
        If Not MyResult Is Nothing Then MyResult.Close()
        If RecordSetNbr = False Then
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "ControlLink"
            GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
        End If
        ControlLink = RecordSetNbr
    End Function

    ''' <summary>
    ''' Removes every Price row of the group while keeping the group and its other dependent tables,
    ''' using the GCommit transaction pattern.
    ''' </summary>
    Public Function DeleteAllPricesInPriceGroup(ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean
        DeleteAllPricesInPriceGroup = True
        Dim MySQL As String

        If GCommit Then
            DeleteAllPricesInPriceGroup = GGlobal.MDB.BeginTransaction()
        End If
        If DeleteAllPricesInPriceGroup Then
            MySQL = " DELETE FROM Price "
            MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
            MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
            DeleteAllPricesInPriceGroup = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteAllPricesInPriceGroup)
        End If
        If Not DeleteAllPricesInPriceGroup Then
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "DeleteAllPricesInPriceGroup"
            GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
        End If
    End Function

    ''' <summary>
    ''' Replaces priceGroupList with a new collection holding the groups of the company whose Label
    ''' equals Label exactly; the reserved group is not excluded. The collection is created before
    ''' the query runs, so the caller receives an empty collection rather than Nothing when the
    ''' query fails or matches nothing.
    ''' </summary>
    Public Function FindPriceGroupListWithLabel(ByVal CompanyCode As GBasic.GBString, ByVal Label As GBasic.GBString, ByRef priceGroupList As GCollectionGPriceGroup) As Boolean
        Dim MySQL As String
        Dim RS As GBasic.GMDBResultSet = Nothing

        FindPriceGroupListWithLabel = True
        priceGroupList = New GCollectionGPriceGroup

        MySQL = "SELECT CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate,"
        MySQL &= "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode,"
        MySQL &= "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder"
        MySQL &= " FROM PriceGroup"
        MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Label" & Label.VBtoSQLEgal
        MySQL &= GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTPriceCategory, "")
        FindPriceGroupListWithLabel = GGlobal.MDB.ExecuteQueryWithResultNoNbr(MySQL, RS)

        If FindPriceGroupListWithLabel Then
            Do While Not RS.EOF
                ' Declaring priceGroup with New inside the loop gives a fresh object for each row,
                ' so collection entries do not share an instance.
                Dim priceGroup As New GPriceGroup

                InitPriceGroup(RS, priceGroup)
                priceGroupList.Add(priceGroup)

                RS.MoveNext()
            Loop
        End If
        If Not RS Is Nothing Then RS.Close()
    End Function

    ''' <summary>
    ''' Loads one price group by company code and code. Anything other than exactly one row,
    ''' including none, is reported through Error.Init with EFindPriceGroup and both codes, and
    ''' PriceGroup is left untouched.
    ''' </summary>
    Public Function FindPriceGroup(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        Dim MySQL As String
        Dim RecordSetNbr As Boolean
        Dim RecordSet As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer

        RecordSetNbr = True
        MySQL = " SELECT CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate,"
        MySQL &= "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode,"
        MySQL &= "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder"
        MySQL &= " FROM PriceGroup"
        MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Code" & Code.VBtoSQLEgal
        If RecordSetNbr = True Then
            RecordSetNbr = GGlobal.MDB.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
        End If
        If RecordSetNbr = True Then
            If Nbr <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindPriceGroup, GBasic.GDeclaration.EErrorLevel.ELError, "GMPriceGroup", "FindPriceGroup", CompanyCode.Value & " " & Code.Value)
                RecordSetNbr = False
            Else
                InitPriceGroup(RecordSet, PriceGroup)
            End If
        End If
        If Not RecordSet Is Nothing Then RecordSet.Close()
        FindPriceGroup = RecordSetNbr
    End Function

    ''' <summary>
    ''' Looks up price groups of any company by ExternalRef using LIKE: the pattern is '*' followed
    ''' by the value and is turned into the LIKE operand by TranslateLikeCriteria, so the match
    ''' depends on how that method treats the leading '*'. Returns Nothing when the query fails,
    ''' otherwise a collection that can be empty.
    ''' </summary>
    Public Function FindPriceGroupByPriceCategoryExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPriceGroup)
        Dim MySQL As String
        Dim RecordSet As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim result As GBasic.GGenericCollection(Of GPriceGroup) = Nothing

        'Check if existing
        Dim LikeRef As New GBasic.GBString
        LikeRef.Value = "*" & ExternalRef.Value
        MySQL = " SELECT CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate,"
        MySQL &= "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode,"
        MySQL &= "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder"
        MySQL &= " FROM PriceGroup"
        MySQL = MySQL & " WHERE ExternalRef LIKE " & LikeRef.TranslateLikeCriteria(False)
        If GGlobal.MDB.ExecuteQueryWithResult(MySQL, RecordSet, Nbr) Then
            result = New GBasic.GGenericCollection(Of GPriceGroup)()
            Do While Not RecordSet.EOF
                Dim priceGroup As New GPriceGroup()
                InitPriceGroup(RecordSet, priceGroup)
                result.Add(priceGroup)
                RecordSet.MoveNext()
            Loop
        End If
        If Not RecordSet Is Nothing Then
            RecordSet.Close()
        End If

        Return (result)
    End Function


    ''' <summary>
    ''' Same as the previous lookup but with an exact ExternalRef comparison across all companies;
    ''' Nothing on query failure, otherwise a possibly empty collection.
    ''' </summary>
    Public Function FindPriceGroupByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPriceGroup)
        Dim MySQL As String
        Dim RecordSet As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim result As GBasic.GGenericCollection(Of GPriceGroup) = Nothing

        MySQL = " SELECT CompanyCode,Code,Type,Label,Exclusive,Sale,Loyalty,InsertDate,UpdateDate,"
        MySQL &= "Group_CompanyCode,Group_Type,Group_Code,BPriceGroup_CompanyCode,"
        MySQL &= "BPriceGroup_Code,Calendar_CompanyCode,Calendar_Code,Calendar_Type,ExternalRef,SortOrder"
        MySQL &= " FROM PriceGroup"
        MySQL = MySQL & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal
        If GGlobal.MDB.ExecuteQueryWithResult(MySQL, RecordSet, Nbr) Then
            result = New GBasic.GGenericCollection(Of GPriceGroup)()
            Do While Not RecordSet.EOF
                Dim priceGroup As New GPriceGroup()
                InitPriceGroup(RecordSet, priceGroup)
                result.Add(priceGroup)
                RecordSet.MoveNext()
            Loop
        End If
        If Not RecordSet Is Nothing Then
            RecordSet.Close()
        End If

        Return (result)
    End Function

    ''' <summary>
    ''' Copies one PriceGroup row; every query here that selects the full PriceGroup column list and
    ''' maps it through this method needs each column it reads, so a column added to those SELECTs
    ''' must also be read here. Calendar_Type is assigned only when not DBNull, because it is a
    ''' plain value without SQLToVB and the reserved group stores NULL there.
    ''' </summary>
    Private Sub InitPriceGroup(ByVal MyResult As GBasic.GMDBResultSet, ByRef PriceGroup As GPriceGroup)
        PriceGroup.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        PriceGroup.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        PriceGroup.PGType = MyResult.rdoColumns("Type").Value
        PriceGroup.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        PriceGroup.Exclusive.SQLToVB(MyResult.rdoColumns("Exclusive").Value)
        PriceGroup.Sale.SQLToVB(MyResult.rdoColumns("Sale").Value)
        PriceGroup.Loyalty.SQLToVB(MyResult.rdoColumns("Loyalty").Value)
        PriceGroup.InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
        PriceGroup.UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
        PriceGroup.Group_CompanyCode.SQLToVB(MyResult.rdoColumns("Group_CompanyCode").Value)
        PriceGroup.Group_Code.SQLToVB(MyResult.rdoColumns("Group_Code").Value)
        PriceGroup.Group_Type.SQLToVB(MyResult.rdoColumns("Group_Type").Value)
        PriceGroup.BPriceGroup_CompanyCode.SQLToVB(MyResult.rdoColumns("BPriceGroup_CompanyCode").Value)
        PriceGroup.BPriceGroup_Code.SQLToVB(MyResult.rdoColumns("BPriceGroup_Code").Value)
        PriceGroup.Calendar_CompanyCode.SQLToVB(MyResult.rdoColumns("Calendar_CompanyCode").Value)
        PriceGroup.Calendar_Code.SQLToVB(MyResult.rdoColumns("Calendar_Code").Value)
        If Not IsDBNull(MyResult.rdoColumns("Calendar_Type").Value) Then
            PriceGroup.Calendar_Type = MyResult.rdoColumns("Calendar_Type").Value
        End If
        PriceGroup.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        PriceGroup.SortOrder = MyResult.rdoColumns("SortOrder").Value
    End Sub

    ''' <summary>
    ''' Inserts one Price row. InsertDate and UpdateDate both receive the current time, whatever the
    ''' object holds in those fields. The error context is reported under the class name GMPrice.
    ''' </summary>
    Public Function AddNewPrice(ByVal Price As GPrice, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String
        ' This local named Now hides the Now function inside the method; Today.Now still reaches
        ' the current date and time because Now is a shared member of the Date value that Today
        ' returns.
        Dim Now As New GBasic.GBDate

        AddNewPrice = True
        Now.Value = Today.Now

        MySQL = " INSERT INTO Price (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,"
        MySQL &= "Ticket_MinUnit,PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType,PeriodType_Code,TCurrency_CompanyCode, "
        MySQL &= "TCurrency_Code,Price,MoreUnitPrice,DiscountPrice,DiscountMoreUnitPrice,InsertDate,UpdateDate,ExternalRef)"
        MySQL = MySQL & " VALUES (" & Price.CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Price.PriceGroup_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Price.PriceGroup_Code.VBtoSQL
        MySQL = MySQL & "," & Price.Ticket_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Price.Ticket_Code.VBtoSQL
        MySQL = MySQL & "," & Price.Ticket_MinUnit
        MySQL = MySQL & "," & Price.PeriodType_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Price.PeriodType_cal.VBtoSQL
        MySQL = MySQL & "," & Price.PeriodType_CalType
        MySQL = MySQL & "," & Price.PeriodType_Code.VBtoSQL
        MySQL = MySQL & "," & Price.TCurrency_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Price.TCurrency_Code.VBtoSQL
        MySQL = MySQL & "," & Price.Price.VBtoSQL
        MySQL = MySQL & "," & Price.MoreUnitPrice.VBtoSQL
        MySQL = MySQL & "," & Price.DiscountPrice.VBtoSQL
        MySQL = MySQL & "," & Price.DiscountMoreUnitPrice.VBtoSQL
        MySQL = MySQL & "," & Now.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & Now.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & "," & Price.ExternalRef.VBtoSQL
        MySQL = MySQL & ")"

        If GCommit Then
            AddNewPrice = GGlobal.MDB.BeginTransaction()
        End If
        If AddNewPrice Then
            AddNewPrice = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewPrice)
        End If

        If Not AddNewPrice Then
            GGlobal.GDI.Error.Class = "GMPrice"
            GGlobal.GDI.Error.Method = "AddNewPrice"
            GGlobal.GDI.Error.Info = Price.CompanyCode.Value & " " & Price.PriceGroup_Code.Value & " " & Price.Ticket_Code.Value & " " & Price.Ticket_MinUnit & " " & Price.PeriodType_cal.Value & " " & Price.PeriodType_Code.Value & " " & Price.TCurrency_Code.Value
        End If
    End Function

    ''' <summary>
    ''' Updates amounts, currency and ExternalRef of the row identified by price group, ticket
    ''' company, code and MinUnit, and period type company, calendar, calendar type and code. The
    ''' currency is written but not matched, so it is not part of the key; InsertDate is kept.
    ''' </summary>
    Public Function UpdatePrice(ByVal Price As GPrice, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String
        Dim Now As New GBasic.GBDate

        UpdatePrice = True

        Now.Value = Today.Now
        MySQL = " UPDATE Price SET "
        MySQL = MySQL & " Price = " & Price.Price.VBtoSQL
        MySQL = MySQL & ", MoreUnitPrice = " & Price.MoreUnitPrice.VBtoSQL
        MySQL = MySQL & ", DiscountPrice = " & Price.DiscountPrice.VBtoSQL
        MySQL = MySQL & ", DiscountMoreUnitPrice = " & Price.DiscountMoreUnitPrice.VBtoSQL
        MySQL = MySQL & ", UpdateDate = " & Now.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MySQL = MySQL & ", TCurrency_CompanyCode = " & Price.TCurrency_CompanyCode.VBtoSQL
        MySQL = MySQL & ", TCurrency_Code = " & Price.TCurrency_Code.VBtoSQL
        MySQL = MySQL & ",ExternalRef=" & Price.ExternalRef.VBtoSQL
        MySQL = MySQL & " WHERE CompanyCode" & Price.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_CompanyCode" & Price.PriceGroup_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & Price.PriceGroup_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_CompanyCode" & Price.Ticket_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_Code" & Price.Ticket_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_MinUnit=" & Price.Ticket_MinUnit
        MySQL = MySQL & " AND PeriodType_CompanyCode" & Price.PeriodType_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_Cal" & Price.PeriodType_cal.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_CalType=" & Price.PeriodType_CalType
        MySQL = MySQL & " AND PeriodType_Code" & Price.PeriodType_Code.VBtoSQLEgal

        If GCommit Then
            UpdatePrice = GGlobal.MDB.BeginTransaction()
        End If
        If UpdatePrice Then
            UpdatePrice = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdatePrice)
        End If
        If Not UpdatePrice Then
            GGlobal.GDI.Error.Class = "GMPrice"
            GGlobal.GDI.Error.Method = "UpdatePrice"
            GGlobal.GDI.Error.Info = Price.CompanyCode.Value & " " & Price.PriceGroup_Code.Value & " " & Price.Ticket_Code.Value & " " & Price.Ticket_MinUnit & " " & Price.PeriodType_cal.Value & " " & Price.PeriodType_Code.Value & " " & Price.TCurrency_Code.Value
        End If
    End Function
    ''' <summary>
    ''' Deletes the row with the same key as UpdatePrice, without the currency; TCurrency_Code only
    ''' appears in the error text.
    ''' </summary>
    Public Function DeletePrice(ByVal Price As GPrice, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String
        DeletePrice = True

        MySQL = " DELETE FROM Price "
        MySQL = MySQL & " WHERE CompanyCode" & Price.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_CompanyCode" & Price.PriceGroup_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & Price.PriceGroup_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_CompanyCode" & Price.Ticket_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_Code" & Price.Ticket_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_MinUnit=" & Price.Ticket_MinUnit
        MySQL = MySQL & " AND PeriodType_CompanyCode" & Price.PeriodType_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_Cal" & Price.PeriodType_cal.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_CalType=" & Price.PeriodType_CalType
        MySQL = MySQL & " AND PeriodType_Code" & Price.PeriodType_Code.VBtoSQLEgal

        If GCommit Then
            DeletePrice = GGlobal.MDB.BeginTransaction()
        End If
        If DeletePrice Then
            DeletePrice = GGlobal.MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeletePrice)
        End If
        If Not DeletePrice Then
            GGlobal.GDI.Error.Class = "GMPrice"
            GGlobal.GDI.Error.Method = "DeletePrice"
            GGlobal.GDI.Error.Info = Price.CompanyCode.Value & " " & Price.PriceGroup_Code.Value & " " & Price.Ticket_Code.Value & " " & Price.Ticket_MinUnit & " " & Price.PeriodType_cal.Value & " " & Price.PeriodType_Code.Value & " " & Price.TCurrency_Code.Value
        End If
    End Function

    ''' <summary>
    ''' Loads the single Price row that matches all eleven key values, here including the currency
    ''' but not CompanyCode. Zero or several matches are reported through Error.Init with EFindPrice
    ''' and leave Price untouched, which lets BasicTicketPrice go on to its fallbacks.
    ''' </summary>
    Public Function FindPrice(ByVal PriceGroup_CompanyCode As GBasic.GBString, ByVal PriceGroup_Code As GBasic.GBString, ByVal Ticket_CompanyCode As GBasic.GBString, ByVal Ticket_Code As GBasic.GBString, ByVal Ticket_MinUnit As Short, ByVal PeriodType_CompanyCode As GBasic.GBString, ByVal PeriodType_cal As GBasic.GBString, ByVal PeriodType_CalType As GData.GDeclaration.ECalendarType, ByVal PeriodType_Code As GBasic.GBString, ByVal TCurrency_CompanyCode As GBasic.GBString, ByVal TCurrency_Code As GBasic.GBString, ByRef Price As GPrice) As Boolean
        Dim MySQL As String
        Dim Found As Boolean
        Dim RecordSet As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer

        Found = True
        MySQL = " SELECT CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,"
        MySQL &= "PeriodType_CompanyCode,PeriodType_Cal,PeriodType_CalType,PeriodType_Code,TCurrency_CompanyCode,"
        MySQL &= "TCurrency_Code,Price,MoreUnitPrice,DiscountPrice,DiscountMoreUnitPrice,InsertDate,UpdateDate,ExternalRef"
        MySQL &= " FROM Price"
        MySQL = MySQL & " WHERE  PriceGroup_CompanyCode" & PriceGroup_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & PriceGroup_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_CompanyCode" & Ticket_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_Code" & Ticket_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_MinUnit=" & Ticket_MinUnit
        MySQL = MySQL & " AND PeriodType_CompanyCode" & PeriodType_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_Cal" & PeriodType_cal.VBtoSQLEgal
        MySQL = MySQL & " AND PeriodType_CalType=" & PeriodType_CalType
        MySQL = MySQL & " AND PeriodType_Code" & PeriodType_Code.VBtoSQLEgal
        MySQL = MySQL & " AND TCurrency_CompanyCode" & TCurrency_CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND TCurrency_Code" & TCurrency_Code.VBtoSQLEgal
        If Found = True Then
            Found = GGlobal.MDB.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
        End If
        If Found = True Then
            If Nbr <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindPrice, GBasic.GDeclaration.EErrorLevel.ELError, "GMPrice", "FindPrice", PriceGroup_CompanyCode.Value & " " & PriceGroup_Code.Value & " " & Ticket_Code.Value & " " & Ticket_MinUnit & " " & PeriodType_cal.Value & " " & PeriodType_Code.Value & " " & TCurrency_Code.Value)
                Found = False
            Else
                InitPrice(RecordSet, Price)
            End If
        End If
        If Not RecordSet Is Nothing Then RecordSet.Close()
        FindPrice = Found
    End Function
    ''' <summary>
    ''' Copies one Price row. The two discounts are assigned only when the column is non-null and
    ''' non-zero, so a zero discount leaves DiscountPrice and DiscountMoreUnitPrice as they were on
    ''' the object; BasicTicketPrice applies a discount only when DoubleIsNull is False. One
    ''' GBDouble holds each discount in turn while it is tested.
    ''' </summary>
    Private Sub InitPrice(ByVal Myresult As GBasic.GMDBResultSet, ByRef Price As GPrice)
        Dim VBDouble As GBasic.GBDouble

        VBDouble = New GBasic.GBDouble

        Price.CompanyCode.SQLToVB(Myresult.rdoColumns("CompanyCode").Value)
        Price.PriceGroup_CompanyCode.SQLToVB(Myresult.rdoColumns("PriceGroup_CompanyCode").Value)
        Price.PriceGroup_Code.SQLToVB(Myresult.rdoColumns("PriceGroup_Code").Value)
        Price.Ticket_CompanyCode.SQLToVB(Myresult.rdoColumns("Ticket_CompanyCode").Value)
        Price.Ticket_Code.SQLToVB(Myresult.rdoColumns("Ticket_Code").Value)
        Price.Ticket_MinUnit = Myresult.rdoColumns("Ticket_MinUnit").Value
        Price.PeriodType_CompanyCode.SQLToVB(Myresult.rdoColumns("PeriodType_CompanyCode").Value)
        Price.PeriodType_cal.SQLToVB(Myresult.rdoColumns("PeriodType_Cal").Value)
        Price.PeriodType_CalType = Myresult.rdoColumns("PeriodType_CalType").Value
        Price.PeriodType_Code.SQLToVB(Myresult.rdoColumns("PeriodType_code").Value)
        Price.TCurrency_CompanyCode.SQLToVB(Myresult.rdoColumns("TCurrency_CompanyCode").Value)
        Price.TCurrency_Code.SQLToVB(Myresult.rdoColumns("TCurrency_Code").Value)
        Price.Price.SQLToVB(Myresult.rdoColumns("Price").Value)
        Price.MoreUnitPrice.SQLToVB(Myresult.rdoColumns("MoreUnitPrice").Value)
        VBDouble.SQLToVB(Myresult.rdoColumns("DiscountPrice").Value)
        If Not VBDouble.DoubleIsNull And (VBDouble.Value <> 0) Then Price.DiscountPrice.Value = VBDouble.Value
        VBDouble.SQLToVB(Myresult.rdoColumns("DiscountMoreUnitPrice").Value)
        If Not VBDouble.DoubleIsNull And (VBDouble.Value <> 0) Then Price.DiscountMoreUnitPrice.Value = VBDouble.Value
        Price.InsertDate.SQLToVB(Myresult.rdoColumns("InsertDate").Value)
        Price.UpdateDate.SQLToVB(Myresult.rdoColumns("UpdateDate").Value)
        Price.ExternalRef.SQLToVB(Myresult.rdoColumns("ExternalRef").Value)
    End Sub

    ''' <summary>
    ''' Returns all prices, in any company, whose ExternalRef equals the given value; Nothing when
    ''' the query fails, otherwise a possibly empty collection.
    ''' </summary>
    Public Function FindPriceByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPrice)
        Dim MySQL As String
        Dim RecordSet As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim result As GBasic.GGenericCollection(Of GPrice) = Nothing

        'Check if existing
        MySQL = " SELECT CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,"
        MySQL &= "PeriodType_CompanyCode,PeriodType_Cal,PeriodType_CalType,PeriodType_Code,TCurrency_CompanyCode,"
        MySQL &= "TCurrency_Code,Price,MoreUnitPrice,DiscountPrice,DiscountMoreUnitPrice,InsertDate,UpdateDate,ExternalRef"
        MySQL &= " FROM Price"

        MySQL = MySQL & " WHERE  ExternalRef" & ExternalRef.VBtoSQLEgal
        If GGlobal.MDB.ExecuteQueryWithResult(MySQL, RecordSet, Nbr) Then
            result = New GBasic.GGenericCollection(Of GPrice)()
            Do While Not RecordSet.EOF
                Dim price As New GPrice()
                InitPrice(RecordSet, price)
                result.Add(price)
                RecordSet.MoveNext()
            Loop
        End If

        If Not RecordSet Is Nothing Then
            RecordSet.Close()
        End If

        Return (result)
    End Function

    ''' <summary>
    ''' Copies every Price row of CopyPriceGroup into PriceGroup. When the two groups have different
    ''' ticket groups and PriceGroup has one, a price is copied only if its ticket is linked in
    ''' PriceGroup's group; otherwise all rows are copied. New rows get OwnerCompanyCode, or
    ''' PriceGroup's company when it is empty, fresh dates and no ExternalRef. The first failing
    ''' lookup or insert stops the copy and ends the transaction with False.
    ''' </summary>
    Public Function CopyPrices(ByVal PriceGroup As GPriceGroup, ByVal CopyPriceGroup As GPriceGroup, ByVal GCommit As Boolean, Optional ByVal OwnerCompanyCode As String = "") As Boolean

        Dim MySQL, MySQL1 As String
        Dim RecordSet As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim Found As Boolean
        Dim Now As New GBasic.GBDate
        Dim NowInsert As New GBasic.GBDate
        Dim I As Short
        Dim VBGroup As New GGroup
        Dim VBTicket As New GTicket
        Dim VBTCode, VBTTCCode As New GBasic.GBString
        Dim VBTMinUnit As Short
        Dim ExistLinkTicket As Boolean
        Dim PriceCompanyCode As New GBasic.GBString

        'Business Init
        If OwnerCompanyCode = "" Then
            PriceCompanyCode.Value = PriceGroup.CompanyCode.Value
        Else
            PriceCompanyCode.Value = OwnerCompanyCode
        End If
        Now.Value = DateAndTime.Now
        NowInsert.Value = DateAndTime.Now


        'Begin Transaction
        Found = True
        If GCommit Then
            Found = GGlobal.MDB.BeginTransaction()
        End If

        'Get Price of copy price 
        MySQL = " SELECT CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,"
        MySQL &= "PeriodType_CompanyCode,PeriodType_Cal,PeriodType_CalType,PeriodType_Code,TCurrency_CompanyCode,"
        MySQL &= "TCurrency_Code,Price,MoreUnitPrice,DiscountPrice,DiscountMoreUnitPrice"
        MySQL &= " FROM Price "
        MySQL = MySQL & " WHERE PriceGroup_CompanyCode" & CopyPriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND PriceGroup_Code" & CopyPriceGroup.Code.VBtoSQLEgal
        If Found Then
            Found = GGlobal.MDB.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
        End If

        'get linkgroup of new price group
        If PriceGroup.Group_Code.Value <> CopyPriceGroup.Group_Code.Value Then
            ' The target's ticket group is loaded once, before the loop and only when filtering is
            ' needed; VBGroup.FindLinkTicket then tests each copied ticket against it.
            If PriceGroup.Group_Code.Value <> "" Then
                If Found Then
                    Found = GGlobal.MTicketGroup.FindGroup(PriceGroup.CompanyCode, PriceGroup.Group_Type, PriceGroup.Group_Code, VBGroup)
                End If
            End If
        End If

        If Found Then
            ' Rows are read by count rather than by EOF: Nbr bounds the loop and MoveNext is
            ' called only after a step succeeded.
            For I = 0 To Nbr - 1
                'test if Ticket of copy price exists in linkgroup of new price group
                If PriceGroup.Group_Code.Value <> CopyPriceGroup.Group_Code.Value Then
                    If PriceGroup.Group_Code.Value <> "" Then
                        VBTTCCode.Value = Trim(RecordSet.rdoColumns("Ticket_CompanyCode").Value)
                        VBTCode.Value = Trim(RecordSet.rdoColumns("Ticket_Code").Value)
                        VBTMinUnit = RecordSet.rdoColumns("Ticket_MinUnit").Value
                        ' The source ticket is loaded by company, code and MinUnit because
                        ' FindLinkTicket takes a GTicket; a ticket that cannot be found ends the
                        ' whole copy instead of skipping that row.
                        Found = GGlobal.GDI.FindTicket(VBTTCCode, VBTCode, VBTMinUnit, VBTicket)
                        If Not Found Then
                            Exit For
                        End If
                        If Found Then
                            ExistLinkTicket = VBGroup.FindLinkTicket(VBTicket)
                        End If
                    Else
                        ExistLinkTicket = True
                    End If
                Else
                    ExistLinkTicket = True
                End If
                ' When the ticket is not linked in the target group nothing is inserted, Found
                ' stays True and the loop moves on to the next row.
                If ExistLinkTicket Then
                    MySQL1 = " INSERT INTO Price (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,"
                    MySQL1 &= "PeriodType_CompanyCode,PeriodType_Cal,PeriodType_CalType,PeriodType_Code,TCurrency_CompanyCode,"
                    MySQL1 &= "TCurrency_Code,Price,MoreUnitPrice,DiscountPrice,DiscountMoreUnitPrice,InsertDate,UpdateDate)"
                    MySQL1 = MySQL1 & " values (" & PriceCompanyCode.VBtoSQL
                    MySQL1 = MySQL1 & "," & PriceGroup.CompanyCode.VBtoSQL
                    MySQL1 = MySQL1 & "," & PriceGroup.Code.VBtoSQL
                    ' Source values are written back into SQL text through QuoteSQLText, which
                    ' doubles embedded quotes, MinUnit and calendar type through CInt, and amounts
                    ' through QuoteSQLNumber so that a NULL amount stays NULL in the copy.
                    MySQL1 = MySQL1 & "," & QuoteSQLText(Trim(RecordSet.rdoColumns("Ticket_CompanyCode").Value))
                    MySQL1 = MySQL1 & "," & QuoteSQLText(Trim(RecordSet.rdoColumns("Ticket_Code").Value))
                    MySQL1 = MySQL1 & "," & CInt(RecordSet.rdoColumns("Ticket_MinUnit").Value)
                    MySQL1 = MySQL1 & "," & QuoteSQLText(Trim(RecordSet.rdoColumns("PeriodType_CompanyCode").Value))
                    MySQL1 = MySQL1 & "," & QuoteSQLText(Trim(RecordSet.rdoColumns("PeriodType_Cal").Value))
                    MySQL1 = MySQL1 & "," & CInt(RecordSet.rdoColumns("PeriodType_CalType").Value)
                    MySQL1 = MySQL1 & "," & QuoteSQLText(Trim(RecordSet.rdoColumns("PeriodType_Code").Value))
                    MySQL1 = MySQL1 & "," & QuoteSQLText(Trim(RecordSet.rdoColumns("TCurrency_CompanyCode").Value))
                    MySQL1 = MySQL1 & "," & QuoteSQLText(Trim(RecordSet.rdoColumns("TCurrency_Code").Value))
                    MySQL1 = MySQL1 & "," & QuoteSQLNumber(RecordSet.rdoColumns("Price").Value)
                    MySQL1 = MySQL1 & "," & QuoteSQLNumber(RecordSet.rdoColumns("MoreUnitPrice").Value)
                    MySQL1 = MySQL1 & "," & QuoteSQLNumber(RecordSet.rdoColumns("DiscountPrice").Value)
                    MySQL1 = MySQL1 & "," & QuoteSQLNumber(RecordSet.rdoColumns("DiscountMoreUnitPrice").Value)
                    MySQL1 = MySQL1 & "," & Now.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
                    MySQL1 = MySQL1 & "," & NowInsert.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
                    MySQL1 = MySQL1 & ")"
                    Found = GGlobal.MDB.ExecuteQuery(MySQL1)
                End If
                If Not Found Then
                    Exit For
                Else
                    RecordSet.MoveNext()
                End If
            Next I
        End If

        'End of the transaction
        If GCommit Then
            GGlobal.MDB.EndTransaction(Found)
        End If

        'Ending
        If Not RecordSet Is Nothing Then RecordSet.Close()
        If Not Found Then
            GGlobal.GDI.Error.Class = "GMPriceGroup"
            GGlobal.GDI.Error.Method = "CopyPrices"
            GGlobal.GDI.Error.Info = PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value
        End If

        'Business End
        Now = Nothing
        NowInsert = Nothing
        CopyPrices = Found
    End Function

    ''' <summary>
    ''' Turns any value into an SQL string literal: concatenating with "" makes Nothing and DBNull
    ''' empty text, each ' is doubled and the result is wrapped in quotes, so AB'C becomes 'AB''C'.
    ''' </summary>
    Private Shared Function QuoteSQLText(ByVal value As Object) As String
        Return "'" & Replace("" & value, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Nothing and DBNull become the literal NULL; any other value is written as quoted text, for
    ''' example 12.5 as '12.5', and the database converts it on insert.
    ''' </summary>
    Private Shared Function QuoteSQLNumber(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then
            Return "NULL"
        End If
        Return QuoteSQLText(value)
    End Function

    ''' <summary>
    ''' Loads the price group named by the PriceGroup_CompanyCode and PriceGroup_Code columns of the
    ''' Company row for CompanyCode. Exactly one row is required, otherwise EFindDefaultPriceGroup
    ''' is reported. Fields are mapped inline rather than through InitPriceGroup, and the boolean
    ''' fields use the SQLToVB overload that takes the database type.
    ''' </summary>
    Public Function FindDefaultPriceGroup(ByVal CompanyCode As GBasic.GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        Dim MySQL As String
        Dim ExistDefaultPriceGroup As Boolean
        Dim RecordSet As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer

        ExistDefaultPriceGroup = True
        MySQL = " SELECT PriceGroup.CompanyCode,PriceGroup.Code,PriceGroup.Type,PriceGroup.Label,"
        MySQL &= "PriceGroup.Exclusive,PriceGroup.Sale,PriceGroup.Loyalty,PriceGroup.InsertDate,PriceGroup.UpdateDate,"
        MySQL &= "PriceGroup.Group_CompanyCode,PriceGroup.Group_Type,PriceGroup.Group_Code,"
        MySQL &= "PriceGroup.BPriceGroup_CompanyCode,PriceGroup.BPriceGroup_Code,"
        MySQL &= "PriceGroup.Calendar_CompanyCode,PriceGroup.Calendar_Code,PriceGroup.Calendar_Type,PriceGroup.ExternalRef,PriceGroup.SortOrder"
        MySQL &= " FROM PriceGroup,Company"
        MySQL = MySQL & " WHERE Company.Code" & CompanyCode.VBtoSQLEgal
        MySQL &= " AND Company.PriceGroup_CompanyCode=PriceGroup.CompanyCode"
        MySQL &= " AND Company.PriceGroup_Code=PriceGroup.Code"
        If ExistDefaultPriceGroup Then
            ExistDefaultPriceGroup = GGlobal.MDB.ExecuteQueryWithResult(MySQL, RecordSet, Nbr)
        End If
        If ExistDefaultPriceGroup Then
            If Nbr <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindDefaultPriceGroup, GBasic.GDeclaration.EErrorLevel.ELError, "GMPriceGroup", "FindDefaultPriceGroup", CompanyCode.Value)
                ExistDefaultPriceGroup = False
            Else
                PriceGroup.CompanyCode.SQLToVB(RecordSet.rdoColumns("CompanyCode").Value)
                PriceGroup.Code.SQLToVB(RecordSet.rdoColumns("Code").Value)
                PriceGroup.Label.SQLToVB(RecordSet.rdoColumns("Label").Value)
                PriceGroup.PGType = RecordSet.rdoColumns("Type").Value
                PriceGroup.Exclusive.SQLToVB(RecordSet.rdoColumns("Exclusive").Value, GGlobal.MDB.BaseType)
                PriceGroup.Sale.SQLToVB(RecordSet.rdoColumns("Sale").Value, GGlobal.MDB.BaseType)
                PriceGroup.Loyalty.SQLToVB(RecordSet.rdoColumns("Loyalty").Value, GGlobal.MDB.BaseType)
                PriceGroup.Group_CompanyCode.SQLToVB(RecordSet.rdoColumns("Group_CompanyCode").Value)
                PriceGroup.Group_Type.SQLToVB(RecordSet.rdoColumns("Group_Type").Value)
                PriceGroup.Group_Code.SQLToVB(RecordSet.rdoColumns("Group_Code").Value)
                PriceGroup.BPriceGroup_CompanyCode.SQLToVB(RecordSet.rdoColumns("BPriceGroup_CompanyCode").Value)
                PriceGroup.BPriceGroup_Code.SQLToVB(RecordSet.rdoColumns("BPriceGroup_Code").Value)
                PriceGroup.Calendar_CompanyCode.SQLToVB(RecordSet.rdoColumns("Calendar_CompanyCode").Value)
                PriceGroup.Calendar_Code.SQLToVB(RecordSet.rdoColumns("Calendar_Code").Value)
                PriceGroup.Calendar_Type = RecordSet.rdoColumns("Calendar_Type").Value
                PriceGroup.InsertDate.SQLToVB(RecordSet.rdoColumns("InsertDate").Value)
                PriceGroup.UpdateDate.SQLToVB(RecordSet.rdoColumns("UpdateDate").Value)
                PriceGroup.ExternalRef.SQLToVB(RecordSet.rdoColumns("ExternalRef").Value)
                PriceGroup.SortOrder = RecordSet.rdoColumns("SortOrder").Value
            End If
        End If
        If Not RecordSet Is Nothing Then RecordSet.Close()
        FindDefaultPriceGroup = ExistDefaultPriceGroup
    End Function

    ''' <summary>
    ''' Finds the period type in effect on DateValidity: it loads the group's calendar through
    ''' MPlanning and asks it for the period covering the date; when the calendar has none, the
    ''' calendar's own PeriodType_Code is loaded as the default period. Returns False when the
    ''' calendar or that default period cannot be loaded.
    ''' </summary>
    Public Function FindPeriodType(ByVal PriceGroup As GPriceGroup, ByVal DateValidity As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean
        Dim Calendar As New GCalendar
        Dim Executed As Boolean


        Executed = True
        Executed = GGlobal.MPlanning.FindCalendar(PriceGroup.Calendar_CompanyCode,
                    PriceGroup.Calendar_Code, PriceGroup.Calendar_Type, Calendar)
        If Executed Then
            If Not Calendar.FindPeriodType(DateValidity, PeriodType) Then
                Executed = GGlobal.MPlanning.FindPeriodType(Calendar.CompanyCode, Calendar.Code, Calendar.CType,
                        Calendar.PeriodType_Code, PeriodType)
            End If
        End If

        FindPeriodType = Executed
    End Function

    ''' <summary>
    ''' Tells whether a ticket belongs to the price group's ticket group by counting GroupTicket
    ''' rows for the group's Group_Type and Group_Code under the price group's company, with
    ''' Ticket_Code equal to TCode and Ticket_MinUnit equal to TU. True only when the count is
    ''' exactly 1; zero rows, duplicate rows or a failed query give False.
    ''' </summary>
    Public Function IsLinkTicketGroup(ByVal PriceGroup As GPriceGroup,
           ByVal TCode As GBasic.GBString, ByVal TU As Short) As Boolean
        Dim MySQL As String
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim NbrResult As Integer

        IsLinkTicketGroup = True

        MySQL = " SELECT COUNT(*) AS NBR "
        MySQL &= " FROM GroupTicket "
        MySQL = MySQL & " WHERE Group_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal
        MySQL = MySQL & " AND Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_Code" & TCode.VBtoSQLEgal
        MySQL = MySQL & " AND Ticket_MinUnit=" & TU
        IsLinkTicketGroup = GGlobal.MDB.ExecuteQueryWithResult(MySQL, RS, NbrResult)
        If IsLinkTicketGroup Then
            ' COUNT(*) always yields one row, so the NBR column is read without checking
            ' NbrResult.
            If RS.rdoColumns("NBR").Value <> 1 Then
                IsLinkTicketGroup = False
            End If
        End If
        If Not RS Is Nothing Then RS.Close()
    End Function
    ''' <summary>
    ''' For a non-discount group this just calls FindPriceWithDateWithLinkTicket. For a discount
    ''' group it prices the ticket through the base group found by BPriceGroup_Code in the discount
    ''' group's company: if the ticket is accepted by both groups' ticket groups the base group is
    ''' used; if only by the discount group and the base group is not exclusive, the company's
    ''' default price group is used; otherwise P becomes 0 and PWithLinkTicket -1.
    ''' </summary>
    Public Function FindPriceWithDateWithLinkTicketWithoutDiscount(ByVal PriceGroup As GPriceGroup, ByVal Ticket As GTicket,
                    ByVal Usage As Short, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate,
                    ByRef P As GBasic.GBDouble, ByRef PWithLinkTicket As GBasic.GBDouble) As Boolean
        Dim PriceGroupDefault As GPriceGroup
        Dim VBPGroup As GPriceGroup
        Dim Executed As Boolean
        Dim ExistLinkTicket As Boolean
        Dim ExistBLinkTicket As Boolean

        PriceGroupDefault = New GPriceGroup
        VBPGroup = New GPriceGroup

        Executed = True
        If PriceGroup.PGType <> GDeclaration.EPriceGroupType.EPGDiscount Then
            Executed = FindPriceWithDateWithLinkTicket(PriceGroup, Ticket, Usage, TCurrency_Code, DateValidity, P, PWithLinkTicket)
        Else
            ExistLinkTicket = True
            ' A group without a ticket group accepts every ticket, so ExistLinkTicket starts True
            ' and is only tested when both group codes are set; the base group below is treated
            ' the same way.
            If (PriceGroup.Group_CompanyCode.Value <> "") And (PriceGroup.Group_Code.Value <> "") Then
                ExistLinkTicket = IsLinkTicketGroup(PriceGroup, Ticket.Code, Ticket.MinUnit)
            End If
            Executed = GGlobal.GDI.FindPriceGroup(PriceGroup.CompanyCode, PriceGroup.BPriceGroup_Code, VBPGroup)
            ExistBLinkTicket = True
            If (VBPGroup.Group_CompanyCode.Value <> "") And (VBPGroup.Group_Code.Value <> "") Then
                ExistBLinkTicket = IsLinkTicketGroup(VBPGroup, Ticket.Code, Ticket.MinUnit)
            End If
            If (ExistLinkTicket) And (ExistBLinkTicket) Then
                Executed = FindPriceWithDateWithLinkTicket(VBPGroup, Ticket, Usage,
                        TCurrency_Code, DateValidity, P, PWithLinkTicket)
            Else
                If (ExistLinkTicket) And (Not (VBPGroup.Exclusive.Value)) Then
                    Executed = FindDefaultPriceGroup(PriceGroup.CompanyCode, PriceGroupDefault)
                    Executed = FindPriceWithDateWithLinkTicket(PriceGroupDefault, Ticket, Usage, TCurrency_Code,
                                                               DateValidity, P, PWithLinkTicket)
                Else
                    P.Value = 0
                    ' -1 in PWithLinkTicket is the marker for "no price with link tickets", the
                    ' same value FindPriceWithDateWithLinkTicket leaves when the ticket has no
                    ' recommended link ticket.
                    PWithLinkTicket.Value = -1
                End If
            End If
        End If
        FindPriceWithDateWithLinkTicketWithoutDiscount = Executed
    End Function
    ''' <summary>
    ''' Returns in P the ticket's own price and in PWithLinkTicket the total of its recommended link
    ''' tickets that are not already selected. PWithLinkTicket stays -1 when there is no recommended
    ''' link ticket, becomes 0 at the first one, then grows by each unselected one's price times its
    ''' count per usage. The result is False only when the ticket's own price fails; a link ticket
    ''' whose price fails simply adds nothing.
    ''' </summary>
    Public Function FindPriceWithDateWithLinkTicket(ByVal PriceGroup As GPriceGroup, ByVal Ticket As GTicket,
                    ByVal Usage As Short, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate,
                    ByRef P As GBasic.GBDouble, ByRef PWithLinkTicket As GBasic.GBDouble) As Boolean

        Dim VBTicket As New GTicket
        Dim VBTMinUnit As Short
        Dim VBTType As GDeclaration.ELinkTicketType = GDeclaration.ELinkTicketType.ELTTRecommended
        Dim VBTUsage As New GBasic.GBBoolean
        Dim VBSelected As New GBasic.GBBoolean
        Dim VBAutoSelected As New GBasic.GBBoolean
        Dim VBNoVisible As New GBasic.GBBoolean
        Dim VBNbPerUsage As Short
        Dim VBPTicket As New GBasic.GBDouble
        Dim ExistLinkTicket As New GBasic.GBBoolean
        Dim Executed As Boolean

        ' ParamPriceGroup True makes a ticket outside the group's ticket group fail instead of
        ' falling back to the default price group; link tickets below are priced with False, so
        ' they may fall back.
        Executed = FindPriceWithDate(PriceGroup, Ticket, Usage, TCurrency_Code, DateValidity, P, True)

        If Executed Then
            PWithLinkTicket.Value = -1
            Executed = Ticket.FindFirstLinkTicketInPG(PriceGroup, VBTicket, VBTType, VBTUsage, VBSelected,
                        VBAutoSelected, VBNbPerUsage, VBNoVisible, ExistLinkTicket)
            Do While Executed
                'test if link ticket is bought
                If VBTType = GDeclaration.ELinkTicketType.ELTTRecommended Then
                    If PWithLinkTicket.Value = -1 Then
                        PWithLinkTicket.Value = 0
                    End If

                    ' An auto-selected link ticket follows the main usage: if Usage fits within
                    ' its MaxUnit it is priced for Usage units; otherwise it is priced at its
                    ' MinUnit and its count is multiplied by Usage. Example: Usage 3, MaxUnit 1,
                    ' MinUnit 1 and NbPerUsage 2 give the 1-unit price times 6.
                    If VBAutoSelected.Value = True Then
                        If Usage <= VBTicket.MaxUnit Then
                            VBTMinUnit = Usage
                        Else
                            VBTMinUnit = VBTicket.MinUnit
                            VBNbPerUsage = VBNbPerUsage * Usage
                        End If
                    Else
                        VBTMinUnit = VBTicket.MinUnit
                    End If

                    'test if not selected
                    If VBSelected.Value = False Then
                        'find the basic Price
                        Executed = FindPriceWithDate(PriceGroup, VBTicket, VBTMinUnit, TCurrency_Code,
                                DateValidity, VBPTicket, False)
                        If Executed Then
                            VBPTicket.Value = VBPTicket.Value * VBNbPerUsage
                            PWithLinkTicket.Value = PWithLinkTicket.Value + VBPTicket.Value
                        End If
                    End If
                End If
                ' Executed is overwritten here after every step, so the loop ends only when
                ' FindNextLinkTicketInPG returns False; that is why Executed is set back to True
                ' after the loop.
                Executed = Ticket.FindNextLinkTicketInPG(VBTicket, VBTType, VBTUsage, VBSelected,
                        VBAutoSelected, VBNbPerUsage, VBNoVisible, ExistLinkTicket)
            Loop
            Executed = True
        End If
        FindPriceWithDateWithLinkTicket = Executed
    End Function

    ''' <summary>
    ''' Prices Usage units of Ticket on DateValidity. Without prorata (ProrataPrice False, or a unit
    ''' whose NumberOfRefUnit is below 1) this is one FindBasicTicketPrice call. With prorata the
    ''' usage is split into reference units, each priced on its own date, and the shares are summed
    ''' and rounded once through CalculateBusinessAmount.
    ''' </summary>
    Public Function FindPriceWithDate(ByVal PriceGroup As GPriceGroup, ByVal Ticket As GTicket, ByVal Usage As Short, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByVal ParamPriceGroup As Boolean) As Boolean
        'Business Declaration
        Dim U As New GUnit
        Dim VBMultiple As Short
        Dim VBInterval As String = ""
        Dim VBDateUnit As New GBasic.GBDate
        Dim VBPTicket As New GBasic.GBDouble
        Dim VBCurrency As New GCurrency
        Dim Executed As Boolean
        Dim Decal As Boolean

        'Business Init
        Executed = True
        P.Value = 0
        Decal = False
        If Ticket.ProrataPrice.Value Then
            ' FindUnit supplies RefUnit and NumberOfRefUnit; UnitRefInterval turns RefUnit into
            ' the interval string that DateAdd uses below to step the date from one reference unit
            ' to the next.
            Executed = GGlobal.MTicket.FindUnit(Ticket.Unit_CompanyCode, Ticket.Unit_Code, U)
            Executed = GGlobal.GDI.UnitRefInterval(U.RefUnit, VBInterval)
            If Executed Then
                If U.NumberOfRefUnit.Value >= 1 Then
                    Decal = True
                End If
            End If
        End If
        If Decal Then
            VBDateUnit.Value = DateValidity.Value
            ' Example: Usage 2 with a unit of 7 reference units and MinUnit 1 gives VBMultiple 14;
            ' each of 14 passes prices 14 units against a minimum of 7 on one date, adds a
            ' fourteenth of that price and advances the date by one interval, so price changes
            ' during the span are weighted by the number of intervals they cover.
            VBMultiple = Usage * U.NumberOfRefUnit.Value
            'For each refunit calculate price and add
            Dim Nbr As Short = VBMultiple
            Do
                Executed = FindBasicTicketPrice(PriceGroup, Ticket, Ticket.MinUnit * U.NumberOfRefUnit.Value, VBMultiple,
                        TCurrency_Code, VBDateUnit, VBPTicket, ParamPriceGroup)
                P.Value = P.Value + VBPTicket.Value / VBMultiple
                VBDateUnit.Value = DateAdd(VBInterval, 1, VBDateUnit.Value)
                Nbr -= 1
            Loop Until (Nbr = 0) Or Not Executed
            ' The loop stops at the first failed lookup; P then holds the sum of the shares found
            ' so far and the False result is returned. The rounding is applied once here rather
            ' than on each share.
            P.Value = GGlobal.GDI.MainCurrency.CalculateBusinessAmount(P.Value, GDeclaration.ERoundMode.ERMAsymetric)
        Else
            Executed = FindBasicTicketPrice(PriceGroup, Ticket, Ticket.MinUnit, Usage, TCurrency_Code,
                                            DateValidity, P, ParamPriceGroup)
        End If
        FindPriceWithDate = Executed
    End Function

    ''' <summary>
    ''' Turns a catalogue price for NbMinUnit units into a price for NbUnit units. If the group has
    ''' a ticket group that does not contain the ticket, it fails when ParamPriceGroup is True or
    ''' switches to the company's default price group otherwise. With a Price of 10 for 2 units: 2
    ''' units give 10; 5 units give 10 + 3 × 4 = 22 with MoreUnitPrice 4, or 10 × 5 / 2 = 25 when
    ''' MoreUnitPrice is null; 1 unit gives 5.
    ''' </summary>
    Private Function FindBasicTicketPrice(ByVal PriceGroup As GPriceGroup, ByVal Ticket As GTicket,
                    ByVal NbMinUnit As Short, ByVal NbUnit As Short, ByVal TCurrency_Code As GBasic.GBString,
                    ByVal DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByVal ParamPriceGroup As Boolean) As Boolean
        'Business Declaration
        Dim PriceGroupDefault As GPriceGroup
        Dim VBPriceGroup As GPriceGroup
        Dim Price As New GPrice
        Dim VBCurrency As New GCurrency

        Dim Executed As Boolean
        Dim Decal As Boolean
        Dim ExistLinkTicket As Boolean

        'Business Init
        PriceGroupDefault = New GPriceGroup

        Executed = True
        P.Value = 0
        ExistLinkTicket = True
        ' VBPriceGroup starts as the requested group and is replaced only by the default group;
        ' the rounding decision below still uses the requested group's type.
        VBPriceGroup = PriceGroup
        If (PriceGroup.Group_CompanyCode.Value <> "") And (PriceGroup.Group_Code.Value <> "") Then
            ExistLinkTicket = IsLinkTicketGroup(PriceGroup, Ticket.Code, Ticket.MinUnit)
            If Not ExistLinkTicket Then
                If Not ParamPriceGroup Then
                    Executed = FindDefaultPriceGroup(PriceGroup.CompanyCode, PriceGroupDefault)
                    VBPriceGroup = PriceGroupDefault
                Else
                    Executed = False
                End If
            End If
        End If

        If Executed Then
            Executed = BasicTicketPrice(VBPriceGroup, Ticket, TCurrency_Code, DateValidity, Price)
        End If

        ' The result is rounded through CalculateBusinessAmount whenever it was derived by
        ' division, and also for a discount group whose ticket belongs to its ticket group; an
        ' amount copied unchanged or built from Price plus MoreUnitPrice is returned as is.
        Decal = ((PriceGroup.PGType = GDeclaration.EPriceGroupType.EPGDiscount) And (ExistLinkTicket))
        If Executed Then
            If NbUnit = NbMinUnit Then
                P.Value = Price.Price.Value
            ElseIf NbUnit > NbMinUnit Then
                If Price.MoreUnitPrice.DoubleIsNull() Then
                    P.Value = Price.Price.Value * NbUnit / NbMinUnit
                    Decal = True
                Else
                    P.Value = Price.Price.Value + (NbUnit - NbMinUnit) * Price.MoreUnitPrice.Value
                End If
            Else
                P.Value = Price.Price.Value * NbUnit / NbMinUnit
                Decal = True
            End If
        End If

        If Executed And Decal Then
            P.Value = GGlobal.GDI.MainCurrency.CalculateBusinessAmount(P.Value, GDeclaration.ERoundMode.ERMAsymetric)
        End If

        If Not Executed Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindPriceWithDate, GBasic.GDeclaration.EErrorLevel.ELError, "GMPrice", "FindPriceWithDate", PriceGroup.CompanyCode.Value & " " & PriceGroup.Code.Value & " " & Ticket.Code.Value & " " & Ticket.MinUnit, " ")
        End If

        'Business End
        FindBasicTicketPrice = Executed
    End Function
    ''' <summary>
    ''' Finds the Price row for the ticket in the main currency: first for the period type in effect
    ''' on DateValidity, then, if the ticket allows a default price, for the calendar's default
    ''' period type. A discount group then takes its price from its base group by a recursive call,
    ''' replacing what those lookups returned. Other groups fall back to the company's default price
    ''' group when nothing was found and the group is not exclusive, or apply the stored percentage
    ''' discounts when a price was found.
    ''' </summary>
    Private Function BasicTicketPrice(ByVal PriceGroup As GPriceGroup, ByVal Ticket As GTicket, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate, ByRef Price As GPrice) As Boolean
        'Business Declaration
        Dim BPriceGroup As New GPriceGroup
        Dim VBPriceGroup As New GPriceGroup
        Dim VBPeriodType As New GPeriodType
        Dim VBCalendar As New GCalendar
        Dim Executed As Boolean

        'BusinessInit
        Executed = True
        'BusinessBegin
        Executed = PriceGroup.FindPeriodType(DateValidity, VBPeriodType)
        If Executed Then
            Executed = FindPrice(PriceGroup.CompanyCode, PriceGroup.Code, Ticket.CompanyCode, Ticket.Code,
                            Ticket.MinUnit, VBPeriodType.CompanyCode, VBPeriodType.Calendar_Code, VBPeriodType.Calendar_Type,
                            VBPeriodType.Code, GGlobal.GDI.MainCurrency.CompanyCode,
                            GGlobal.GDI.MainCurrency.Code, Price)
        End If

        If (Not Executed) Then
            If (Ticket.DefaultPrice.Value) Then
                Executed = GGlobal.MPlanning.FindCalendar(PriceGroup.Calendar_CompanyCode,
                            PriceGroup.Calendar_Code, PriceGroup.Calendar_Type, VBCalendar)
                Executed = FindPrice(PriceGroup.CompanyCode, PriceGroup.Code, Ticket.CompanyCode,
                            Ticket.Code, Ticket.MinUnit, VBCalendar.CompanyCode, VBCalendar.Code,
                            VBCalendar.CType, VBCalendar.PeriodType_Code, GGlobal.GDI.MainCurrency.CompanyCode,
                            GGlobal.GDI.MainCurrency.Code, Price)
            End If
        End If

        If PriceGroup.PGType = GDeclaration.EPriceGroupType.EPGDiscount Then
            ' The base group is read with this class's FindPriceGroup, which reports an error when
            ' it does not exist; if the base group is a discount group as well, the recursion
            ' continues to its own base.
            Executed = FindPriceGroup(PriceGroup.BPriceGroup_CompanyCode, PriceGroup.BPriceGroup_Code, BPriceGroup)
            If Executed Then
                Executed = BasicTicketPrice(BPriceGroup, Ticket, TCurrency_Code, DateValidity, Price)
            End If
        Else
            'Search For Default PriceGroup if not Exclusive else return False
            If Not Executed Then
                If Not PriceGroup.Exclusive.Value Then
                    Executed = FindDefaultPriceGroup(PriceGroup.CompanyCode, VBPriceGroup)
                    ' Comparing codes ends the recursion when the group is itself the default
                    ' price group; without it, a missing price in the default group would call
                    ' this method again with the same group.
                    If VBPriceGroup.Code.Value <> PriceGroup.Code.Value Then
                        Executed = BasicTicketPrice(VBPriceGroup, Ticket, TCurrency_Code, DateValidity, Price)
                    Else
                        Executed = False
                    End If
                End If
            Else
                ' Discounts are percentages of the stored amounts: a Price of 20 with
                ' DiscountPrice 10 becomes 20 - 20 × 10 / 100 = 18, and MoreUnitPrice is reduced
                ' the same way only when both it and its discount are set.
                If Not Price.DiscountPrice.DoubleIsNull Then
                    Price.Price.Value = Price.Price.Value - Price.Price.Value * Price.DiscountPrice.Value / 100
                End If
                If Not Price.DiscountMoreUnitPrice.DoubleIsNull And Not Price.MoreUnitPrice.DoubleIsNull Then
                    Price.MoreUnitPrice.Value = Price.MoreUnitPrice.Value - Price.MoreUnitPrice.Value * Price.DiscountMoreUnitPrice.Value / 100
                End If
            End If
        End If
        'BusinessEnd
        BasicTicketPrice = Executed
    End Function


    ''' <summary>
    ''' Fills pgList with the price groups a cash desk model may use: those listed in
    ''' CashDeskModelPriceGroup for the model, or, when none are listed, every group of the model's
    ''' company except the reserved one, in price category order. pgList is always replaced by a new
    ''' collection, so a failure leaves it empty rather than Nothing.
    ''' </summary>
    Public Function GetCDMAllowedPGList(ByVal cdm As GData.GCashDeskModel,
                                        ByRef pgList As GBasic.GCollectionGCodeAndCompany) As Boolean
        Dim record As GBasic.GMDBResultSet = Nothing
        Dim nbRecord As Long
        Dim res As Boolean
        Dim cpCOde As New GBasic.GBString
        Dim cand As GBasic.GCodeAndCompany
        Dim query As String

        pgList = New GBasic.GCollectionGCodeAndCompany
        query = "SELECT PriceGroup_CompanyCode as CompanyCode,PriceGroup_Code as Code"
        query &= " FROM CashDeskModelPriceGroup "
        query &=
            " WHERE CashDeskModelPriceGroup.CashDeskModel_CompanyCode " & cdm.CompanyCode.VBtoSQLEgal
        query &= " AND CashDeskModelPriceGroup.CashDeskModel_Code " & cdm.Code.VBtoSQLEgal
        res = GGlobal.MDB.ExecuteQueryWithResult(query, record, nbRecord)

        ' The fallback runs only when the first query succeeded with zero rows; a failed first
        ' query returns False without trying it.
        If res AndAlso nbRecord = 0 Then
            If record IsNot Nothing Then record.Close()
            query = "SELECT CompanyCode,Code FROM PriceGroup" &
                    " WHERE CompanyCode" & cdm.CompanyCode.VBtoSQLEgal &
                    " AND Code" & GGlobal.GDI.ReservedPriceGroup.VBtoSQLDiff
            query &= GGlobal.GDI.OrderByClause(cdm.CompanyCode, GDeclaration.EDataType.EDTPriceCategory, "")
            res = GGlobal.MDB.ExecuteQueryWithResult(query, record, nbRecord)
        End If

        If res Then
            While Not record.EOF
                cand = New GBasic.GCodeAndCompany
                cpCOde.SQLToVB(record.rdoColumns("Code").Value)
                cand.Code = cpCOde.Value
                cpCOde.SQLToVB(record.rdoColumns("CompanyCode").Value)
                cand.CompanyCode = cpCOde.Value
                pgList.Add(cand)
                record.MoveNext()
            End While
            record.Close()
        End If
        Return res
    End Function


    ''' <summary>
    ''' Fills table with one page of price groups for the objects pad. It rebuilds the view for the
    ''' company and cash desk, counts the filtered rows, derives the page count from ObjectsPerPage
    ''' and wraps the view in nested TOP queries so only the requested page is returned. Without a
    ''' non-empty filter and without limitedIds it returns an empty table that still has the view's
    ''' columns. filteredObjectsNumber receives the filtered row count, or 0.
    ''' </summary>
    Public Function UpdateObjectsPadTable(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString,
              ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection),
              ByVal currentPageNumber As Integer,
              ByRef table As DataTable, ByRef filteredObjectsNumber As Integer,
              ByVal limitedIds As GBasic.GCollectionGBString) As Boolean
        'Business variable
        Dim requestSelect As New StringBuilder
        Dim requestOrderBy As New StringBuilder
        Dim requestReverseOrderBy As New StringBuilder
        Dim requestWhere As New StringBuilder
        Dim result As Boolean
        Dim viewName As String

        'Begin
        result = BuildObjectsPadRequest(companyCode, cashDeskCode, filtersFromString, sortDirections, limitedIds,
                                        True, requestSelect, requestOrderBy, requestReverseOrderBy, requestWhere)
        ' The view name depends only on the company and cash desk codes, so this names the view
        ' BuildObjectsPadRequest has just recreated.
        viewName = GetPriceGroupsViewTableName(companyCode, cashDeskCode)

        ' A limitedIds collection counts as a filter even when empty; CreatePriceGroupsView turns
        ' an empty collection into a condition that matches no row.
        If Me.ExistAtLeastOneFilter(filtersFromString) OrElse limitedIds IsNot Nothing Then
            filteredObjectsNumber = 0
            Dim requestCount As StringBuilder
            Dim tab As DataTable = Nothing

            'Get the total number of pages and filtered objects
            requestCount = New StringBuilder("SELECT COUNT(*) FROM " & viewName & " " & requestWhere.ToString)

            If GGlobal.MDB.ExecuteQueryWithResultNoNbr(requestCount.ToString, tab) Then
                ' A failed count leaves filteredObjectsNumber at 0, which then gives a single
                ' page.
                filteredObjectsNumber = tab.Rows(0)(0)
            End If

            Dim totalPagesNumber As Integer = 0

            ' The page count is the quotient rounded up: 120 rows give 120 \ 50 + 1 = 3 pages, 100
            ' rows give exactly 2, and 0 rows still count as one page.
            If filteredObjectsNumber = 0 Then
                totalPagesNumber = 1
            Else
                If filteredObjectsNumber Mod ObjectsPerPage = 0 Then
                    totalPagesNumber = filteredObjectsNumber \ ObjectsPerPage
                Else
                    totalPagesNumber = (filteredObjectsNumber \ ObjectsPerPage) + 1
                End If
            End If

            'Get the requested page of objects
            Dim requestFromPaging As New StringBuilder
            Dim requestFromInner1 As New StringBuilder
            Dim requestFromInner2 As New StringBuilder

            ' requestWhere from BuildObjectsPadRequest always holds at least the company
            ' condition, so this branch is reached with a negative page number, which returns
            ' every filtered row without TOP.
            If requestWhere.Length = 0 OrElse currentPageNumber < 0 Then
                requestFromPaging.Append(" FROM " & viewName)
            ElseIf currentPageNumber = 1 Then
                'The first page uses TOP with OrderBy directly because it should run faster
                requestFromPaging.Append(" FROM (SELECT TOP ")
                requestFromPaging.Append(ObjectsPerPage.ToString)
                requestFromPaging.Append(" c.* FROM " & viewName & " AS c")
                If requestWhere.Length > 0 Then
                    Dim session As New StringBuilder(requestWhere.ToString)

                    ' Inside the derived table the view is aliased c, so every view-qualified
                    ' column in the WHERE and ORDER BY text is rewritten to c.; the derived table
                    ' is aliased back to the view name afterwards so the outer WHERE and ORDER BY
                    ' still resolve.
                    session.Replace(viewName & ".", "c.")
                    requestFromPaging.Append(session.ToString)
                End If
                requestFromInner1 = New StringBuilder(requestOrderBy.ToString)
                requestFromInner1.Replace(viewName & ".", "c.")
                requestFromPaging.Append(requestFromInner1.ToString)
                requestFromPaging.Append(") AS " & viewName)
            ElseIf currentPageNumber = totalPagesNumber Then
                ' Rows on the last page: with 120 filtered rows and 3 pages this is 120 - 2 × 50 =
                ' 20; the zero check keeps TOP from being given 0 and falls back to a full page.
                Dim nbObjects As Integer = filteredObjectsNumber - ((totalPagesNumber - 1) * ObjectsPerPage)

                If nbObjects = 0 Then
                    nbObjects = ObjectsPerPage
                End If
                'In this particular case, we can't use TOP with reversed OrderBy because it should take the last lines
                requestFromPaging.Append(" FROM (SELECT TOP " & nbObjects.ToString & " c.* FROM " & viewName & " AS c")
                If requestWhere.Length > 0 Then
                    Dim session As New StringBuilder(requestWhere.ToString)

                    session.Replace(viewName & ".", "c.")
                    requestFromPaging.Append(session.ToString)
                End If
                ' TOP n under the reversed order picks the last n rows; the outer ORDER BY
                ' appended after the derived table then returns them in forward order.
                requestFromInner1 = New StringBuilder(requestReverseOrderBy.ToString)
                requestFromInner1.Replace(viewName & ".", "c.")
                requestFromPaging.Append(requestFromInner1.ToString)
                requestFromPaging.Append(") AS " & viewName)
            ElseIf currentPageNumber > (totalPagesNumber / 2) Then
                'The second half is for pages total_pages_number\2 + 1 to end
                'In this case we use the reversed OrderBy and reversed TOP method because it should run faster
                Dim nbObjects As Integer = filteredObjectsNumber - ((currentPageNumber - 1) * ObjectsPerPage)

                ' Example for 120 rows and page 2, chosen because 2 > 3 / 2 = 1.5 with floating
                ' division: nbObjects = 120 - 50 = 70, the inner query takes the last 70 rows in
                ' reverse order (120 down to 51), and the middle query takes the first 50 of those
                ' in forward order, rows 51 to 100, which is page 2.
                requestFromPaging.Append(" FROM (SELECT TOP ")
                requestFromPaging.Append(ObjectsPerPage)
                requestFromPaging.Append(" c1.* FROM (SELECT TOP ")
                requestFromPaging.Append(nbObjects.ToString)
                requestFromPaging.Append(" c2.* FROM " & viewName & " AS c2")
                If requestWhere.Length > 0 Then
                    Dim session As New StringBuilder(requestWhere.ToString)

                    session.Replace(viewName & ".", "c2.")
                    requestFromPaging.Append(session.ToString)
                End If
                requestFromInner2 = New StringBuilder(requestReverseOrderBy.ToString)
                requestFromInner2.Replace(viewName & ".", "c2.")
                requestFromPaging.Append(requestFromInner2.ToString)
                requestFromPaging.Append(") AS c1 ")
                If requestWhere.Length > 0 Then
                    Dim session As New StringBuilder(requestWhere.ToString)

                    session.Replace(viewName & ".", "c1.")
                    requestFromPaging.Append(session.ToString)
                End If
                requestFromInner1 = New StringBuilder(requestOrderBy.ToString)
                requestFromInner1.Replace(viewName & ".", "c1.")
                requestFromPaging.Append(requestFromInner1.ToString)
                requestFromPaging.Append(") AS " & viewName)
            Else
                'The first half is for pages 2 to total_pages_number\2
                'In this case we use the OrderBy and the reversed TOP method
                Dim nbObjects As Integer = currentPageNumber * ObjectsPerPage

                ' Example for 500 rows (10 pages) and page 3: nbObjects = 150, the inner query
                ' takes rows 1 to 150 in forward order, the middle query takes the top 50 of those
                ' in reverse order, rows 150 down to 101, and the final ORDER BY restores forward
                ' order for page 3.
                requestFromPaging.Append(" FROM (SELECT TOP ")
                requestFromPaging.Append(ObjectsPerPage)
                requestFromPaging.Append(" c1.* FROM (SELECT TOP ")
                requestFromPaging.Append(nbObjects.ToString)
                requestFromPaging.Append(" c2.* FROM " & viewName & " AS c2")
                If requestWhere.Length > 0 Then
                    Dim session As New StringBuilder(requestWhere.ToString)

                    session.Replace(viewName & ".", "c2.")
                    requestFromPaging.Append(session.ToString)
                End If
                requestFromInner2 = New StringBuilder(requestOrderBy.ToString)
                requestFromInner2.Replace(viewName & ".", "c2.")
                requestFromPaging.Append(requestFromInner2.ToString)
                requestFromPaging.Append(") AS c1 ")
                If requestWhere.Length > 0 Then
                    Dim session As New StringBuilder(requestWhere.ToString)

                    session.Replace(viewName & ".", "c1.")
                    requestFromPaging.Append(session.ToString)
                End If
                requestFromInner1 = New StringBuilder(requestReverseOrderBy.ToString)
                requestFromInner1.Replace(viewName & ".", "c1.")
                requestFromPaging.Append(requestFromInner1.ToString)
                requestFromPaging.Append(") AS " & viewName)
            End If

            'NB: this should appear only if a problem occurred in ExecuteQuery
            If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(requestSelect.ToString & requestFromPaging.ToString &
                                                           requestWhere.ToString & requestOrderBy.ToString, table) Then
                ' The page query is the select list, the derived table, then requestWhere and
                ' requestOrderBy again against that table, which is why every branch aliases it
                ' with the view name; the final ORDER BY fixes the row order of the page. On
                ' failure the method returns False before any caption is set.
                Return False
            End If
        Else
            filteredObjectsNumber = 0

            ' WHERE 1=2 returns no rows but the column schema, so table has the same columns as a
            ' real page and the captions below can still be set.
            Dim tmpReq As String = requestSelect.ToString & " FROM " & viewName & " WHERE 1=2"

            If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(tmpReq, table) Then
                Return False
            End If
        End If

        'Columns Label
        For Each column As DataColumn In table.Columns
            ' Only the code, company code and Label columns get translated captions, and Id keeps
            ' its column name; MyCompanyCode exists only when BuildObjectsPadRequest selected it.
            Select Case column.ColumnName
                Case "MyCompanyCode"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnCompanyCode)
                Case "MyCode"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnCode)
                Case "Label"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_Renamed.EColumnName)
            End Select
        Next

        Return True
    End Function

    ''' <summary>
    ''' Counts all PriceGroup rows of the company, including the reserved one and ignoring any
    ''' filter; returns 0 when the query fails.
    ''' </summary>
    Public Function GetTotalObjectsNumber(ByVal companyCode As GBasic.GBString) As Integer
        Dim tab As DataTable = Nothing
        Dim req As String = "SELECT COUNT(*) FROM PriceGroup WHERE CompanyCode" & companyCode.VBtoSQLEgal

        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(req, tab) Then
            Return tab.Rows(0)(0)
        Else
            Return (0)
        End If
    End Function

    ''' <summary>
    ''' Returns the 1-based objects-pad page holding objectId under the current filters and sort, or
    ''' -1 when the id is empty, not found in the view, or a query fails. It reads the object's sort
    ''' values, counts the rows that sort before it plus the object itself, and divides by
    ''' ObjectsPerPage rounding up: a count of 101 gives page 3, and a count of 0 gives page 1.
    ''' </summary>
    Public Function GetObjectsPadPage(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString,
          ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection),
          ByVal objectId As String, ByVal limitedIds As GBasic.GCollectionGBString) As Integer
        'Check if id is OK
        If String.IsNullOrEmpty(objectId) Then
            Return (-1)
        End If

        'Business variable
        Dim requestSelect As New StringBuilder
        Dim requestOrderBy As New StringBuilder
        Dim requestReverseOrderBy As New StringBuilder
        Dim requestWhere As New StringBuilder
        Dim result As Boolean
        Dim viewName As String
        Dim requestFrom As StringBuilder

        'Begin
        result = BuildObjectsPadRequest(companyCode, cashDeskCode, filtersFromString, sortDirections, limitedIds,
                                        True, requestSelect, requestOrderBy, requestReverseOrderBy, requestWhere)
        viewName = GetPriceGroupsViewTableName(companyCode, cashDeskCode)
        requestFrom = New StringBuilder(" FROM " & viewName)

        'Get concerned object
        Dim requestGetPage As StringBuilder
        Dim record As GBasic.GMDBResultSet = Nothing

        ' The view was rebuilt by BuildObjectsPadRequest just above, so the object is searched
        ' among the same rows the pad shows.
        requestGetPage =
            New StringBuilder("SELECT * FROM " & viewName & " WHERE " & viewName & ".Id " & New GBasic.GBString(objectId).VBtoSQLEgal)

        Dim nbObject As Integer = -1
        Dim objectIdReference As New GBasic.GBString
        Dim objectCompanyCodeReference As New GBasic.GBString
        Dim objectCodeReference As New GBasic.GBString
        Dim objectNameReference As New GBasic.GBString

        ' Exactly one view row must carry the id; its stored values become the reference point
        ' that every sort comparison below is made against.
        If GGlobal.MDB.ExecuteQueryWithResult(requestGetPage.ToString, record, nbObject) AndAlso nbObject = 1 Then
            objectIdReference.SQLToVB(record.rdoColumns("Id"))
            objectCompanyCodeReference.SQLToVB(record.rdoColumns("MyCompanyCode"))
            objectCodeReference.SQLToVB(record.rdoColumns("MyCode"))
            objectNameReference.SQLToVB(record.rdoColumns("Name"))
        Else
            If record IsNot Nothing Then
                record.Close()
            End If
            Return (-1)
        End If

        If record IsNot Nothing Then
            record.Close()
        End If

        ' constraintWhereSort adds a subquery requiring that the object itself passes the same
        ' filters: it becomes AND (SELECT COUNT(*) FROM view WHERE filters AND Id = objectId) = 1,
        ' so a filtered-out object yields no rows and therefore page 1.
        Dim constraintWhereSort As New StringBuilder(" (SELECT COUNT(*) FROM " & viewName)

        If requestWhere.Length > 0 Then
            constraintWhereSort.Insert(0, " AND ")
            constraintWhereSort.Append(requestWhere.ToString & " AND ")
        Else
            constraintWhereSort.Insert(0, " WHERE ")
            constraintWhereSort.Append(" WHERE ")
        End If
        constraintWhereSort.Append("Id" & New GBasic.GBString(objectId).VBtoSQLEgal & ")=1")

        Dim requestComplete As New StringBuilder
        Dim requestOrderPart As New StringBuilder
        Dim requestWherePart As New StringBuilder
        Dim requestFromPaging As New StringBuilder

        ' For sort columns s1 and s2 the condition grows as s1 < r1 OR (s1 = r1 AND s2 < r2), with
        ' > for descending columns, selecting the rows that sort strictly before the object;
        ' requestOrderPart accumulates the equality prefix used for the next column.
        If sortDirections IsNot Nothing AndAlso sortDirections.Count > 0 Then
            For Each sortColumn As String In sortDirections.Keys
                If requestOrderPart.Length > 0 Then
                    requestOrderPart.Append(" AND ")
                End If

                Dim fullNameColumn As String = viewName & "." & sortColumn & ""
                Dim objectRef As New GBasic.GBString

                ' Only MyCode, MyCompanyCode and Name have a reference value; for any other sort
                ' column objectRef stays the GBString created just above.
                Select Case sortColumn
                    Case "MyCode"
                        objectRef = objectCodeReference
                    Case "MyCompanyCode"
                        objectRef = objectCompanyCodeReference
                    Case "Name"
                        objectRef = objectNameReference
                End Select

                Dim compareValueStr As String = IIf(objectRef IsNot Nothing, objectRef.TranslateLikeCriteria(False), Nothing)

                If compareValueStr IsNot Nothing AndAlso compareValueStr.Length = 1 Then
                    compareValueStr = "'" & compareValueStr & "'"
                End If

                Dim requestSort As String =
                    fullNameColumn + IIf(sortDirections(sortColumn) = GBasic.GDeclaration.ESortDirection.ASC, "<", ">") + IIf(compareValueStr IsNot Nothing, compareValueStr, Nothing)

                If requestWherePart.Length > 0 Then
                    requestSort = " OR (" & requestOrderPart.ToString & requestSort & ")"
                End If
                requestWherePart.Append(requestSort)
                requestOrderPart.Append(fullNameColumn.ToString & objectRef.VBtoSQLEgal)
            Next
        End If

        If requestOrderPart.Length > 0 Then
            requestOrderPart.Append(" AND")
        End If
        ' Without sort columns, 1=0 is a false starting term so only the Id comparison below can
        ' select rows.
        If requestWherePart.Length = 0 Then requestWherePart.Append("1=0")
        If requestWherePart.Length > 0 Then
            requestWherePart.Append(" OR (" & requestOrderPart.ToString)
            ' The last alternative rebuilds each row's Id from the trimmed CompanyCode and Code
            ' with GGBasic.FormatId and compares it with <= to the object's Id, so rows tied on
            ' every sort column count only up to and including the object, mirroring the Id
            ' tie-breaker in the ORDER BY.
            requestWherePart.Append(
                " '" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(" & viewName & ".CompanyCode) & '"), New GBasic.GBString("' & RTRIM(" & viewName & ".Code)")) &
                " <= " & objectIdReference.TranslateLikeCriteria(False) &
                ")")
            If requestWhere.Length > 0 Then
                requestWhere.Append(" AND (" & requestWherePart.ToString & ")")
            Else
                requestWhere.Append(requestWherePart.ToString)
            End If
        End If

        'Get page which contains the good object
        requestComplete.Append("SELECT " & viewName & ".Code " & requestFrom.ToString & requestWhere.ToString &
                               constraintWhereSort.ToString)

        Dim nb As Integer = -1
        Dim resultSet As GBasic.GMDBResultSet = Nothing
        Dim resultNumber As Integer = -1

        ' Only the number of returned rows is used: it is the object's 1-based position in sort
        ' order, from which the page is computed.
        If GGlobal.MDB.ExecuteQueryWithResult(requestComplete.ToString, resultSet, resultNumber) Then
            If resultSet IsNot Nothing Then
                resultSet.Close()
            End If
            If resultNumber = 0 Then
                Return (1)
            Else
                If resultNumber Mod ObjectsPerPage = 0 Then
                    Return (resultNumber \ ObjectsPerPage)
                Else
                    Return (resultNumber \ ObjectsPerPage) + 1
                End If
            End If
        Else
            If resultSet IsNot Nothing Then
                resultSet.Close()
            End If

            Return (nb)
        End If
    End Function

    ''' <summary>
    ''' Recreates the view when createView is True, then returns through its ByRef parameters the
    ''' SELECT list, the ORDER BY and its reversed form, and the WHERE clause shared by every
    ''' objects-pad query. sortDirections must not be Nothing because its keys are iterated without
    ''' a check. Every column is qualified with the view name so callers can later swap it for a
    ''' derived-table alias by plain text replacement.
    ''' </summary>
    Private Function BuildObjectsPadRequest(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString,
              ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection),
              ByVal limitedIds As GBasic.GCollectionGBString, ByVal createView As Boolean,
              ByRef selectClause As StringBuilder, ByRef orderByClause As StringBuilder, ByRef reverseOrderByClause As StringBuilder,
              ByRef whereClause As StringBuilder) As Boolean
        'Business variable
        Dim viewName As String
        Dim commonWhere As StringBuilder
        Dim company As GCompany
        'Begin
        If createView AndAlso Not CreatePriceGroupsView(companyCode, cashDeskCode, limitedIds) Then
            Return False
        End If
        viewName = GetPriceGroupsViewTableName(companyCode, cashDeskCode)
        'Select
        selectClause = New StringBuilder("SELECT " & viewName & ".Id," & viewName & ".Label,")
        company = GDataProxy.GetCompany(companyCode)

        ' MyCompanyCode is selected only when GDataProxy returns a company for which
        ' IsOtherConfigSuppliers is True, which changes the columns of the returned table.
        If company IsNot Nothing AndAlso company.IsOtherConfigSuppliers() Then
            selectClause.Append(viewName & ".MyCompanyCode,")
        End If
        selectClause.Append(viewName & ".MyCode")
        'OrderBy
        orderByClause = New StringBuilder
        reverseOrderByClause = New StringBuilder

        For Each column As String In sortDirections.Keys
            If orderByClause.Length > 0 Then
                orderByClause.Append(", ")
            End If
            If reverseOrderByClause.Length > 0 Then
                reverseOrderByClause.Append(", ")
            End If
            orderByClause.Append(viewName & "." & column & "")
            reverseOrderByClause.Append(viewName & "." & column & "")
            If sortDirections(column) = GBasic.GDeclaration.ESortDirection.DESC Then
                orderByClause.Append(" DESC")
                reverseOrderByClause.Append(" ASC")
            Else
                orderByClause.Append(" ASC")
                reverseOrderByClause.Append(" DESC")
            End If
        Next

        If orderByClause.Length > 0 Then
            orderByClause.Append(", ")
        End If
        If reverseOrderByClause.Length > 0 Then
            reverseOrderByClause.Append(", ")
        End If
        ' Id is appended to both clauses as the last key, ascending in one and descending in the
        ' other, so the order is total and the reversed clause is its exact mirror; the TOP-based
        ' paging depends on this to split pages without overlap.
        orderByClause.Append(viewName & ".Id ASC")
        reverseOrderByClause.Append(viewName & ".Id DESC")
        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")
        'Where
        commonWhere = New StringBuilder

        ' Each filter becomes view.column LIKE its translated criterion; all filters are joined
        ' with AND and the group is wrapped in parentheses before being appended after the company
        ' condition.
        If filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each filteredProperty As String In filtersFromString.Keys
                If commonWhere.Length > 0 Then
                    commonWhere.Append(" AND ")
                End If
                commonWhere.Append(viewName & "." & filteredProperty & " LIKE " & filtersFromString(filteredProperty).TranslateLikeCriteria(False))
            Next
        End If
        If commonWhere.Length > 0 Then
            commonWhere.Insert(0, " AND (")
            commonWhere.Append(")")
        End If

        ' The WHERE clause always starts with the company condition, so it is never empty;
        ' UpdateObjectsPadTable and GetObjectsPadPage rely on this when they append further
        ' conditions with AND.
        whereClause = New StringBuilder(" WHERE " & viewName & ".MyCompanyCode ")
        whereClause.Append(companyCode.VBtoSQLEgal)
        whereClause.Append(commonWhere.ToString)

        Return True
    End Function

    ''' <summary>
    ''' Recreates the view the objects pad reads: one row per price group of the company with a
    ''' computed Id, Label, and trimmed MyCompanyCode and MyCode. A limitedIds that is Nothing
    ''' imposes no restriction, an empty collection adds 1=2 and so gives an empty view, and
    ''' otherwise only groups whose computed Id is in the list are kept.
    ''' </summary>
    Private Function CreatePriceGroupsView(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal limitedIds As GBasic.GCollectionGBString) As Boolean
        Dim requestWhere As New StringBuilder
        Dim requestSelect As StringBuilder
        Dim requestFrom As StringBuilder
        Dim requestWhereInWhere As StringBuilder
        Dim viewName As String
        Dim request As StringBuilder

        If limitedIds IsNot Nothing Then
            If limitedIds.Count > 0 Then
                For Each id As GBasic.GBString In limitedIds
                    If requestWhere.Length > 0 Then
                        requestWhere.Append(", ")
                    End If
                    requestWhere.Append(id.VBtoSQL)
                Next

                ' The IN test compares an SQL expression built with GGBasic.FormatId from the
                ' trimmed CompanyCode and Code, the same expression that defines the Id column,
                ' against each id quoted by VBtoSQL.
                requestWhere.Insert(0, "'" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(CompanyCode) & '"), New GBasic.GBString("' & RTRIM(Code)")) & " IN (")
                requestWhere.Append(")")
            Else
                requestWhere.Append("1=2")
            End If

            requestWhere.Insert(0, " AND ")
        End If

        requestSelect = New StringBuilder("SELECT ")
        requestSelect.Append("'" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(CompanyCode) & '"), New GBasic.GBString("' + RTRIM(Code)")) & " AS Id, ")
        requestSelect.Append("Label, RTRIM(CompanyCode) AS MyCompanyCode, RTRIM(Code) AS MyCode")
        requestFrom = New StringBuilder(" FROM PriceGroup")
        requestWhereInWhere = New StringBuilder(" WHERE CompanyCode " & companyCode.VBtoSQLEgal)

        If requestWhere.Length > 0 Then
            requestWhereInWhere.Append(requestWhere)
        End If

        viewName = GetPriceGroupsViewTableName(companyCode, cashDeskCode)

        ' The old view is dropped first and the result of the drop is ignored, so a view that does
        ' not exist yet does not stop the creation; Access uses DROP TABLE, SQL Server DROP VIEW,
        ' and other database types drop nothing.
        If GGlobal.MDB.BaseType = GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess Then
            GGlobal.MDB.ExecuteQuery("DROP TABLE " & viewName)
        ElseIf GGlobal.MDB.BaseType = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
            GGlobal.MDB.ExecuteQuery("DROP VIEW " & viewName)
        End If

        request = New StringBuilder("CREATE VIEW " & viewName & " AS ")
        request.Append("(" & requestSelect.ToString & requestFrom.ToString & requestWhereInWhere.ToString & ")")

        If Not GGlobal.MDB.ExecuteQuery(request.ToString) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' One view per company and cash desk, so different cash desks do not replace each other's
    ''' view: company C1 with cash desk D2 gives PriceGroupsViewC1_D2.
    ''' </summary>
    Private Function GetPriceGroupsViewTableName(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString) As String
        Return ("PriceGroupsView" & companyCode.Value & "_" & cashDeskCode.Value)
    End Function

    ''' <summary>
    ''' True as soon as one filter has a non-empty Value; a dictionary that is Nothing, empty, or
    ''' holds only empty values gives False. Keys with empty values are still turned into LIKE
    ''' conditions by BuildObjectsPadRequest.
    ''' </summary>
    Private Function ExistAtLeastOneFilter(ByVal filtersFromString As Dictionary(Of String, GBasic.GBString)) As Boolean
        Dim result As Boolean = False

        If Not result AndAlso filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each key As String In filtersFromString.Keys
                result = Not String.IsNullOrEmpty(filtersFromString(key).Value)

                If result Then
                    Exit For
                End If
            Next
        End If

        Return (result)
    End Function

End Class
