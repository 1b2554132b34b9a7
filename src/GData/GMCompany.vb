' Maps companies between GCompany objects and the Company table, and maintains the rows tied to a
' company: service authorisations, supplier links, receipt and duplicate printing formats, account
' links, and the cascade of dependent tables cleared when a company is wiped. Statements are built
' as SQL text from GB wrapper values and run through MDB. Each method threads MDB's Boolean
' results through a bOK flag, so later steps are skipped after a failure. A GCommit flag of True
' wraps a method in its own transaction, while False leaves the work inside the caller's.
' FindFirst/FindNext pairs keep an open result set in an instance field between calls.
Imports System.Data.OleDb

Imports GBasic
Imports GBasic.GDeclaration
Imports GExceptions = GSafe.GExceptions
Imports System.Reflection


''' <summary>
''' Instance state is limited to the result-set fields used by the enumeration pairs. One instance
''' therefore holds at most one cashier cursor, one cash desk model cursor and one company cursor at
''' a time. The other methods share nothing between calls.
''' </summary>
Class GMCompany


#Region "Declarations"
	''' <summary>
	''' Error numbers handed to GDI.Error.Init. Members count up from 0: EFindCompany is 0,
	''' EFindSaleAutorisation 1, EFindDuplicatePrintingFormat 2, EFindReceiptPrintingFormat 3,
	''' EValidateDeleteCompany 4 and EFindLabel 5. FindCompany and FindFirst pass the literal 0, and
	''' ValidateDeleteCompany passes the literal 4; these equal EFindCompany and
	''' EValidateDeleteCompany, so reordering the members would break that match.
	''' </summary>
	Private Enum Error_Renamed
		EFindCompany = 0
		EFindSaleAutorisation
		EFindDuplicatePrintingFormat
		EFindReceiptPrintingFormat
		EValidateDeleteCompany
		EFindLabel
	End Enum

	''' <summary>
	''' Domain passed to every GDI.Error.Init call in this class, alongside an Error_Renamed number
	''' or a literal.
	''' </summary>
	Private Const MyDomain As EGDDomain = EGDDomain.EGDDGMCompany

	Dim Receipt_Result As GMDBResultSet
	''' <summary>
	''' Open cursor over one company's cashier codes. FindFirstCashier creates it and
	''' FindNextCashier advances it; it stays open between the two calls and is closed by whichever
	''' call runs out of rows.
	''' </summary>
	Dim CashierResult As GMDBResultSet
	''' <summary>
	''' Open cursor over one company's cash desk model codes, shared by FindFirstCashDeskModel and
	''' FindNextCashDeskModel the same way CashierResult is.
	''' </summary>
	Dim CashDeskModelResult As GMDBResultSet
	''' <summary>
	''' Open cursor over all Company rows, shared by FindFirst and FindNext. FindNext closes it once
	''' it passes the last row.
	''' </summary>
	Dim result As GMDBResultSet
#End Region


#Region "Read"
    ''' <summary>
    ''' Starts an enumeration of the company's cashiers. Only the codes are selected, and each full
    ''' GCashier is loaded by GDI.FindCashier, so the object comes back as that lookup builds it.
    ''' Returns False with the cursor closed when the company has no cashier; otherwise the cursor
    ''' is left on the first row for FindNextCashier.
    ''' </summary>
    Public Function FindFirstCashier(ByVal Company As GCompany, ByRef Cashier As GCashier) As Boolean
        Dim MySQL As String
        Dim bOK As Boolean
        Dim nbr As Integer
        Dim CashierCode As GBasic.GBString = New GBasic.GBString

        MySQL = "SELECT Code "
        MySQL = MySQL & " FROM Cashier "
        ' VBtoSQLEgal supplies the comparison operator together with the literal, which is why it
        ' is appended straight after the column name with no equals sign.
        MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal

        bOK = MDB.ExecuteQueryWithResult(MySQL, CashierResult, nbr)
        ' The row count decides the outcome, not the query's own success flag: a failed query that
        ' leaves nbr at 0 also ends up False. The Nothing test covers the case where no result set
        ' was produced.
        If nbr = 0 Then
            If Not CashierResult Is Nothing Then CashierResult.Close()
            bOK = False
        Else
            ' Reads the first row's code without advancing the cursor, so the first MoveNext in
            ' FindNextCashier lands on the second row.
            CashierCode.SQLToVB(CashierResult.rdoColumns("Code").Value)
            bOK = GDI.FindCashier(Company.Code, CashierCode, Cashier)
        End If

        Return (bOK)

    End Function

    ''' <summary>
    ''' Advances the cursor left by FindFirstCashier and loads the next cashier. Call it only after
    ''' a True from FindFirstCashier or a previous FindNextCashier, because after a False the cursor
    ''' is closed or was never opened. The usual loop is: if FindFirstCashier succeeds, process and
    ''' repeat while FindNextCashier returns True.
    ''' </summary>
    Public Function FindNextCashier(ByVal Company As GCompany, ByRef Cashier As GCashier) As Boolean
        Dim bOK As Boolean
        Dim CashierCode As GBasic.GBString = New GBasic.GBString

        bOK = True
        CashierResult.MoveNext()
        ' Passing the last row reaches EOF, and the cursor is closed here, so the caller never
        ' closes it.
        If CashierResult.EOF Then
            CashierResult.Close()
            bOK = False
        End If
        If bOK Then
            CashierCode.SQLToVB(CashierResult.rdoColumns("Code").Value)
            ' If the lookup fails for one code the method returns False and the loop stops there,
            ' while the cursor is left open.
            bOK = GDI.FindCashier(Company.Code, CashierCode, Cashier)
        End If
        Return (bOK)
    End Function

    ''' <summary>
    ''' Same pattern as FindFirstCashier over the CashDeskModel table. It uses CashDeskModelResult
    ''' as the cursor and GDI.FindCashDeskModel to load each object from its code.
    ''' </summary>
    Public Function FindFirstCashDeskModel(ByVal Company As GCompany, ByRef CashDeskModel As GCashDeskModel) As Boolean
        Dim MySQL As String
        Dim bOK As Boolean
        Dim nbr As Integer
        Dim CashDeskModelCode As GBasic.GBString = New GBasic.GBString

        MySQL = "SELECT Code "
        MySQL = MySQL & " FROM CashDeskModel "
        MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal

        bOK = MDB.ExecuteQueryWithResult(MySQL, CashDeskModelResult, nbr)
        If nbr = 0 Then
            If Not CashDeskModelResult Is Nothing Then CashDeskModelResult.Close()
            bOK = False
        Else
            CashDeskModelCode.SQLToVB(CashDeskModelResult.rdoColumns("Code").Value)
            bOK = GDI.FindCashDeskModel(Company.Code, CashDeskModelCode, CashDeskModel)
        End If

        Return (bOK)

    End Function

    ''' <summary>
    ''' Counterpart of FindNextCashier for cash desk models. It needs a preceding True from
    ''' FindFirstCashDeskModel and closes CashDeskModelResult once EOF is reached.
    ''' </summary>
    Public Function FindNextCashDeskModel(ByVal Company As GCompany, ByRef CashDeskModel As GCashDeskModel) As Boolean
        Dim bOK As Boolean
        Dim CashDeskModelCode As GBasic.GBString = New GBasic.GBString

        bOK = True
        CashDeskModelResult.MoveNext()
        If CashDeskModelResult.EOF Then
            CashDeskModelResult.Close()
            bOK = False
        End If
        If bOK Then
            CashDeskModelCode.SQLToVB(CashDeskModelResult.rdoColumns("Code").Value)
            bOK = GDI.FindCashDeskModel(Company.Code, CashDeskModelCode, CashDeskModel)
        End If
        Return (bOK)
    End Function
#End Region


#Region "Update"

    ''' <summary>
    ''' Inserts one CompanyService row pairing the company code with the service code. No existence
    ''' check is made first, so whether a repeated pair is refused depends on the table. A refused
    ''' insert returns False, with both codes in GDI.Error.Info.
    ''' </summary>
    Public Function LinkAutorisation(ByVal Company As GCompany, ByVal Service As GSafe.GService, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String
        Dim bOK As Boolean

        bOK = True

        MySQL = " INSERT INTO CompanyService (Company_Code,Service_Code)"
        ' VBtoSQL renders a value as a literal for a VALUES list, while VBtoSQLEgal is used where
        ' a comparison is needed.
        MySQL = MySQL & " VALUES (" & Company.Code.VBtoSQL
        MySQL = MySQL & "," & Service.Code.VBtoSQL
        MySQL = MySQL & ")"

        ' With GCommit True these three lines form begin, execute, end. If BeginTransaction fails,
        ' the statement is skipped and EndTransaction still receives False. With GCommit False no
        ' transaction call is made and the statement runs in the caller's transaction. The same
        ' three-line pattern recurs throughout the class.
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then bOK = MDB.ExecuteQuery(MySQL)
        If GCommit Then MDB.EndTransaction(bOK)

        If Not bOK Then
            GDI.Error.Class = "GMCompany"
            GDI.Error.Method = "LinkAutorisation"
            GDI.Error.Info = Company.Code.Value & " " & Service.Code.Value
        End If

        Return (bOK)

    End Function

    ''' <summary>
    ''' Removes the one CompanyService row for this company and service, using the same transaction
    ''' pattern and error details as LinkAutorisation.
    ''' </summary>
    Public Function UnlinkAutorisation(ByVal Company As GCompany, ByVal Service As GSafe.GService, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String
        Dim bOK As Boolean

        bOK = True

        MySQL = " DELETE FROM CompanyService "
        MySQL = MySQL & " WHERE Company_Code" & Company.Code.VBtoSQLEgal
        MySQL = MySQL & " AND Service_Code" & Service.Code.VBtoSQLEgal

        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then bOK = MDB.ExecuteQuery(MySQL)
        If GCommit Then MDB.EndTransaction(bOK)

        If Not bOK Then
            GDI.Error.Class = "GMCompany"
            GDI.Error.Method = "UnLinkAutorisation"
            GDI.Error.Info = Company.Code.Value & " " & Service.Code.Value
        End If

        Return (bOK)

    End Function

    ''' <summary>
    ''' Clears every service authorisation of the company with a single DELETE. A company with none
    ''' matches no rows.
    ''' </summary>
    Public Function DeleteAllAutorisations(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String
        Dim bOK As Boolean

        bOK = True
        ' DELETE ALL LINKS
        MySQL = " DELETE FROM CompanyService "
        MySQL = MySQL & " WHERE Company_Code" & Company.Code.VBtoSQLEgal

        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then bOK = MDB.ExecuteQuery(MySQL)
        If GCommit Then MDB.EndTransaction(bOK)

        If Not bOK Then
            GDI.Error.Class = "GMCompany"
            GDI.Error.Method = "DeleteAllAutorisations"
            GDI.Error.Info = Company.Code.Value
        End If

        Return (bOK)
    End Function

    ''' <summary>
    ''' Wipes every row owned by the company code across the schema, one DELETE per table. The order
    ''' runs: temporary tables and cash desk model link tables, cash desks, contracts, customers,
    ''' cashiers and accounts, printing and service links, company links, the Company row, then
    ''' price groups, tickets, calendars, printing formats, payment types and currencies. Each step
    ''' runs only if all earlier ones succeeded, so the first failure stops the sequence. With
    ''' GCommit False, whatever was already deleted stays in the caller's transaction.
    ''' </summary>
    Public Function DeleteAll(ByVal CompanyCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim MySQL As String

        bOK = True
        ' The transaction opens before any DELETE so that all statements share it. If it cannot
        ' open, nothing is deleted and EndTransaction receives False.
        If GCommit Then bOK = MDB.BeginTransaction

        If bOK Then

            MySQL = "DELETE FROM TmpCDMTicket"
            ' The temporary cash desk model tables refer to the company through
            ' CashDeskModel_CompanyCode and are emptied before CashDeskModel and its permanent
            ' link tables.
            MySQL = MySQL & " WHERE CashDeskModel_CompanyCode" & CompanyCode.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(MySQL)

            If bOK Then
                MySQL = "DELETE FROM TmpCDMPriceGroup"
                MySQL = MySQL & " WHERE CashDeskModel_CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM TmpCDMContractCustomer"
                MySQL = MySQL & " WHERE CashDeskModel_CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM TmpCDMCompany"
                MySQL = MySQL & " WHERE CashDeskModel_CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM TmpCashDeskModelOpen"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM TmpCashDeskOpen"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM TmpAllTicket"
                MySQL = MySQL & " WHERE Ticket_CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                ' CashDeskModelGroup, CashDeskModelPriceGroup, CashDeskModelContractCustomer and
                ' CashDeskModelCompany are cleared before CashDeskModel, so the model rows go last
                ' among the cash desk model tables.
                MySQL = "DELETE FROM CashDeskModelGroup"
                MySQL = MySQL & " WHERE CashDeskModel_CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                MySQL = "DELETE FROM CashDeskModelPriceGroup"
                MySQL = MySQL & " WHERE CashDeskModel_CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                MySQL = "DELETE FROM CashDeskModelContractCustomer"
                MySQL = MySQL & " WHERE CashDeskModel_CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                MySQL = "DELETE FROM CashDeskModelCompany"
                MySQL = MySQL & " WHERE CashDeskModel_CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                MySQL = "DELETE FROM CashDeskModel"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                MySQL = "DELETE FROM Transmission"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM CashDesk"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                ' ContractCustomerGroup and ContractPriceGroup go before Contract, and
                ' ContractCustomer before Customer, following the same link-then-entity order.
                MySQL = "DELETE FROM ContractCustomerGroup"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                MySQL = "DELETE FROM ContractPriceGroup"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                MySQL = "DELETE FROM Contract"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                MySQL = "DELETE FROM ContractCustomer"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                MySQL = "DELETE FROM Customer"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Cashier"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Account"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                ' Duplicate, Receipt and CompanyService name the company column Company_Code
                ' rather than CompanyCode, so their WHERE clause differs from the surrounding
                ' steps.
                MySQL = "DELETE FROM Duplicate"
                MySQL = MySQL & " WHERE Company_Code" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Receipt"
                MySQL = MySQL & " WHERE Company_Code" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM CompanyService"
                MySQL = MySQL & " WHERE Company_Code" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                ' DELETE LINKED COMPANIES
                MySQL = " DELETE FROM CompanyLink"
                ' CompanyLink is cleared twice: once where this company is the owner and once
                ' where it is the supplier, so no link in either direction survives.
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If
            If bOK Then
                ' DELETE LINKED COMPANIES
                MySQL = " DELETE FROM CompanyLink"
                MySQL = MySQL & " WHERE SupplierCompany_Code" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                ' The Company row is removed here. The price group, ticket, calendar, printing and
                ' currency tables that follow are still keyed by the same code and are removed
                ' afterwards in the same run.
                MySQL = "DELETE FROM Company"
                MySQL = MySQL & " WHERE Code" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PriceGroupTicketPrintFormat"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PriceGroupTicketMoreInfo"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If


            If bOK Then
                MySQL = "DELETE FROM PriceGroupLinkTicket"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If


            If bOK Then
                MySQL = "DELETE FROM ParamTicket"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Price"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PriceGroupLinkTicket"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PriceGroupTicketMoreInfo"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PriceGroupLinkTicket"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PriceGroupTicketSupport"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                ' PriceGroup is deleted in two passes: first the rows whose BPriceGroup_Code is
                ' set, then all remaining rows of the company. Price groups that refer to another
                ' through BPriceGroup_Code are therefore gone before the ones they may refer to.
                MySQL = "DELETE FROM PriceGroup"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " AND BPriceGroup_Code IS NOT NULL"
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PriceGroup"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM InfoListItem"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM InfoList"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                ' GroupTicket matches the company in any of three columns, so a link touching this
                ' company's groups or tickets goes even when the row's own CompanyCode differs. It
                ' is cleared before TGroup and Ticket.
                MySQL = "DELETE FROM GroupTicket"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " OR Group_CompanyCode" & CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " OR Ticket_CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM TGroup"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Support"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM TextField"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PaymentTypeMoreInfo"
                ' PaymentTypeMoreInfo is matched on MoreInfo_CompanyCode and cleared before
                ' Package, Ticket, MoreInfo and PaymentType are removed further down.
                MySQL = MySQL & " WHERE MoreInfo_CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Package"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Ticket"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Validity"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Unit"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM CustomerType"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM ProductType"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM LocalizedLabel"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                ' TaxPeriod precedes Tax, and Period precedes PeriodType and Calendar.
                ' AdvertPeriod precedes Advert in the same way.
                MySQL = "DELETE FROM TaxPeriod"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Tax"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Period"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PeriodType"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Calendar"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM AdvertPeriod"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Advert"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM BarCodeField"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PictureField"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PictureLoaded"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM MoreInfo"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                ' PrintingFormatBackground is cleared both by its own CompanyCode and by
                ' Background_CompanyCode before PrintingFormat, Paper and Background are removed.
                MySQL = "DELETE FROM PrintingFormatBackground"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PrintingFormatBackground"
                MySQL = MySQL & " WHERE Background_CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PrintingFormat"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Paper"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM Background"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PaymentType"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                ' An ExchangeRate row goes if the company owns the rate or either of its two
                ' currencies. These rows are deleted before TCurrency, so no rate is left pointing
                ' at a removed currency.
                MySQL = "DELETE FROM ExchangeRate"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " OR TCurrency_CompanyCode1" & CompanyCode.VBtoSQLEgal
                MySQL = MySQL & " OR TCurrency_CompanyCode2" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM TCurrency"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM ActionPad"
                MySQL = MySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                bOK = MDB.ExecuteQuery(MySQL)
            End If


        End If

        ' Here the value returned by EndTransaction replaces bOK, so a failure while ending the
        ' transaction is reported as False even when every DELETE succeeded.
        If GCommit Then bOK = MDB.EndTransaction(bOK)

        Return (bOK)

    End Function

    ''' <summary>
    ''' Empties RefInfo, PrinterType and GroupType with no WHERE clause, so each whole table is
    ''' cleared rather than one company's share. It uses the same stop-at-first-failure order as
    ''' DeleteAll and likewise returns EndTransaction's result.
    ''' </summary>
    Public Function DeleteAllCommon(ByVal GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim MySQL As String

        bOK = True

        If GCommit Then bOK = MDB.BeginTransaction()

        If bOK Then

            If bOK Then
                MySQL = "DELETE FROM RefInfo"
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM PrinterType"
                bOK = MDB.ExecuteQuery(MySQL)
            End If

            If bOK Then
                MySQL = "DELETE FROM GroupType"
                bOK = MDB.ExecuteQuery(MySQL)
            End If

        End If

        If GCommit Then bOK = MDB.EndTransaction(bOK)

        Return (bOK)

    End Function

    ''' <summary>
    ''' Fills Company.CServices with the services linked to the company in CompanyService. The
    ''' function name doubles as the result variable, so the query's success is the return value. A
    ''' code that GDI.FindService cannot resolve is skipped rather than failing the call. Example:
    ''' three link rows, one for an unknown service, leave two entries in CServices and still return
    ''' True.
    ''' </summary>
    Public Function BuildCollection(ByVal Company As GCompany) As Boolean
        ' Company Autorisations
        Dim MySQL As String
        Dim nbr As Integer
        Dim rs As GMDBResultSet = Nothing
        Dim i As Short
        Dim sString As GBasic.GBString = New GBasic.GBString
        Dim Service As GSafe.GService

        BuildCollection = True
        MySQL = " SELECT Service_Code FROM CompanyService "
        MySQL = MySQL & " WHERE Company_Code" & Company.Code.VBtoSQLEgal
        BuildCollection = MDB.ExecuteQueryWithResult(MySQL, rs, nbr)
        If BuildCollection Then
            ' The loop is driven by the row count rather than EOF, so nbr must match the rows
            ' actually returned. With nbr of 0 the body never runs.
            For i = 0 To nbr - 1
                sString.Value = Trim(rs.rdoColumns("Service_Code").Value)
                Service = New GSafe.GService
                ' Entries are keyed by the service code. CServices is not cleared first, so a
                ' second call adds onto whatever an earlier call put there.
                If GDI.FindService(sString, Service) Then Company.CServices.Add(Service, Service.Code.Value, Nothing, Nothing)
                rs.MoveNext()
            Next
        End If

        ' Closed after the loop whether or not the query succeeded, provided a result set was
        ' produced.
        If Not rs Is Nothing Then rs.Close()

        Return (BuildCollection)

    End Function

    ''' <summary>
    ''' Links the company to each service in the Service table whose code appears in
    ''' GDI.SetBasicServices. The Service table is read through GSafeGSGlobal_definst.GSA rather
    ''' than MDB, while the inserts go through MDB. If the Service query fails, no transaction is
    ''' started and False is returned.
    ''' </summary>
    Public Function AddAllAutorisations(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean

        Dim RefinfoResult As GBasic.GMDBResultSet = Nothing
        Dim MySQL As String
        Dim nbr As Integer
        Dim i As Short
        ' One GService object is refilled on every row and handed to LinkAutorisation before the
        ' next row overwrites its fields.
        Dim Service As New GSafe.GService
        Dim bOK As Boolean
        Dim CServices As GBasic.GCollectionString

        bOK = True

        MySQL = "SELECT Code,Flag,Label FROM Service"

        bOK = GSafeGSGlobal_definst.GSA.ExecuteQueryWithResult(MySQL, RefinfoResult, nbr)
        If bOK Then

            CServices = GGlobal.GDI.SetBasicServices

            ' The transaction opens only after the service list has been read, so the read itself
            ' sits outside it.
            If GCommit Then bOK = MDB.BeginTransaction

            For i = 0 To nbr - 1
                Service.Code.SQLToVB(RefinfoResult.rdoColumns("Code").Value)
                Service.Flag.SQLToVB(RefinfoResult.rdoColumns("Flag").Value)
                Service.Label.SQLToVB(RefinfoResult.rdoColumns("Label").Value)

                ' Only codes present in CServices are linked; any other service is passed over.
                ' Once a link fails, bOK stays False and later codes are no longer linked, but the
                ' loop still moves the cursor to the end.
                If CServices.ExistItem(Service.Code.Value) Then
                    ' False is passed as the commit flag, following this class's convention for
                    ' calls nested inside a transaction boundary set higher up.
                    If bOK Then bOK = Company.LinkAutorisation(Service, False)
                End If
                RefinfoResult.MoveNext()
            Next

            If GCommit Then MDB.EndTransaction(bOK)

        End If

        If Not RefinfoResult Is Nothing Then RefinfoResult.Close()

        Return (bOK)
    End Function

    ''' <summary>
    ''' Loads one company by code into the caller's GCompany through InitFromResultSet, then calls
    ''' InitCompanySuppliers on it. Exactly one matching row is required. Zero rows, as for an
    ''' unknown code, raise error 0 with the code as info and return False; a failed query returns
    ''' False without that error.
    ''' </summary>
    Public Function FindCompany(ByVal CompanyCode As GBasic.GBString, ByRef Company As GCompany) As Boolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim bOK As Boolean
        Dim MySQL As String
        Dim nbr As Integer

        bOK = True

        ' This column list is repeated verbatim in FindCompanyByExternalRef and FindFirst, and
        ' every name in it is read back in InitFromResultSet. Adding a column means changing all
        ' four places.
        MySQL = "SELECT Code,Name,Address1,Address2,Address3,PostCode,Town,Country,TelephonNumber,FaxNumber,Mail,ContactName,"
        MySQL = MySQL & "ExternRef,ActivityCode,LegalStatus,Capital,Comment,Logo,Valid,Autorisation,CashDeskLimit,"
        MySQL = MySQL & "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,"
        MySQL = MySQL & "WeaCalendar_CompanyCode,WeaCalendar_Code,WeaCalendar_Type,DayCalendar_CompanyCode,DayCalendar_Code,"
        MySQL = MySQL & "DayCalendar_Type,DuplicateSupport_CompanyCode,DuplicateSupport_Code,ReceiptSupport_CompanyCode,"
        MySQL = MySQL & "ReceiptSupport_Code,CDuplicateSupport_CompanyCode,CDuplicateSupport_Code,PriceGroup_CompanyCode,PriceGroup_Code,"
        MySQL = MySQL & "TaxID,WithDongle,CDKOrderLimit,UseTax,B2BOrderBy,FreeBookSaleDiscount_CompanyCode,FreeBookSaleDiscount_Code,"
        MySQL = MySQL & "FreeBookInfo1_CompanyCode,FreeBookInfo1_Code,FreeBookInfo2_CompanyCode,FreeBookInfo2_Code,TermBookInfo_CompanyCode,"
        MySQL = MySQL & "TermBookInfo_Code,AutomaticMoreInfoCancel,SecondCurrency_CompanyCode,SecondCurrency_Code,ExternalRef,MailServerName,"
        MySQL = MySQL & "MailServerPort,MailServerLogin,MailServerPwd,MailSSL,AddReportInfo_CompanyCode,AddReportInfo_Code,FtpEnabled,FtpHost,FtpUser,FtpPassword"
        MySQL = MySQL & " FROM Company "
        MySQL = MySQL & " WHERE Code" & CompanyCode.VBtoSQLEgal

        bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
        If bOK Then
            If nbr <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, 0, EErrorLevel.ELError, "GMCompany", "FindCompany", CompanyCode.Value, "", 0, "")
                bOK = False
            Else
                InitFromResultSet(MyResult, Company)
                ' Runs after InitFromResultSet has filled the company, including its Code.
                Company.InitCompanySuppliers()
            End If
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        Return (bOK)

    End Function

    ''' <summary>
    ''' Returns every company whose ExternalRef matches, each loaded and given its suppliers as in
    ''' FindCompany. The result is Nothing when the query fails and an empty collection when it
    ''' succeeds with no rows, so callers must test for Nothing before counting.
    ''' </summary>
    Public Function FindCompanyByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GCompany)
        ' Find a company defined by its external ref - Normally, there is only one company defined with this reference
        Dim RS As GMDBResultSet = Nothing
        Dim mySQL As String
        Dim nRows As Integer
        Dim CompanyList As GGenericCollection(Of GCompany) = Nothing

        mySQL = "SELECT Code,Name,Address1,Address2,Address3,PostCode,Town,Country,TelephonNumber,FaxNumber,Mail,ContactName,"
        mySQL = mySQL & "ExternRef,ActivityCode,LegalStatus,Capital,Comment,Logo,Valid,Autorisation,CashDeskLimit,"
        mySQL = mySQL & "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,"
        mySQL = mySQL & "WeaCalendar_CompanyCode,WeaCalendar_Code,WeaCalendar_Type,DayCalendar_CompanyCode,DayCalendar_Code,"
        mySQL = mySQL & "DayCalendar_Type,DuplicateSupport_CompanyCode,DuplicateSupport_Code,ReceiptSupport_CompanyCode,"
        mySQL = mySQL & "ReceiptSupport_Code,CDuplicateSupport_CompanyCode,CDuplicateSupport_Code,PriceGroup_CompanyCode,PriceGroup_Code,"
        mySQL = mySQL & "TaxID,WithDongle,CDKOrderLimit,UseTax,B2BOrderBy,FreeBookSaleDiscount_CompanyCode,FreeBookSaleDiscount_Code,"
        mySQL = mySQL & "FreeBookInfo1_CompanyCode,FreeBookInfo1_Code,FreeBookInfo2_CompanyCode,FreeBookInfo2_Code,TermBookInfo_CompanyCode,"
        mySQL = mySQL & "TermBookInfo_Code,AutomaticMoreInfoCancel,SecondCurrency_CompanyCode,SecondCurrency_Code,ExternalRef,MailServerName,"
        mySQL = mySQL & "MailServerPort,MailServerLogin,MailServerPwd,MailSSL,AddReportInfo_CompanyCode,AddReportInfo_Code,FtpEnabled,FtpHost,FtpUser,FtpPassword"
        mySQL = mySQL & " FROM Company "
        mySQL = mySQL & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        If MDB.ExecuteQueryWithResult(mySQL, RS, nRows) Then

            CompanyList = New GGenericCollection(Of GCompany)
            ' Iteration is driven by EOF rather than nRows. A new GCompany is created per row, so
            ' each list entry is a separate object.
            While Not RS.EOF
                Dim Company As GCompany = New GCompany
                InitFromResultSet(RS, Company)
                Company.InitCompanySuppliers()
                CompanyList.Add(Company, Nothing, Nothing, Nothing)

                RS.MoveNext()
            End While
        End If

        If Not (RS Is Nothing) Then RS.Close()

        Return (CompanyList)

    End Function

    ''' <summary>
    ''' Starts an enumeration of all companies in the shared result field. Zero rows close the
    ''' cursor and return False with error 0. Otherwise the cursor moves to the first row, the
    ''' caller's GCompany is filled, and the cursor stays open for FindNext.
    ''' </summary>
    Public Function FindFirst(ByRef Company As GCompany) As Boolean
        Dim bOK As Boolean
        Dim MySQL As String
        Dim nbr As Integer


        bOK = True

        MySQL = "SELECT Code,Name,Address1,Address2,Address3,PostCode,Town,Country,TelephonNumber,FaxNumber,Mail,ContactName,"
        MySQL = MySQL & "ExternRef,ActivityCode,LegalStatus,Capital,Comment,Logo,Valid,Autorisation,CashDeskLimit,"
        MySQL = MySQL & "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,"
        MySQL = MySQL & "WeaCalendar_CompanyCode,WeaCalendar_Code,WeaCalendar_Type,DayCalendar_CompanyCode,DayCalendar_Code,"
        MySQL = MySQL & "DayCalendar_Type,DuplicateSupport_CompanyCode,DuplicateSupport_Code,ReceiptSupport_CompanyCode,"
        MySQL = MySQL & "ReceiptSupport_Code,CDuplicateSupport_CompanyCode,CDuplicateSupport_Code,PriceGroup_CompanyCode,PriceGroup_Code,"
        MySQL = MySQL & "TaxID,WithDongle,CDKOrderLimit,UseTax,B2BOrderBy,FreeBookSaleDiscount_CompanyCode,FreeBookSaleDiscount_Code,"
        MySQL = MySQL & "FreeBookInfo1_CompanyCode,FreeBookInfo1_Code,FreeBookInfo2_CompanyCode,FreeBookInfo2_Code,TermBookInfo_CompanyCode,"
        MySQL = MySQL & "TermBookInfo_Code,AutomaticMoreInfoCancel,SecondCurrency_CompanyCode,SecondCurrency_Code,ExternalRef,MailServerName,"
        MySQL = MySQL & "MailServerPort,MailServerLogin,MailServerPwd,MailSSL,AddReportInfo_CompanyCode,AddReportInfo_Code,FtpEnabled,FtpHost,FtpUser,FtpPassword"
        MySQL = MySQL & " FROM Company"

        bOK = MDB.ExecuteQueryWithResult(MySQL, result, nbr)
        ' The cursor is closed here only in the empty case. The combined test below turns both a
        ' failed query and an empty table into False.
        If bOK And nbr = 0 Then result.Close()
        bOK = bOK And nbr > 0

        If Not bOK Then
            ' The info passed is whatever code the incoming Company already holds, since nothing
            ' has been loaded into it yet.
            GDI.Error.Init(MMessage, MyDomain, 0, EErrorLevel.ELError, "GMCompany", "FindFirstCompany", Company.Code.Value, "", 0, "")
            bOK = False
        Else
            result.MoveFirst()
            InitFromResultSet(result, Company)
            Company.InitCompanySuppliers()
        End If

        Return (bOK)

    End Function

    ''' <summary>
    ''' Moves the shared cursor on and refills the same caller-supplied GCompany. It is valid only
    ''' after FindFirst or FindNext returned True. The cursor is closed and False returned at EOF.
    ''' Because one object is reused, fields copied conditionally, such as Logo, can carry over from
    ''' the previous company.
    ''' </summary>
    Public Function FindNext(ByRef Company As GCompany) As Boolean
        Dim bOK As Boolean

        bOK = True

        result.MoveNext()
        If result.EOF Then
            bOK = False
            result.Close()
        End If
        If bOK Then
            InitFromResultSet(result, Company)
            Company.InitCompanySuppliers()
        End If
        Return (bOK)

    End Function


    '*********************************************************************
    ' InitFromResultSet
    '
    ' Description: Initialise a company from a ResultSet with many
    '
    ' Parameters:
    '       MyResult (i)  GMDBResultSet
    '       Company  (o)  GCompany
    '       
    '
    '*********************************************************************
    Private Sub InitFromResultSet(ByVal MyResult As GMDBResultSet, ByRef Company As GCompany)

        ' Each GB wrapper field parses its column through SQLToVB. The Boolean-like fields Valid,
        ' WithDongle, UseTax, AutomaticMoreInfoCancel and MailSSL also receive MDB.BaseType, so
        ' their conversion can depend on the database type.
        Company.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Company.Name.SQLToVB(MyResult.rdoColumns("Name").Value)
        Company.Address1.SQLToVB(MyResult.rdoColumns("Address1").Value)
        Company.Address2.SQLToVB(MyResult.rdoColumns("Address2").Value)
        Company.Address3.SQLToVB(MyResult.rdoColumns("Address3").Value)
        Company.PostCode.SQLToVB(MyResult.rdoColumns("PostCode").Value)
        Company.Town.SQLToVB(MyResult.rdoColumns("Town").Value)
        Company.Country.SQLToVB(MyResult.rdoColumns("Country").Value)
        Company.TelephonNumber.SQLToVB(MyResult.rdoColumns("TelephonNumber").Value)
        Company.FaxNumber.SQLToVB(MyResult.rdoColumns("FaxNumber").Value)
        Company.Mail.SQLToVB(MyResult.rdoColumns("Mail").Value)
        Company.ContactName.SQLToVB(MyResult.rdoColumns("ContactName").Value)
        Company.ExternRef.SQLToVB(MyResult.rdoColumns("ExternRef").Value)
        Company.ActivityCode.SQLToVB(MyResult.rdoColumns("ActivityCode").Value)
        Company.LegalStatus.SQLToVB(MyResult.rdoColumns("LegalStatus").Value)
        Company.Capital.SQLToVB(MyResult.rdoColumns("Capital").Value)
        Company.Comment.SQLToVB(MyResult.rdoColumns("Comment").Value)
        ' Logo is assigned only when the column is not DBNull. For a null column, Company.Logo
        ' keeps whatever it held before the call.
        If Not IsDBNull(MyResult.rdoColumns("Logo").Value) Then
            Company.Logo = MyResult.rdoColumns("Logo").Value
        End If
        Company.Valid.SQLToVB(MyResult.rdoColumns("Valid").Value, MDB.BaseType)
        ' Autorisation and CashDeskLimit are assigned straight from the column value rather than
        ' through a GB wrapper, as are CDKOrderLimit, B2BOrderBy and MailServerPort below.
        Company.Autorisation = MyResult.rdoColumns("Autorisation").Value
        Company.CashDeskLimit = MyResult.rdoColumns("CashDeskLimit").Value
        Company.InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
        Company.UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
        Company.ActCalendar_CompanyCode.SQLToVB(MyResult.rdoColumns("ActCalendar_CompanyCode").Value)
        Company.ActCalendar_Code.SQLToVB(MyResult.rdoColumns("ActCalendar_Code").Value)
        Company.ActCalendar_Type.SQLToVB(MyResult.rdoColumns("ActCalendar_Type").Value)
        Company.WeaCalendar_CompanyCode.SQLToVB(MyResult.rdoColumns("WeaCalendar_CompanyCode").Value)
        Company.WeaCalendar_Code.SQLToVB(MyResult.rdoColumns("WeaCalendar_Code").Value)
        Company.WeaCalendar_Type.SQLToVB(MyResult.rdoColumns("WeaCalendar_Type").Value)
        Company.DayCalendar_CompanyCode.SQLToVB(MyResult.rdoColumns("DayCalendar_CompanyCode").Value)
        Company.DayCalendar_Code.SQLToVB(MyResult.rdoColumns("DayCalendar_Code").Value)
        Company.DayCalendar_Type.SQLToVB(MyResult.rdoColumns("DayCalendar_Type").Value)
        Company.DuplicateSupport_Code.SQLToVB(MyResult.rdoColumns("DuplicateSupport_Code").Value)
        Company.DuplicateSupport_CompanyCode.SQLToVB(MyResult.rdoColumns("DuplicateSupport_CompanyCode").Value)
        Company.ReceiptSupport_Code.SQLToVB(MyResult.rdoColumns("ReceiptSupport_Code").Value)
        Company.ReceiptSupport_CompanyCode.SQLToVB(MyResult.rdoColumns("ReceiptSupport_CompanyCode").Value)
        Company.CDuplicateSupport_CompanyCode.SQLToVB(MyResult.rdoColumns("CDuplicateSupport_CompanyCode").Value)
        Company.CDuplicateSupport_Code.SQLToVB(MyResult.rdoColumns("CDuplicateSupport_Code").Value)
        Company.PriceGroup_Code.SQLToVB(MyResult.rdoColumns("PriceGroup_Code").Value)
        Company.PriceGroup_CompanyCode.SQLToVB(MyResult.rdoColumns("PriceGroup_CompanyCode").Value)
        Company.TaxID.SQLToVB(MyResult.rdoColumns("TaxID").Value)
        Company.WithDongle.SQLToVB(MyResult.rdoColumns("WithDongle").Value, MDB.BaseType)
        Company.CDKOrderLimit = MyResult.rdoColumns("CDKOrderLimit").Value
        Company.UseTax.SQLToVB(MyResult.rdoColumns("UseTax").Value, MDB.BaseType)
        Company.B2BOrderBy = MyResult.rdoColumns("B2BOrderBy").Value
        Company.AutomaticMoreInfoCancel.SQLToVB(MyResult.rdoColumns("AutomaticMoreInfoCancel").Value, MDB.BaseType)
        Company.SecondCurrency_CompanyCode.SQLToVB(MyResult.rdoColumns("SecondCurrency_CompanyCode"))
        Company.SecondCurrency_Code.SQLToVB(MyResult.rdoColumns("SecondCurrency_Code"))
        Company.FreeBookSaleDiscount_CompanyCode.SQLToVB(MyResult.rdoColumns("FreeBookSaleDiscount_CompanyCode").Value)
        Company.FreeBookSaleDiscount_Code.SQLToVB(MyResult.rdoColumns("FreeBookSaleDiscount_Code").Value)
        Company.FreeBookInfo1_CompanyCode.SQLToVB(MyResult.rdoColumns("FreeBookInfo1_CompanyCode").Value)
        Company.FreeBookInfo1_Code.SQLToVB(MyResult.rdoColumns("FreeBookInfo1_Code").Value)
        Company.FreeBookInfo2_CompanyCode.SQLToVB(MyResult.rdoColumns("FreeBookInfo2_CompanyCode").Value)
        Company.FreeBookInfo2_Code.SQLToVB(MyResult.rdoColumns("FreeBookInfo2_Code").Value)
        Company.TermBookInfo_CompanyCode.SQLToVB(MyResult.rdoColumns("TermBookInfo_CompanyCode").Value)
        Company.TermBookInfo_Code.SQLToVB(MyResult.rdoColumns("TermBookInfo_Code").Value)
        Company.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        Company.MailServerName.SQLToVB(MyResult.rdoColumns("MailServerName").Value)
        Company.MailServerPort = MyResult.rdoColumns("MailServerPort").Value
        Company.MailServerLogin.SQLToVB(MyResult.rdoColumns("MailServerLogin").Value)
        Company.MailServerPwd.SQLToVB(MyResult.rdoColumns("MailServerPwd").Value)
        Company.MailSSL.SQLToVB(MyResult.rdoColumns("MailSSL").Value, MDB.BaseType)
        Company.AddReportInfo_CompanyCode.SQLToVB(MyResult.rdoColumns("AddReportInfo_CompanyCode").Value)
        Company.AddReportInfo_Code.SQLToVB(MyResult.rdoColumns("AddReportInfo_Code").Value)
        ' The FTP settings are plain values on GCompany. They are converted by the shared
        ' ConvertFromSQL functions of GBBoolean and GBString and then assigned, instead of being
        ' parsed into a wrapper.
        Company.FtpEnabled = GBBoolean.ConvertFromSQL(MyResult.rdoColumns("FtpEnabled").Value)
        Company.FtpHost = GBString.ConvertFromSQL(MyResult.rdoColumns("FtpHost").Value)
        Company.FtpUser = GBString.ConvertFromSQL(MyResult.rdoColumns("FtpUser").Value)
        Company.FtpPassword = GBString.ConvertFromSQL(MyResult.rdoColumns("FtpPassword").Value)
    End Sub

    ''' <summary>
    ''' Inserts a Company row from every field of the GCompany, stamping InsertDate and UpdateDate
    ''' with the same current time, then writes the logo separately. With GCommit True the insert
    ''' and the logo write share one transaction, and EndTransaction receives False if either fails.
    ''' The company code is recorded in GDI.Error.Info on failure.
    ''' </summary>
    Public Function AddNewCompany(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String
        Dim bOK As Boolean
        Dim str As GBasic.GBDate = New GBasic.GBDate

        bOK = True
        str.Value = Now

        ' The column order here must match the VALUES order below, position by position. In both
        ' lists the calendar columns run CompanyCode, Type, Code, which differs from the order the
        ' SELECT queries use.
        MySQL = " INSERT INTO Company (Code,Name,Address1,Address2,Address3,PostCode,Town,Country,"
        MySQL = MySQL & "TelephonNumber,FaxNumber,Mail,ContactName,ExternRef,ActivityCode,LegalStatus,"
        MySQL = MySQL & "Capital,Comment,Valid,Autorisation,CashDeskLimit,InsertDate,UpdateDate,"
        MySQL = MySQL & "ActCalendar_CompanyCode,ActCalendar_Type,ActCalendar_Code,WeaCalendar_CompanyCode,"
        MySQL = MySQL & "WeaCalendar_Type,WeaCalendar_Code,DayCalendar_CompanyCode,DayCalendar_Type,"
        MySQL = MySQL & "DayCalendar_Code,DuplicateSupport_CompanyCode,DuplicateSupport_Code,"
        MySQL = MySQL & "ReceiptSupport_CompanyCode,ReceiptSupport_Code,CDuplicateSupport_CompanyCode,"
        MySQL = MySQL & "CDuplicateSupport_Code,PriceGroup_CompanyCode,PriceGroup_Code,TaxID, WithDongle,CDKOrderLimit,UseTax,B2BOrderBy,"
        MySQL = MySQL & "AutomaticMoreInfoCancel,SecondCurrency_CompanyCode,SecondCurrency_Code,FreeBookSaleDiscount_CompanyCode,"
        MySQL = MySQL & "FreeBookSaleDiscount_Code,FreeBookInfo1_CompanyCode,FreeBookInfo1_Code,FreeBookInfo2_CompanyCode,"
        MySQL = MySQL & "FreeBookInfo2_Code,TermBookInfo_CompanyCode,TermBookInfo_Code,ExternalRef,MailServerName,MailServerPort"
        MySQL = MySQL & ",MailServerLogin,MailServerPwd,MailSSL,AddReportInfo_CompanyCode,AddReportInfo_Code,FtpEnabled,FtpHost,FtpUser,FtpPassword)"
        MySQL = MySQL & " VALUES (" & Company.Code.VBtoSQL
        MySQL = MySQL & "," & Company.Name.VBtoSQL
        MySQL = MySQL & "," & Company.Address1.VBtoSQL
        MySQL = MySQL & "," & Company.Address2.VBtoSQL
        MySQL = MySQL & "," & Company.Address3.VBtoSQL
        MySQL = MySQL & "," & Company.PostCode.VBtoSQL
        MySQL = MySQL & "," & Company.Town.VBtoSQL
        MySQL = MySQL & "," & Company.Country.VBtoSQL
        MySQL = MySQL & "," & Company.TelephonNumber.VBtoSQL
        MySQL = MySQL & "," & Company.FaxNumber.VBtoSQL
        MySQL = MySQL & "," & Company.Mail.VBtoSQL
        MySQL = MySQL & "," & Company.ContactName.VBtoSQL
        MySQL = MySQL & "," & Company.ExternRef.VBtoSQL
        MySQL = MySQL & "," & Company.ActivityCode.VBtoSQL
        MySQL = MySQL & "," & Company.LegalStatus.VBtoSQL
        MySQL = MySQL & "," & Company.Capital.VBtoSQL
        MySQL = MySQL & "," & Company.Comment.VBtoSQL
        MySQL = MySQL & "," & Company.Valid.VBtoSQL(MDB.BaseType)
        ' Numeric fields are concatenated without VBtoSQL, so their string form goes straight into
        ' the statement.
        MySQL = MySQL & "," & Company.Autorisation
        MySQL = MySQL & "," & Company.CashDeskLimit
        ' Both date columns use the one timestamp taken at the start, so a new row has equal
        ' InsertDate and UpdateDate.
        MySQL = MySQL & "," & str.DateTimeVBtoSQL(MDB.BaseType)
        MySQL = MySQL & "," & str.DateTimeVBtoSQL(MDB.BaseType)
        MySQL = MySQL & "," & Company.ActCalendar_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.ActCalendar_Type.VBtoSQL
        MySQL = MySQL & "," & Company.ActCalendar_Code.VBtoSQL
        MySQL = MySQL & "," & Company.WeaCalendar_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.WeaCalendar_Type.VBtoSQL
        MySQL = MySQL & "," & Company.WeaCalendar_Code.VBtoSQL
        MySQL = MySQL & "," & Company.DayCalendar_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.DayCalendar_Type.VBtoSQL
        MySQL = MySQL & "," & Company.DayCalendar_Code.VBtoSQL
        MySQL = MySQL & "," & Company.DuplicateSupport_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.DuplicateSupport_Code.VBtoSQL
        MySQL = MySQL & "," & Company.ReceiptSupport_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.ReceiptSupport_Code.VBtoSQL
        MySQL = MySQL & "," & Company.CDuplicateSupport_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.CDuplicateSupport_Code.VBtoSQL
        MySQL = MySQL & "," & Company.PriceGroup_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.PriceGroup_Code.VBtoSQL
        MySQL = MySQL & "," & Company.TaxID.VBtoSQL
        MySQL = MySQL & "," & Company.WithDongle.VBtoSQL(MDB.BaseType)
        MySQL = MySQL & "," & Company.CDKOrderLimit
        MySQL = MySQL & "," & Company.UseTax.VBtoSQL(MDB.BaseType)
        MySQL = MySQL & "," & Company.B2BOrderBy
        MySQL = MySQL & "," & Company.AutomaticMoreInfoCancel.VBtoSQL(MDB.BaseType)
        MySQL = MySQL & "," & Company.SecondCurrency_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.SecondCurrency_Code.VBtoSQL
        MySQL = MySQL & "," & Company.FreeBookSaleDiscount_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.FreeBookSaleDiscount_Code.VBtoSQL
        MySQL = MySQL & "," & Company.FreeBookInfo1_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.FreeBookInfo1_Code.VBtoSQL
        MySQL = MySQL & "," & Company.FreeBookInfo2_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.FreeBookInfo2_Code.VBtoSQL
        MySQL = MySQL & "," & Company.TermBookInfo_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.TermBookInfo_Code.VBtoSQL
        MySQL = MySQL & "," & Company.ExternalRef.VBtoSQL
        MySQL = MySQL & "," & Company.MailServerName.VBtoSQL
        MySQL = MySQL & "," & Company.MailServerPort
        MySQL = MySQL & "," & Company.MailServerLogin.VBtoSQL
        MySQL = MySQL & "," & Company.MailServerPwd.VBtoSQL
        MySQL = MySQL & "," & Company.MailSSL.VBtoSQL(MDB.BaseType)
        MySQL = MySQL & "," & Company.AddReportInfo_CompanyCode.VBtoSQL
        MySQL = MySQL & "," & Company.AddReportInfo_Code.VBtoSQL
        MySQL = MySQL & "," & GBBoolean.VBtoSQL(Company.FtpEnabled, MDB.BaseType)
        MySQL = MySQL & "," & GBString.VBtoSQL(Company.FtpHost)
        MySQL = MySQL & "," & GBString.VBtoSQL(Company.FtpUser)
        MySQL = MySQL & "," & GBString.VBtoSQL(Company.FtpPassword)
        MySQL = MySQL & ")"

        If GCommit Then bOK = MDB.BeginTransaction

        If bOK Then bOK = MDB.ExecuteQuery(MySQL)

        ' Logo is not part of the INSERT. It is written afterwards with UpdateBlob against the row
        ' just inserted, and only when the object holds one. UpdateBlob receives the table,
        ' column, WHERE text and data.
        If bOK And Not (Company.Logo Is Nothing) Then
            MySQL = " WHERE Code" & Company.Code.VBtoSQLEgal
            bOK = MDB.UpdateBlob("Company", "Logo", MySQL, Company.Logo)
        End If

        If GCommit Then MDB.EndTransaction(bOK)

        If Not bOK Then
            GDI.Error.Class = "GMCompany"
            GDI.Error.Method = "AddNewCompany"
            GDI.Error.Info = Company.Code.Value
        End If

        Return (bOK)

    End Function


    ''' <summary>
    ''' Rewrites every column of the row identified by Company.Code except Code and InsertDate, and
    ''' sets UpdateDate to now. Logo is written separately and only when present, so a company whose
    ''' Logo is Nothing leaves the stored logo as it was.
    ''' </summary>
    Public Function UpdateCompany(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String
        Dim bOK As Boolean
        Dim str As GBasic.GBDate = New GBasic.GBDate

        bOK = True
        str.Value = Now

        MySQL = "UPDATE Company SET Name=" & Company.Name.VBtoSQL
        MySQL = MySQL & ", Address1=" & Company.Address1.VBtoSQL
        MySQL = MySQL & " , Address2=" & Company.Address2.VBtoSQL
        MySQL = MySQL & " , Address3=" & Company.Address3.VBtoSQL
        MySQL = MySQL & " , PostCode=" & Company.PostCode.VBtoSQL
        MySQL = MySQL & " , Town=" & Company.Town.VBtoSQL
        MySQL = MySQL & " , Country=" & Company.Country.VBtoSQL
        MySQL = MySQL & " , TelephonNumber=" & Company.TelephonNumber.VBtoSQL
        MySQL = MySQL & " , FaxNumber=" & Company.FaxNumber.VBtoSQL
        MySQL = MySQL & " , Mail=" & Company.Mail.VBtoSQL
        MySQL = MySQL & " , ContactName=" & Company.ContactName.VBtoSQL
        MySQL = MySQL & " , ExternRef=" & Company.ExternRef.VBtoSQL
        MySQL = MySQL & " , ActivityCode=" & Company.ActivityCode.VBtoSQL
        MySQL = MySQL & " , LegalStatus=" & Company.LegalStatus.VBtoSQL
        MySQL = MySQL & " , Capital=" & Company.Capital.VBtoSQL
        MySQL = MySQL & " , Comment=" & Company.Comment.VBtoSQL
        MySQL = MySQL & " , Valid=" & Company.Valid.VBtoSQL(MDB.BaseType)
        MySQL = MySQL & " , Autorisation=" & Company.Autorisation
        MySQL = MySQL & " , CashDeskLimit=" & Company.CashDeskLimit
        MySQL = MySQL & " , UpdateDate=" & str.DateTimeVBtoSQL(MDB.BaseType)
        MySQL = MySQL & " , ActCalendar_CompanyCode=" & Company.ActCalendar_CompanyCode.VBtoSQL
        MySQL = MySQL & " , ActCalendar_Code=" & Company.ActCalendar_Code.VBtoSQL
        MySQL = MySQL & " , ActCalendar_Type=" & Company.ActCalendar_Type.VBtoSQL
        MySQL = MySQL & " , WeaCalendar_CompanyCode=" & Company.WeaCalendar_CompanyCode.VBtoSQL
        MySQL = MySQL & " , WeaCalendar_Code=" & Company.WeaCalendar_Code.VBtoSQL
        MySQL = MySQL & " , WeaCalendar_Type=" & Company.WeaCalendar_Type.VBtoSQL
        MySQL = MySQL & " , DayCalendar_CompanyCode=" & Company.DayCalendar_CompanyCode.VBtoSQL
        MySQL = MySQL & " , DayCalendar_Code=" & Company.DayCalendar_Code.VBtoSQL
        MySQL = MySQL & " , DayCalendar_Type=" & Company.DayCalendar_Type.VBtoSQL
        MySQL = MySQL & " , DuplicateSupport_CompanyCode=" & Company.DuplicateSupport_CompanyCode.VBtoSQL
        MySQL = MySQL & " , DuplicateSupport_Code=" & Company.DuplicateSupport_Code.VBtoSQL
        MySQL = MySQL & " , ReceiptSupport_CompanyCode=" & Company.ReceiptSupport_CompanyCode.VBtoSQL
        MySQL = MySQL & " , ReceiptSupport_Code=" & Company.ReceiptSupport_Code.VBtoSQL
        MySQL = MySQL & " , CDuplicateSupport_CompanyCode=" & Company.CDuplicateSupport_CompanyCode.VBtoSQL
        MySQL = MySQL & " , CDuplicateSupport_Code=" & Company.CDuplicateSupport_Code.VBtoSQL
        MySQL = MySQL & " , PriceGroup_CompanyCode=" & Company.PriceGroup_CompanyCode.VBtoSQL
        MySQL = MySQL & " , PriceGroup_Code=" & Company.PriceGroup_Code.VBtoSQL
        MySQL = MySQL & " , TaxID=" & Company.TaxID.VBtoSQL
        MySQL = MySQL & " , WithDongle=" & Company.WithDongle.VBtoSQL(MDB.BaseType)
        MySQL = MySQL & " , CDKOrderLimit=" & Company.CDKOrderLimit
        MySQL = MySQL & " , UseTax=" & Company.UseTax.VBtoSQL(MDB.BaseType)
        MySQL = MySQL & " , B2BOrderBy=" & Company.B2BOrderBy
        MySQL = MySQL & " , AutomaticMoreInfoCancel=" & Company.AutomaticMoreInfoCancel.VBtoSQL(MDB.BaseType)
        MySQL = MySQL & " , SecondCurrency_CompanyCode=" & Company.SecondCurrency_CompanyCode.VBtoSQL
        MySQL = MySQL & " , SecondCurrency_Code=" & Company.SecondCurrency_Code.VBtoSQL
        MySQL = MySQL & " , FreeBookSaleDiscount_CompanyCode=" & Company.FreeBookSaleDiscount_CompanyCode.VBtoSQL
        MySQL = MySQL & " , FreeBookSaleDiscount_Code=" & Company.FreeBookSaleDiscount_Code.VBtoSQL
        MySQL = MySQL & " , FreeBookInfo1_CompanyCode=" & Company.FreeBookInfo1_CompanyCode.VBtoSQL
        MySQL = MySQL & " , FreeBookInfo1_Code=" & Company.FreeBookInfo1_Code.VBtoSQL
        MySQL = MySQL & " , FreeBookInfo2_CompanyCode=" & Company.FreeBookInfo2_CompanyCode.VBtoSQL
        MySQL = MySQL & " , FreeBookInfo2_Code=" & Company.FreeBookInfo2_Code.VBtoSQL
        MySQL = MySQL & " , TermBookInfo_CompanyCode=" & Company.TermBookInfo_CompanyCode.VBtoSQL
        MySQL = MySQL & " , TermBookInfo_Code=" & Company.TermBookInfo_Code.VBtoSQL
        MySQL = MySQL & ", ExternalRef=" & Company.ExternalRef.VBtoSQL
        MySQL = MySQL & ", MailServerName=" & Company.MailServerName.VBtoSQL
        MySQL = MySQL & ", MailServerPort=" & Company.MailServerPort
        MySQL = MySQL & ", MailServerLogin=" & Company.MailServerLogin.VBtoSQL
        MySQL = MySQL & ", MailServerPwd=" & Company.MailServerPwd.VBtoSQL
        MySQL = MySQL & ", MailSSL=" & Company.MailSSL.VBtoSQL(MDB.BaseType)
        MySQL = MySQL & ", AddReportInfo_CompanyCode=" & Company.AddReportInfo_CompanyCode.VBtoSQL
        MySQL = MySQL & ", AddReportInfo_Code=" & Company.AddReportInfo_Code.VBtoSQL
        MySQL = MySQL & ", FtpEnabled=" & GBBoolean.VBtoSQL(Company.FtpEnabled, MDB.BaseType)
        MySQL = MySQL & ", FtpHost=" & GBString.VBtoSQL(Company.FtpHost)
        MySQL = MySQL & ", FtpUser=" & GBString.VBtoSQL(Company.FtpUser)
        MySQL = MySQL & ", FtpPassword=" & GBString.VBtoSQL(Company.FtpPassword)
        ' Code appears only in the WHERE clause, so an update cannot rename a company. A code with
        ' no row matches nothing.
        MySQL = MySQL & " WHERE Code" & Company.Code.VBtoSQLEgal

        If GCommit Then bOK = MDB.BeginTransaction

        If bOK Then bOK = MDB.ExecuteQuery(MySQL)

        ' Reached only when the UPDATE succeeded, and runs inside the same transaction when
        ' GCommit is True.
        If bOK And Not (Company.Logo Is Nothing) Then
            MySQL = "WHERE Code" & Company.Code.VBtoSQLEgal
            bOK = MDB.UpdateBlob("Company", "Logo", MySQL, Company.Logo)
        End If

        If GCommit Then MDB.EndTransaction(bOK)

        If Not bOK Then
            GDI.Error.Class = "GMCompany"
            GDI.Error.Method = "UpdateCompany"
            GDI.Error.Info = Company.Code.Value
        End If

        Return (bOK)

    End Function

    ''' <summary>
    ''' Removes a company together with the data ValidateDeleteCompany does not check: its accounts,
    ''' its links in both directions, the default cashier with code AA, its service authorisations
    ''' and its reserved price group. The Company row is deleted last. Each step runs only after the
    ''' previous one succeeded, and the whole sequence shares one transaction when GCommit is True.
    ''' </summary>
    Public Function DeleteCompany(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim MySQL As String
        Dim CashierCode As GBasic.GBString = New GBasic.GBString
        Dim DefaultCashier As GCashier = New GCashier

        bOK = True

        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then
            ' DELETE ALL ACCOUNTS
            MySQL = " DELETE FROM Account "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(MySQL)
        End If

        ' DELETE LINKED COMPANIES
        If bOK Then
            MySQL = " DELETE FROM CompanyLink "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(MySQL)
        End If
        If bOK Then
            MySQL = " DELETE FROM CompanyLink "
            MySQL = MySQL & " WHERE SupplierCompany_Code" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(MySQL)
        End If

        If bOK Then
            CashierCode.Value = "AA"
            ' A missing AA cashier is not an error; its Delete is simply skipped. When found, it
            ' is deleted with False as its commit flag, following the nested-call convention.
            If GDI.FindCashier(Company.Code, CashierCode, DefaultCashier) Then bOK = DefaultCashier.Delete(False)
        End If

        If bOK Then
            ' DELETE ALL CDK AUTORISATIONS
            MySQL = " DELETE FROM CompanyService "
            MySQL = MySQL & " WHERE Company_Code" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(MySQL)
        End If
        If bOK Then
            MySQL = " DELETE FROM PriceGroup "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            ' Only the price group whose code matches GDI.ReservedPriceGroup is removed here.
            MySQL = MySQL & " AND Code" & GDI.ReservedPriceGroup.VBtoSQLEgal()
            bOK = MDB.ExecuteQuery(MySQL)
        End If
        If bOK Then
            MySQL = "DELETE FROM Company WHERE Code" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then MDB.EndTransaction(bOK)

        If Not bOK Then
            GDI.Error.Class = "GMCompany"
            GDI.Error.Method = "DeleteCompany"
            GDI.Error.Info = Company.Code.Value
        End If

        Return (bOK)
    End Function

    ''' <summary>
    ''' Decides whether a company may be deleted by probing, in turn: cashiers other than AA,
    ''' Support, Background, PrintingFormat, Advert, Calendar, Tax, ProductType, CustomerType, Unit,
    ''' MoreInfo, TGroup, InfoList, ContractCustomer, non-reserved price groups, CashDesk and
    ''' CashDeskModel. The first table holding a row for the company sets error 4 with the code as
    ''' info and returns False, and the remaining checks are skipped. A company holding only cashier
    ''' AA and the reserved price group passes.
    ''' </summary>
    Public Function ValidateDeleteCompany(ByVal Company As GCompany) As Boolean
        Dim MySQL As String
        Dim bOK As Boolean
        Dim nbr As Integer
        Dim MyResult As GMDBResultSet = Nothing

        MySQL = " SELECT * "
        MySQL = MySQL & " FROM Cashier "
        MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
        ' Cashier AA is excluded because DeleteCompany removes that cashier itself.
        MySQL = MySQL & " AND Code<>'AA'"
        bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
        ' Each probe needs only nbr, so the result set is closed at once. CloseResult also sets
        ' MyResult to Nothing before the next query fills it again.
        CloseResult(MyResult)
        If bOK And nbr > 0 Then
            GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
            bOK = False
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM Support "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM Background "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM PrintingFormat "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM Advert "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM Calendar "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM Tax "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM ProductType "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM CustomerType "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM Unit "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If Not (MyResult Is Nothing) Then MyResult.Close()

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM MoreInfo "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM TGroup "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM InfoList "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM ContractCustomer "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM PriceGroup "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            ' The reserved price group is compared through VBtoSQLDiff rather than VBtoSQLEgal.
            ' DeleteCompany removes the reserved group itself.
            MySQL = MySQL & " AND Code" & GDI.ReservedPriceGroup.VBtoSQLDiff
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM CashDesk "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If bOK Then
            MySQL = " SELECT * "
            MySQL = MySQL & " FROM CashDeskModel "
            MySQL = MySQL & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQueryWithResult(MySQL, MyResult, nbr)
            CloseResult(MyResult)
            If bOK And nbr > 0 Then
                GDI.Error.Init(MMessage, MyDomain, 4, EErrorLevel.ELError, "GMCompany", "FindSaleAutorisation", Company.Code.Value, "", 0, "")
                bOK = False
            End If
        End If

        If Not (MyResult Is Nothing) Then MyResult.Close()

        Return (bOK)

    End Function

    ''' <summary>
    ''' Closes the result set if there is one and clears the caller's variable through ByRef, so a
    ''' second call on the same variable does nothing.
    ''' </summary>
    Private Sub CloseResult(ByRef rs As GMDBResultSet)
        If Not (rs Is Nothing) Then rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Wraps GAccount.AddNew in this class's transaction convention. The account's own call
    ''' receives False, and the transaction opened here when GCommit is True decides the outcome.
    ''' </summary>
    Public Function AddNewAccount(ByVal Company As GCompany, ByVal Account As GAccount, ByVal GCommit As Boolean) As Boolean

        Dim bOK As Boolean

        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then
            bOK = Account.AddNew(False)
        End If
        If GCommit Then MDB.EndTransaction(bOK)

        Return (bOK)

    End Function

    ''' <summary>
    ''' Same convention as AddNewAccount, around GAccount.Delete.
    ''' </summary>
    Public Function DeleteAccount(ByVal Company As GCompany, ByVal Account As GAccount, ByVal GCommit As Boolean) As Boolean

        Dim bOK As Boolean

        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then
            bOK = Account.Delete(False)
        End If
        If GCommit Then MDB.EndTransaction(bOK)

        Return (bOK)

    End Function

    ''' <summary>
    ''' Adds one Receipt row linking the company to a printing format identified by both its
    ''' CompanyCode and Code. A failure here leaves GDI.Error untouched.
    ''' </summary>
    Public Function LinkReceiptPrintingFormat(ByVal Company As GCompany, ByVal PrintingFormat As GPrintingFormat, ByVal GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim MySQL As String

        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction

        If bOK Then
            MySQL = "INSERT INTO Receipt (Company_Code,PrintingFormat_CompanyCode,PrintingFormat_Code)"
            MySQL = MySQL & " VALUES (" & Company.Code.VBtoSQL
            MySQL = MySQL & "," & PrintingFormat.CompanyCode.VBtoSQL
            MySQL = MySQL & "," & PrintingFormat.Code.VBtoSQL
            MySQL = MySQL & ")"
            bOK = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(bOK)

        Return (bOK)

    End Function

    ''' <summary>
    ''' Like LinkReceiptPrintingFormat, but for the Duplicate table, which also stores the format
    ''' type. FormatType is concatenated as its underlying number. The same value must be used when
    ''' searching with FindDuplicatePrintingFormat or deleting with
    ''' DeleteAllLinkDuplicatePrintingFormat.
    ''' </summary>
    Public Function LinkDuplicatePrintingFormat(ByVal Company As GCompany, ByVal PrintingFormat As GPrintingFormat, ByVal FormatType As EPFType, ByVal GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim MySQL As String

        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction

        If bOK Then
            MySQL = "INSERT INTO Duplicate (Company_Code,PrintingFormat_CompanyCode,PrintingFormat_Code,PFType)"
            MySQL = MySQL & " VALUES (" & Company.Code.VBtoSQL
            MySQL = MySQL & "," & PrintingFormat.CompanyCode.VBtoSQL
            MySQL = MySQL & "," & PrintingFormat.Code.VBtoSQL
            MySQL = MySQL & "," & FormatType
            MySQL = MySQL & ")"
            bOK = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(bOK)

        Return (bOK)
    End Function

    ''' <summary>
    ''' Removes every receipt format link of the company in one statement, whatever printer type the
    ''' formats target.
    ''' </summary>
    Public Function DeleteAllLinkReceiptPrintingFormat(ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim MySQL As String

        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction

        If bOK Then
            MySQL = "DELETE FROM Receipt "
            MySQL = MySQL & " WHERE Company_Code" & Company.Code.VBtoSQLEgal
            bOK = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(bOK)

        Return (bOK)

    End Function

    ''' <summary>
    ''' Only duplicate links of the given format type are removed; links of other types remain.
    ''' </summary>
    Public Function DeleteAllLinkDuplicatePrintingFormat(ByVal Company As GCompany, ByVal FormatType As EPFType, ByVal GCommit As Boolean) As Boolean
        Dim bOK As Boolean
        Dim MySQL As String


        bOK = True
        If GCommit Then bOK = MDB.BeginTransaction

        If bOK Then
            MySQL = "DELETE FROM Duplicate "
            MySQL = MySQL & " WHERE Company_Code" & Company.Code.VBtoSQLEgal
            MySQL = MySQL & " AND PFType=" & FormatType
            bOK = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(bOK)

        Return (bOK)

    End Function

    ''' <summary>
    ''' Picks the duplicate printing format in three tries, stopping at the first success: a single
    ''' format linked for the exact printer type, then a single format for printer type 0, then the
    ''' first of any formats of this FormatType regardless of printer type. Example: with one format
    ''' for type 0 and none for the requested type, the first try finds 0 rows and the second
    ''' returns that format. Each failed try calls GDI.Error.Init before the next one runs.
    ''' </summary>
    Public Function FindDuplicatePrintingFormat(ByVal CompanyCode As GBasic.GBString, ByVal PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByVal FormatType As EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Dim bOK As Boolean

        ' Printing Format for a printerTypePrinting Format
        bOK = DuplicatePrintingFormat(CompanyCode, PrinterTypeCode, False, FormatType, PrintingFormat)
        If Not bOK Then
            ' Standard printing format
            bOK = DuplicatePrintingFormat(CompanyCode, 0, False, FormatType, PrintingFormat)
            If Not bOK Then
                ' First printing format
                bOK = DuplicatePrintingFormat(CompanyCode, 0, True, FormatType, PrintingFormat)
            End If
        End If

        Return (bOK)

    End Function

    ''' <summary>
    ''' Joins Duplicate to PrintingFormat on the format's company code and code, filtered by company
    ''' and format type. With First False, the printer type is added to the filter and exactly one
    ''' row is required, so two matches fail just as none do. With First True the filter is dropped
    ''' and any non-zero count succeeds, reading the first row returned; without an ORDER BY, the
    ''' database decides which row that is.
    ''' </summary>
    Private Function DuplicatePrintingFormat(ByVal CompanyCode As GBasic.GBString, ByVal PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByVal First As Boolean, ByVal FormatType As EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        ' Minimum ONE result
        Dim bOK As Boolean
        Dim MySQL As String
        Dim rs As GMDBResultSet = Nothing
        Dim nbr As Integer

        'Return TRUE if there is one case AND one only

        bOK = True

        MySQL = " SELECT P.CompanyCode,P.Code,P.Label,P.XDim,P.YDim,P.InsertDate,"
        MySQL = MySQL & "P.UpdateDate,P.PrinterType_Code"
        MySQL = MySQL & " FROM PrintingFormat P, Duplicate D"
        MySQL = MySQL & " WHERE D.Company_Code" & CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND D.PrintingFormat_CompanyCode=P.CompanyCode "
        MySQL = MySQL & " AND D.PrintingFormat_Code=P.Code "
        MySQL = MySQL & " AND D.PFType=" & FormatType
        If Not (First) Then
            ' PrinterTypeCode is an enum, so concatenation writes its number into the SQL.
            MySQL = MySQL & " and P.PrinterType_Code=" & PrinterTypeCode
        End If
        bOK = MDB.ExecuteQueryWithResult(MySQL, rs, nbr)

        If bOK Then
            ' Worked cases: First False with nbr 1 loads the row, while First False with nbr 0 or
            ' 2 fails. First True with nbr 0 fails, and First True with nbr 3 loads the current
            ' row.
            If (Not First And nbr <> 1) Or (First And nbr = 0) Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindDuplicatePrintingFormat, EErrorLevel.ELError, "GMTicket", "FindPrintingFormat", PrinterTypeCode, "", 0, "")
                bOK = False
            Else
                PrintingFormat.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
                PrintingFormat.Code.SQLToVB(rs.rdoColumns("Code").Value)
                PrintingFormat.Label.SQLToVB(rs.rdoColumns("Label").Value)
                PrintingFormat.XDim = rs.rdoColumns("XDim").Value
                PrintingFormat.YDim = rs.rdoColumns("YDim").Value
                PrintingFormat.InsertDate.SQLToVB(rs.rdoColumns("InsertDate").Value)
                PrintingFormat.UpdateDate.SQLToVB(rs.rdoColumns("UpdateDate").Value)
                PrintingFormat.PrinterType_Code = rs.rdoColumns("PrinterType_Code").Value
            End If
        End If

        If Not rs Is Nothing Then rs.Close()

        Return (bOK)
    End Function

    ''' <summary>
    ''' Same three-step fallback as FindDuplicatePrintingFormat, over the Receipt links, which have
    ''' no format type: requested printer type, then printer type 0, then the first receipt format
    ''' of the company.
    ''' </summary>
    Public Function FindReceiptPrintingFormat(ByVal CompanyCode As GBasic.GBString, ByVal PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Dim bOK As Boolean

        bOK = ReceiptPrintingFormat(CompanyCode, PrinterTypeCode, False, PrintingFormat)
        If Not bOK Then
            bOK = ReceiptPrintingFormat(CompanyCode, 0, False, PrintingFormat)
            If Not bOK Then
                bOK = ReceiptPrintingFormat(CompanyCode, 0, True, PrintingFormat)
            End If
        End If

        Return (bOK)
    End Function

    ''' <summary>
    ''' Mirror of DuplicatePrintingFormat for the Receipt table, without the format type filter. The
    ''' same count rules apply, and the two column lists must change together.
    ''' </summary>
    Private Function ReceiptPrintingFormat(ByVal CompanyCode As GBasic.GBString, ByVal PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByVal First As Boolean, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Dim bOK As Boolean
        Dim MySQL As String
        Dim rs As GMDBResultSet = Nothing
        Dim nbr As Integer

        'Return TRUE if there is one case AND one only

        bOK = True

        MySQL = " SELECT P.CompanyCode,P.Code,P.Label,P.XDim,P.YDim,P.InsertDate,"
        MySQL = MySQL & "P.UpdateDate,P.PrinterType_Code"
        MySQL = MySQL & " FROM PrintingFormat P, Receipt R"
        MySQL = MySQL & " WHERE R.Company_Code" & CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND R.PrintingFormat_CompanyCode=P.CompanyCode "
        MySQL = MySQL & " AND R.PrintingFormat_Code=P.Code "
        If Not (First) Then
            MySQL = MySQL & " and P.PrinterType_Code=" & PrinterTypeCode
        End If
        bOK = MDB.ExecuteQueryWithResult(MySQL, rs, nbr)

        If bOK Then
            If (Not First And nbr <> 1) Or (First And nbr = 0) Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindReceiptPrintingFormat, EErrorLevel.ELError, "GMTicket", "FindPrintingFormat", PrinterTypeCode, "", 0, "")
                bOK = False
            Else
                PrintingFormat.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
                PrintingFormat.Code.SQLToVB(rs.rdoColumns("Code").Value)
                PrintingFormat.Label.SQLToVB(rs.rdoColumns("Label").Value)
                PrintingFormat.XDim = rs.rdoColumns("XDim").Value
                PrintingFormat.YDim = rs.rdoColumns("YDim").Value
                PrintingFormat.InsertDate.SQLToVB(rs.rdoColumns("InsertDate").Value)
                PrintingFormat.UpdateDate.SQLToVB(rs.rdoColumns("UpdateDate").Value)
                PrintingFormat.PrinterType_Code = rs.rdoColumns("PrinterType_Code").Value
            End If
        End If

        If Not rs Is Nothing Then rs.Close()

        Return (bOK)
    End Function

    ''' <summary>
    ''' Removes every AccountCompany row for the company. There is no transaction handling and no
    ''' GDI.Error detail: the statement runs in whatever transaction the caller holds, and its
    ''' Boolean result is returned as is.
    ''' </summary>
    Public Function DeleteAllIbanLink(ByVal pCompanyCode As GBasic.GBString) As Boolean
        Dim MySQL As String

        MySQL = "DELETE FROM AccountCompany WHERE CompanyCode" & pCompanyCode.VBtoSQLEgal
        Return (MDB.ExecuteQuery(MySQL))
    End Function

    ''' <summary>
    ''' Inserts one AccountCompany row linking the company to an account identified by its code and
    ''' owning company code. Like DeleteAllIbanLink, it leaves transactions to the caller.
    ''' </summary>
    Public Function AddAnIban(ByVal pCompanyCode As GBasic.GBString, ByVal pAccountCode As GBasic.GBString, ByVal pAccountCompanyCode As GBasic.GBString) As Boolean
        Dim MySQL As String

        MySQL = "INSERT INTO AccountCompany (CompanyCode, Account_Code, Account_CompanyCode) VALUES "
        MySQL = MySQL & "(" & pCompanyCode.VBtoSQL & ","
        MySQL = MySQL & pAccountCode.VBtoSQL & ","
        MySQL = MySQL & pAccountCompanyCode.VBtoSQL & ")"

        Return (MDB.ExecuteQuery(MySQL))

    End Function

    ''' <summary>
    ''' Inserts a CompanyLink row from LinkComp, storing the two flags through VBtoSQL with
    ''' MDB.BaseType. On failure the class and method names are taken by reflection, so
    ''' GDI.Error.Method reads AddNewCompanyLink and follows any rename of the method.
    ''' </summary>
    Public Function AddNewCompanyLink(ByVal LinkComp As GCompanyLink, ByVal GCommit As Boolean) As Boolean


        Dim bOK As Boolean = True
        Dim cmd As String

        cmd = " INSERT INTO CompanyLink (CompanyCode, SupplierCompany_Code,  UseConfigData, UseExploitationData)"
        cmd = cmd & " VALUES (" & LinkComp.CompanyCode.VBtoSQL
        cmd = cmd & "," & LinkComp.SupplierCompany_Code.VBtoSQL
        cmd = cmd & "," & LinkComp.UseConfigData.VBtoSQL(MDB.BaseType)
        cmd = cmd & "," & LinkComp.UseExploitationData.VBtoSQL(MDB.BaseType)
        cmd = cmd & ")"

        If GCommit Then bOK = MDB.BeginTransaction

        If bOK Then

            bOK = MDB.ExecuteQuery(cmd)

        End If

        If GCommit Then
            MDB.EndTransaction(bOK)
        End If

        If bOK = False Then
            GDI.Error.Class = Me.GetType.Name
            GDI.Error.Method = MethodBase.GetCurrentMethod.Name
            GDI.Error.Info = LinkComp.CompanyCode.Value
        End If

        Return (bOK)


    End Function

    ''' <summary>
    ''' Changes only the two flags of an existing link. The CompanyCode and SupplierCompany_Code
    ''' pair is the key and cannot be changed here, and a pair with no row updates nothing.
    ''' </summary>
    Public Function UpdateCompanyLink(ByVal LinkComp As GCompanyLink, ByVal p_GCommit As Boolean) As Boolean
        Dim mySQL As String
        Dim bOK As Boolean = True

        mySQL = " UPDATE CompanyLink SET "
        mySQL = mySQL & " UseConfigData=" & LinkComp.UseConfigData.VBtoSQL(MDB.BaseType)
        mySQL = mySQL & ", UseExploitationData=" & LinkComp.UseExploitationData.VBtoSQL(MDB.BaseType)
        mySQL = mySQL & " WHERE CompanyCode" & LinkComp.CompanyCode.VBtoSQLEgal
        mySQL = mySQL & " AND SupplierCompany_Code" & LinkComp.SupplierCompany_Code.VBtoSQLEgal

        If p_GCommit Then bOK = MDB.BeginTransaction

        If bOK Then bOK = MDB.ExecuteQuery(mySQL)

        If p_GCommit Then MDB.EndTransaction(bOK)


        If bOK = False Then
            GDI.Error.Class = Me.GetType.Name
            GDI.Error.Method = MethodBase.GetCurrentMethod.Name
            GDI.Error.Info = LinkComp.CompanyCode.Value
        End If

        Return (bOK)
    End Function


    ''' <summary>
    ''' Removes one link identified by both codes. The company's other links stay, as does the
    ''' reverse link where the roles are swapped.
    ''' </summary>
    Public Function DeleteCompanyLink(ByVal LinkComp As GCompanyLink, ByVal p_GCommit As Boolean) As Boolean
        Dim mySQL As String
        Dim bOK As Boolean = True

        mySQL = "DELETE FROM CompanyLink "
        mySQL = mySQL & " WHERE CompanyCode" & LinkComp.CompanyCode.VBtoSQLEgal
        mySQL = mySQL & " AND SupplierCompany_Code" & LinkComp.SupplierCompany_Code.VBtoSQLEgal

        If p_GCommit Then bOK = MDB.BeginTransaction

        If bOK Then bOK = MDB.ExecuteQuery(mySQL)

        If p_GCommit Then MDB.EndTransaction(bOK)

        If bOK = False Then
            GDI.Error.Class = Me.GetType.Name
            GDI.Error.Method = MethodBase.GetCurrentMethod.Name
            GDI.Error.Info = LinkComp.CompanyCode.Value
        End If

        Return (bOK)
    End Function

    ''' <summary>
    ''' Removes only the links where the company is the owner; links naming it as supplier remain.
    ''' DeleteAll and DeleteCompany, by contrast, clear both directions.
    ''' </summary>
    Public Function DeleteAllCompanyLink(ByVal CompanyCode As GBasic.GBString, ByVal p_GCommit As Boolean) As Boolean
        Dim mySQL As String
        Dim bOK As Boolean = True

        mySQL = "DELETE FROM CompanyLink "
        mySQL = mySQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        If p_GCommit Then bOK = MDB.BeginTransaction

        If bOK Then bOK = MDB.ExecuteQuery(mySQL)

        If p_GCommit Then MDB.EndTransaction(bOK)

        If bOK = False Then
            GDI.Error.Class = Me.GetType.Name
            GDI.Error.Method = MethodBase.GetCurrentMethod.Name
            GDI.Error.Info = CompanyCode.Value
        End If

        Return (bOK)
    End Function


    ''' <summary>
    ''' Loads the link from O_companyCode to D_companyCode into LinkComp.
    ''' ExecuteQueryWithResultNoNbr returns no row count, and the columns are read as soon as it
    ''' reports success, so behaviour on a missing link follows from that call.
    ''' </summary>
    Public Function FindCompanyLink(ByVal O_companyCode As GBasic.GBString, ByVal D_companyCode As GBasic.GBString, ByRef LinkComp As GCompanyLink) As Boolean
        Dim mySQL As String
        Dim rs As GMDBResultSet = Nothing

        mySQL = "SELECT CompanyCode, SupplierCompany_Code,  UseConfigData, UseExploitationData"
        mySQL = mySQL & " FROM CompanyLink "
        mySQL = mySQL & " WHERE CompanyCode" & O_companyCode.VBtoSQLEgal
        mySQL = mySQL & " AND SupplierCompany_Code" & D_companyCode.VBtoSQLEgal

        Dim bOK As Boolean = MDB.ExecuteQueryWithResultNoNbr(mySQL, rs)
        If bOK Then
            LinkComp.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
            LinkComp.SupplierCompany_Code.SQLToVB(rs.rdoColumns("SupplierCompany_Code").Value)
            LinkComp.UseConfigData.SQLToVB(rs.rdoColumns("UseConfigData").Value, MDB.BaseType)
            LinkComp.UseExploitationData.SQLToVB(rs.rdoColumns("UseExploitationData").Value, MDB.BaseType)
        End If

        If Not IsNothing(rs) Then rs.Close()

        Return (bOK)
    End Function

    ''' <summary>
    ''' Collects the supplier codes linked from O_companyCode. Each flag argument is optional:
    ''' Nothing leaves that flag unfiltered, and a value keeps only rows whose flag equals it.
    ''' Example: UseConfigData True with UseExploitationData Nothing returns suppliers whose
    ''' UseConfigData is set, whatever UseExploitationData holds.
    ''' </summary>
    Public Function FindAllCompanyLink(ByVal O_companyCode As GBasic.GBString, ByVal UseConfigData As GBasic.GBBoolean, ByVal UseExploitationData As GBasic.GBBoolean, ByRef LinkComps As GCollectionGCompanyCode) As Boolean
        Dim mySQL As String
        Dim rs As GMDBResultSet = Nothing
        Dim bOK As Boolean = True
        mySQL = "SELECT  SupplierCompany_Code"
        mySQL = mySQL & " FROM CompanyLink "
        mySQL = mySQL & " WHERE CompanyCode" & O_companyCode.VBtoSQLEgal
        If Not IsNothing(UseExploitationData) Then
            mySQL = mySQL & " AND UseExploitationData=" & UseExploitationData.VBtoSQL(MDB.BaseType)
        End If
        If Not IsNothing(UseConfigData) Then
            mySQL = mySQL & " AND UseConfigData=" & UseConfigData.VBtoSQL(MDB.BaseType)
        End If

        bOK = MDB.ExecuteQueryWithResultNoNbr(mySQL, rs)
        If bOK Then
            ' LinkComps is replaced with a new collection only after a successful query; on
            ' failure the caller's reference stays as it was.
            LinkComps = New GCollectionGCompanyCode
            Dim id As GBasic.GBString
            While Not rs.EOF
                id = New GBasic.GBString
                id.SQLToVB(rs.rdoColumns("SupplierCompany_Code").Value)
                LinkComps.Add(id, Nothing, Nothing, Nothing)
                rs.MoveNext()
            End While
        End If

        If Not IsNothing(rs) Then rs.Close()

        Return (bOK)
    End Function
    ''' <summary>
    ''' Clears the second-currency reference on every company that points at the given currency,
    ''' across all companies rather than one. Both reference columns are set to NULL in the same
    ''' statement, so no half reference is left. On failure, GDI.Error.Info is set to an empty
    ''' string.
    ''' </summary>
    Public Function UnlinkAllFromCurrency(ByVal Currency As GCurrency, ByVal GCommit As Boolean) As Boolean
        Dim MySQL As String
        Dim bOK As Boolean

        bOK = True


        bOK = True
        MySQL = "UPDATE Company SET SecondCurrency_CompanyCode=NULL, SecondCurrency_Code= NULL"
        MySQL = MySQL & " WHERE SecondCurrency_CompanyCode" & Currency.CompanyCode.VBtoSQLEgal
        MySQL = MySQL & " AND SecondCurrency_Code" & Currency.Code.VBtoSQLEgal

        If GCommit Then bOK = MDB.BeginTransaction
        If bOK Then bOK = MDB.ExecuteQuery(MySQL)
        If GCommit Then MDB.EndTransaction(bOK)

        If Not bOK Then
            GDI.Error.Class = Me.GetType.Name
            GDI.Error.Method = MethodBase.GetCurrentMethod.Name
            GDI.Error.Info = ""
        End If

        Return (bOK)

    End Function

#End Region

End Class
