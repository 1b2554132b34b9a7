' Records and looks up links between ticket pricing parameters and supports, and loads ParamTicket
' rows into GParamTicket objects, as one part of the GMTicket class. Each method builds its SQL
' text by joining literals formatted by the GBString helpers, runs it through MDB and returns a
' Boolean success flag, except the external-reference lookup, which returns a collection. A row in
' PriceGroupTicketSupport is identified by the price group and ticket keys of a GParamTicket plus
' the support company, code and type, and both support lookups join it to Support on those same
' values. Both ParamTicket lookups select an identical column list and hand each row to
' InitParamTicket, which reads those columns by name.
Option Strict Off
Option Explicit On

Imports GBasic.GMErrors
Imports GBasic.GDeclaration

Partial Friend Class GMTicket

    '---------------------------------------------------------------
    'GMTicket.vb
    'This class contains all Database access to the Ticket table
    'It is partial class contained in two different file depending
    'on the concerned application
    '---------------------------------------------------------------


    Public Function LinkSupport(ByVal ParamTicket As GParamTicket, ByVal SupportType As ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        ' Inserts one PriceGroupTicketSupport row and reports whether it was written; GCommit
        ' decides whether the insert runs inside its own transaction.
        Dim mySQL As String
        Dim bTrans As Boolean
        ' Starts True so that when GCommit is False, and no transaction is opened here, the insert
        ' still runs.
        bTrans = True

        mySQL = " INSERT INTO PriceGroupTicketSupport "

        mySQL = mySQL & "(CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Support_CompanyCode,"
        ' The nine values must follow the same order as the nine column names above; text keys are
        ' formatted by VBtoSQL while the two numeric values are appended as they are.
        mySQL = mySQL & "Support_Code,TicketSupportType) VALUES (" & ParamTicket.CompanyCode.VBtoSQL
        mySQL = mySQL & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
        mySQL = mySQL & "," & ParamTicket.PriceGroup_Code.VBtoSQL
        mySQL = mySQL & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
        mySQL = mySQL & "," & ParamTicket.Ticket_Code.VBtoSQL
        ' Ticket_MinUnit is numeric, so it is concatenated without quoting.
        mySQL = mySQL & "," & ParamTicket.Ticket_MinUnit
        mySQL = mySQL & "," & SupportCompanyCode.VBtoSQL
        mySQL = mySQL & "," & SupportCode.VBtoSQL
        ' Joining an enum with & writes its numeric value, so TicketSupportType stores the number
        ' of the ETicketSupportType member.
        mySQL = mySQL & "," & SupportType
        mySQL = mySQL & ")"

        '-> Begin the transaction
        If GCommit Then bTrans = MDB.BeginTransaction()

        ' When BeginTransaction fails, the insert is skipped and bTrans stays False, which still
        ' reaches the error block below.
        If bTrans Then
            ' The query result replaces the flag, so a failed insert turns an open transaction's
            ' outcome to False.
            bTrans = MDB.ExecuteQuery(mySQL)
        End If

        ' Only a transaction opened by this call is ended here; with GCommit False, any
        ' surrounding transaction is left to the caller.
        If GCommit Then
            ' EndTransaction receives the success flag, so the outcome of the insert is passed to
            ' the transaction that wraps it.
            MDB.EndTransaction(bTrans)
        End If

        ' Only the Class, Method and Info fields of the shared error object are set, and only on
        ' failure, leaving any earlier values in place on success.
        If Not bTrans Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "LinkSupport"
            ' Str puts a leading space before non-negative numbers, so a MinUnit of 3 shows as "
            ' 3" in the info text.
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit) & " " & SupportCode.Value
        End If

        ' True only when the transaction, if one was requested, opened and the insert succeeded.
        LinkSupport = bTrans

    End Function

    ''' <summary>
    ''' Finds all supports with specified type linked with specified paramticket
    ''' </summary>

    Public Function FindAllSupports(ByVal ParamTicket As GParamTicket, ByVal SupportType As ETicketSupportType, ByRef Supports As List(Of GSupport)) As Boolean
        ' One GSupport is created ahead of the loop and a new one after each row is added, so
        ' every list entry is a separate object.
        Dim MyResult As GMDBResultSet = Nothing
        Dim MySupport As New GSupport
        Try
            Dim mySQL As String = "SELECT S.*"
            mySQL = mySQL & " FROM PriceGroupTicketSupport AS TS, Support AS S"
            ' VBtoSQLEgal is appended straight after the column name, so it supplies both the
            ' comparison and the literal.
            mySQL = mySQL & " WHERE TS.Ticket_CompanyCode " & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            mySQL = mySQL & " AND TS.PriceGroup_CompanyCode " & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            mySQL = mySQL & " AND TS.PriceGroup_Code " & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            mySQL = mySQL & " AND TS.Ticket_Code " & ParamTicket.Ticket_Code.VBtoSQLEgal
            mySQL = mySQL & " AND TS.Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit
            mySQL = mySQL & " AND TS.TicketSupportType=" & SupportType
            ' The join to Support uses the support company and code stored in the link row, so
            ' only links whose support still exists are returned.
            mySQL = mySQL & " AND S.CompanyCode = TS.Support_CompanyCode AND S.Code = TS.Support_Code"
            ' Results come back sorted by support code, then company, which sets the order in
            ' which they are appended to the list.
            mySQL = mySQL & " ORDER BY S.Code, S.CompanyCode"
            ' The variant used here returns no record count, so the loop relies on EOF alone.
            Dim FindAllFacturationSupports As Boolean = MDB.ExecuteQueryWithResultNoNbr(mySQL, MyResult)
            If FindAllFacturationSupports Then
                While Not MyResult.EOF
                    GMPrinting.InitSupport(MyResult, MySupport)
                    ' Rows are appended to the caller's list, which is not cleared first, so it
                    ' must already exist and earlier entries stay in front.
                    Supports.Add(MySupport)
                    MySupport = Nothing
                    MySupport = New GSupport
                    MyResult.MoveNext()
                End While
            End If
            ' Returns the query's success flag, so a successful query with no matching link still
            ' returns True with nothing added.
            Return FindAllFacturationSupports
        Finally
            ' The Finally block closes the result set on both the normal return and an exception
            ' thrown by InitSupport or the list.
            If MyResult IsNot Nothing Then MyResult.Close()
        End Try
    End Function
    ''' <summary>
    ''' Return a boolean telling if the passed in support is linked to the specified paramticket
    ''' </summary>
    Public Function FindLinkSupport(ByVal ParamTicket As GParamTicket, ByVal SupportType As ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString) As Boolean
        ' Checks for a single link by adding the support company and code to the same filter
        ' FindAllSupports uses, and reads only the count.
        Dim mySQL As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NumberOfRecords As Integer
        Try
            mySQL = "SELECT S.Code"
            mySQL = mySQL & " FROM PriceGroupTicketSupport AS TS, Support AS S"
            mySQL = mySQL & " WHERE TS.Ticket_CompanyCode " & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            mySQL = mySQL & " AND TS.PriceGroup_CompanyCode " & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            mySQL = mySQL & " AND TS.PriceGroup_Code " & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            mySQL = mySQL & " AND TS.Ticket_Code " & ParamTicket.Ticket_Code.VBtoSQLEgal
            mySQL = mySQL & " AND TS.Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit
            mySQL = mySQL & " AND TS.TicketSupportType=" & SupportType
            ' There is no space before the appended value here, so VBtoSQLEgal must supply the
            ' leading operator text itself.
            mySQL = mySQL & " AND TS.Support_CompanyCode" & SupportCompanyCode.VBtoSQLEgal
            mySQL = mySQL & " AND TS.Support_Code" & SupportCode.VBtoSQLEgal
            mySQL = mySQL & " AND S.CompanyCode = TS.Support_CompanyCode"
            mySQL = mySQL & " AND S.Code = TS.Support_Code"
            mySQL = mySQL & " ORDER BY S.Code, S.CompanyCode"
            ' The count filled in by this call is the only thing read; the result rows themselves
            ' are never read.
            Dim FindSupport As Boolean = MDB.ExecuteQueryWithResult(mySQL, MyResult, NumberOfRecords)
            If FindSupport Then
                ' A successful query with zero rows gives False, so the result means "linked" and
                ' not just "query ran".
                FindSupport = FindSupport AndAlso NumberOfRecords > 0
            End If
            Return FindSupport
        Finally
            If MyResult IsNot Nothing Then MyResult.Close()
        End Try
    End Function

    ''' <summary>
    ''' Loads the one ParamTicket row for a full key into the caller's GParamTicket; the object must
    ''' already exist because InitParamTicket writes into its members.
    ''' </summary>
    Public Function FindParamTicket(ByVal PGCompanyCode As GBasic.GBString, ByVal PriceGroupCode As GBasic.GBString, ByVal Ticket_CompanyCode As GBasic.GBString, ByVal TicketCode As GBasic.GBString, ByVal MinUnit As Short, ByRef ParamTicket As GParamTicket) As Boolean
        Dim mySQL As String
        Dim bTrans As Boolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim NumberOfRecords As Integer
        bTrans = True

        mySQL = " SELECT CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,ValidityDateType,Duration,"
        mySQL = mySQL & "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,"
        mySQL = mySQL & "Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,"
        mySQL = mySQL & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,SaleValidityRule,"
        mySQL = mySQL & "Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,CDuplicate,"
        mySQL = mySQL & "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        mySQL = mySQL & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        mySQL = mySQL & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
        mySQL = mySQL & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        mySQL = mySQL & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        mySQL = mySQL & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,TomorrowSaleAllowed,DepositRequired,"
        mySQL = mySQL & "EndValidityReference_CompanyCode,EndValidityReference_Code"
        mySQL = mySQL & " FROM ParamTicket"
        mySQL = mySQL & " WHERE PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal
        mySQL = mySQL & " AND PriceGroup_Code" & PriceGroupCode.VBtoSQLEgal
        mySQL = mySQL & " AND Ticket_CompanyCode" & Ticket_CompanyCode.VBtoSQLEgal
        mySQL = mySQL & " AND Ticket_Code" & TicketCode.VBtoSQLEgal
        ' MinUnit is a Short, concatenated unquoted like the other numeric keys.
        mySQL = mySQL & " AND Ticket_MinUnit=" & MinUnit
        ' The same column list as FindParamTicketByExternalRef is selected; any column read by
        ' InitParamTicket must appear in both lists.
        bTrans = MDB.ExecuteQueryWithResult(mySQL, MyResult, NumberOfRecords)
        If bTrans Then
            ' Zero rows and more than one row are both treated as failure, so a duplicated key
            ' does not silently pick one row.
            If NumberOfRecords <> GBasic.GDeclaration.EQueryNumberOfRecords.One Then
                ' The info text joins the key values with no separator, for example company,
                ' group, ticket and " 3" for MinUnit 3.
                GDI.Error.Init(MMessage, MyDomain, 7, EErrorLevel.ELError, "GMParamTicket", "FindParamTicket", PGCompanyCode.Value & PriceGroupCode.Value & TicketCode.Value & Str(MinUnit), "", 0, "")
                bTrans = False
            Else
                ' Only reached for exactly one row, so the current row is the match.
                InitParamTicket(MyResult, ParamTicket)
            End If
        End If
        ' Closed here and not in a Finally, so this line is skipped if InitParamTicket throws.
        If MyResult IsNot Nothing Then MyResult.Close()
        ' False on query failure or on any row count other than one; ParamTicket is filled only on
        ' True.
        FindParamTicket = bTrans
    End Function


    ''' <summary>
    ''' Returns every ParamTicket row whose ExternalRef matches, optionally narrowed to one price
    ''' group code.
    ''' </summary>
    Public Function FindParamTicketByExternalRef(ByVal ExternalRef As String, ByVal priceGroupCode As String) As GBasic.GGenericCollection(Of GParamTicket)
        Dim mySQL As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NumberOfRecords As Integer

        ' Stays Nothing when the query fails, which lets callers tell a failed query from an empty
        ' result.
        Dim ParamTickets As GBasic.GGenericCollection(Of GParamTicket) = Nothing

        mySQL = " SELECT CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,ValidityDateType,Duration,"
        mySQL = mySQL & "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,"
        mySQL = mySQL & "Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,"
        mySQL = mySQL & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,SaleValidityRule,"
        mySQL = mySQL & "Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,CDuplicate,"
        mySQL = mySQL & "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        mySQL = mySQL & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        mySQL = mySQL & "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
        mySQL = mySQL & "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        mySQL = mySQL & "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        mySQL = mySQL & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,TomorrowSaleAllowed,DepositRequired,"
        mySQL = mySQL & "EndValidityReference_CompanyCode,EndValidityReference_Code"
        mySQL = mySQL & " FROM ParamTicket"
        mySQL = mySQL & " WHERE ExternalRef" & GBasic.GBString.VBtoSQLEgal(ExternalRef)
        ' A null, empty or blank price group code leaves that filter out, so rows from every price
        ' group match.
        If Not String.IsNullOrWhiteSpace(priceGroupCode) Then
            mySQL = mySQL & " AND PriceGroup_Code" & GBasic.GBString.VBtoSQLEgal(priceGroupCode)
        End If

        Dim bTrans As Boolean = MDB.ExecuteQueryWithResult(mySQL, MyResult, NumberOfRecords)
        If bTrans Then
            ' The collection is created only after a successful query, so no matching rows give an
            ' empty collection rather than Nothing.
            ParamTickets = New GBasic.GGenericCollection(Of GParamTicket)
            While Not MyResult.EOF
                ' Declared inside the loop, so a new GParamTicket is created for each row.
                Dim paramTicket As New GParamTicket
                InitParamTicket(MyResult, paramTicket)
                ' Only the item is passed; the three other arguments are left as Nothing.
                ParamTickets.Add(paramTicket, Nothing, Nothing, Nothing)
                MyResult.MoveNext()
            End While
        End If

        If MyResult IsNot Nothing Then MyResult.Close()

        ' Callers must check for Nothing before iterating.
        Return ParamTickets
    End Function


    ''' <summary>
    ''' Copies the current row of the result set into the GParamTicket; it does not move the cursor,
    ''' so the caller controls which row is read.
    ''' </summary>
    Private Sub InitParamTicket(ByVal MyResult As GMDBResultSet, ByRef ParamTicket As GParamTicket)
        ' Most fields are GBasic wrapper objects filled in place by SQLToVB, so ParamTicket and
        ' its members must already be created.
        ParamTicket.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        ParamTicket.PriceGroup_CompanyCode.SQLToVB(MyResult.rdoColumns("PriceGroup_CompanyCode").Value)
        ParamTicket.PriceGroup_Code.SQLToVB(MyResult.rdoColumns("PriceGroup_Code").Value)
        ParamTicket.Ticket_CompanyCode.SQLToVB(MyResult.rdoColumns("Ticket_CompanyCode").Value)
        ParamTicket.Ticket_Code.SQLToVB(MyResult.rdoColumns("Ticket_Code").Value)
        ' Direct assignments like this rely on Option Strict Off to convert the column value
        ' implicitly, so these columns are expected to hold non-null values.
        ParamTicket.Ticket_MinUnit = MyResult.rdoColumns("Ticket_MinUnit").Value
        ParamTicket.ValidityDateType = MyResult.rdoColumns("ValidityDateType").Value
        ParamTicket.Duration.SQLToVB(MyResult.rdoColumns("Duration").Value)
        ParamTicket.DurationUnit = MyResult.rdoColumns("DurationUnit").Value
        ' Some fields also receive MDB.BaseType as a second argument to SQLToVB.
        ParamTicket.WithoutUsage.SQLToVB(MyResult.rdoColumns("WithoutUsage").Value, MDB.BaseType)
        ParamTicket.ValidityDate.SQLToVB(MyResult.rdoColumns("ValidityDate").Value)
        ParamTicket.EndSeason.SQLToVB(MyResult.rdoColumns("EndSeason").Value, MDB.BaseType)
        ParamTicket.Printable.SQLToVB(MyResult.rdoColumns("Printable").Value, MDB.BaseType)
        ParamTicket.OnePrinting.SQLToVB(MyResult.rdoColumns("OnePrinting").Value, MDB.BaseType)
        ParamTicket.Duplicate.SQLToVB(MyResult.rdoColumns("Duplicate").Value, MDB.BaseType)
        ParamTicket.PriceMode = MyResult.rdoColumns("PriceMode").Value
        ParamTicket.Tax_CompanyCode.SQLToVB(MyResult.rdoColumns("Tax_CompanyCode").Value)
        ParamTicket.TaxCode.SQLToVB(MyResult.rdoColumns("TaxCode").Value)
        ParamTicket.DefaultPrice.SQLToVB(MyResult.rdoColumns("DefaultPrice").Value, MDB.BaseType)
        ParamTicket.ProrataPrice.SQLToVB(MyResult.rdoColumns("ProrataPrice").Value, MDB.BaseType)
        ParamTicket.Discount.SQLToVB(MyResult.rdoColumns("Discount").Value, MDB.BaseType)
        ParamTicket.Valid.SQLToVB(MyResult.rdoColumns("Valid").Value, MDB.BaseType)
        ParamTicket.VariableSupport.SQLToVB(MyResult.rdoColumns("VariableSupport").Value, MDB.BaseType)
        ParamTicket.Calendar_CompanyCode.SQLToVB(MyResult.rdoColumns("Calendar_CompanyCode").Value)
        ParamTicket.Calendar_Code.SQLToVB(MyResult.rdoColumns("Calendar_Code").Value)
        ParamTicket.Calendar_Type.SQLToVB(MyResult.rdoColumns("Calendar_Type").Value)
        ParamTicket.SaleValidityRule = MyResult.rdoColumns("SaleValidityRule").Value
        ParamTicket.Support_CompanyCode.SQLToVB(MyResult.rdoColumns("Support_CompanyCode").Value)
        ParamTicket.Support_Code.SQLToVB(MyResult.rdoColumns("Support_Code").Value)
        ParamTicket.CRetraining.SQLToVB(MyResult.rdoColumns("CRetraining").Value, MDB.BaseType)
        ParamTicket.CRetrainingType = MyResult.rdoColumns("CRetrainingType").Value
        ParamTicket.CDuplicate.SQLToVB(MyResult.rdoColumns("CDuplicate").Value, MDB.BaseType)
        ParamTicket.CSupport_CompanyCode.SQLToVB(MyResult.rdoColumns("CSupport_CompanyCode").Value)
        ParamTicket.CSupport_Code.SQLToVB(MyResult.rdoColumns("CSupport_Code").Value)
        ParamTicket.CVariableSupport.SQLToVB(MyResult.rdoColumns("CVariableSupport").Value, MDB.BaseType)
        ParamTicket.RefundTicket_CompanyCode.SQLToVB(MyResult.rdoColumns("RefundTicket_CompanyCode").Value)
        ParamTicket.RefundTicket_Code.SQLToVB(MyResult.rdoColumns("RefundTicket_Code").Value)
        ParamTicket.RefundTicket_MinUnit.SQLToVB(MyResult.rdoColumns("RefundTicket_MinUnit").Value)
        ParamTicket.ReloadGroupTicket_CompanyCode.SQLToVB(MyResult.rdoColumns("ReloadGroupTicket_CompanyCode").Value)
        ParamTicket.ReloadGroupTicket_Code.SQLToVB(MyResult.rdoColumns("ReloadGroupTicket_Code").Value)
        ' PermissionType is the one plainly assigned column with a null check: a NULL in the
        ' database becomes 0.
        ParamTicket.PermissionType = IIf(IsDBNull(MyResult.rdoColumns("PermissionType").Value), 0, MyResult.rdoColumns("PermissionType").Value)
        ParamTicket.PermissionNumberOfUnits.SQLToVB(MyResult.rdoColumns("PermissionNumberOfUnits").Value)
        ParamTicket.DuplicatePrintingFormat_Code.SQLToVB(MyResult.rdoColumns("DuplicatePrintingFormat_Code").Value)
        ParamTicket.DuplicatePrintingFormat_CompanyCode.SQLToVB(MyResult.rdoColumns("DuplicatePrintingFormat_CompanyCode").Value)
        ParamTicket.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        ' These fields are converted with no BaseType argument, unlike the other flag-like fields
        ' above.
        ParamTicket.DepositAllowed.SQLToVB(MyResult.rdoColumns("DepositAllowed").Value)
        ParamTicket.B2CRequired.SQLToVB(MyResult.rdoColumns("B2CRequired").Value)
        ParamTicket.PaylaterContractOver_CompanyCode.SQLToVB(MyResult.rdoColumns("PaylaterContractOver_CompanyCode").Value)
        ParamTicket.PaylaterContractOver_Code.SQLToVB(MyResult.rdoColumns("PaylaterContractOver_Code").Value)
        ' Read without a null check, so a NULL here would fail the implicit conversion.
        ParamTicket.PaylaterContractOver_Type = MyResult.rdoColumns("PaylaterContractOver_Type").Value
        ParamTicket.PaylaterContractRefund_CompanyCode.SQLToVB(MyResult.rdoColumns("PaylaterContractRefund_CompanyCode").Value)
        ParamTicket.PaylaterContractRefund_Code.SQLToVB(MyResult.rdoColumns("PaylaterContractRefund_Code").Value)
        ParamTicket.PaylaterContractRefund_Type = MyResult.rdoColumns("PaylaterContractRefund_Type").Value
        ParamTicket.LinkedCancelable.SQLToVB(MyResult.rdoColumns("LinkedCancelable").Value)
        ParamTicket.TomorrowSaleAllowed.SQLToVB(MyResult.rdoColumns("TomorrowSaleAllowed").Value)
        ParamTicket.DepositRequired.SQLToVB(MyResult.rdoColumns("DepositRequired").Value)
        ParamTicket.EndValidityReference_CompanyCode.SQLToVB(MyResult.rdoColumns("EndValidityReference_CompanyCode").Value)
        ' Must be the last column listed in both SELECT texts; removing it from either query makes
        ' this lookup by name fail.
        ParamTicket.EndValidityReference_Code.SQLToVB(MyResult.rdoColumns("EndValidityReference_Code").Value)
    End Sub

End Class
