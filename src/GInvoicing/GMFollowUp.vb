''' <summary>
''' Stores, per company, contract customer and invoice type, the last invoice date in
''' ContractCustomerFollowUp, and a separate last invoice date per linked group in CCFollowUpGroup.
''' Each method builds its SQL by concatenating values converted by the GBasic types, then runs it
''' through the shared MDB database object. Write methods run inside their own transaction only when
''' GCommit is True; otherwise they rely on whatever transaction the caller holds. Failures are
''' reported through the shared GII.Error_Renamed object as well as the Boolean return. The two Find
''' methods accept exactly one matching row and treat any other count as an error.
''' </summary>
<System.Runtime.InteropServices.ProgId("GMFollowUp_NET.GMFollowUp")> _
Public Class GMFollowUp

    Private Enum Error_Renamed
        EFindCCFollowUp = 0
    End Enum

    ''' <summary>
    ''' Inserts one follow-up row built from CCFollowup and returns True on success. With GCommit
    ''' False no transaction is opened or ended here, so the insert joins the caller's transaction.
    ''' </summary>
    Function AddNewCCFollowup(ByRef CCFollowup As GCCFollowUp, ByRef GCommit As Boolean) As Boolean

        Dim SQLQuery As String
        Dim Result As Boolean


        '   Insert CC Follow Up

        Result = True


        SQLQuery = "INSERT INTO ContractCustomerFollowUp (CompanyCode,ContractCustomer_CompanyCode,ContractCustomer_Code,IType,LastInvoiceDate)"
        ' VBtoSQL yields each code as a ready SQL literal. IType is appended as its numeric value,
        ' and the date literal format depends on MDB.BaseType, so the same code serves each
        ' supported database kind.
        SQLQuery = SQLQuery & " VALUES (" & CCFollowup.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & CCFollowup.ContractCustomerCompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & CCFollowup.ContractCustomerCode.VBtoSQL
        SQLQuery = SQLQuery & "," & CCFollowup.IType
        SQLQuery = SQLQuery & "," & CCFollowup.LastInvoiceDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ")"


        ' If BeginTransaction fails, the query is skipped and Result stays False.
        If GCommit Then Result = MDB.BeginTransaction

        If Result Then Result = MDB.ExecuteQuery(SQLQuery)

        ' EndTransaction is still called when the transaction could not begin, and it receives the
        ' overall outcome in Result.
        If GCommit Then MDB.EndTransaction(Result)

        ' Only the context fields are set here; any other error details are left as the database
        ' layer filled them.
        If Not Result Then
            GII.Error_Renamed.Class = "GMCCFollowUp"
            GII.Error_Renamed.Method = "AddNewCCFollowUp"
            GII.Error_Renamed.Info = CCFollowup.CompanyCode.Value & " " & CCFollowup.ContractCustomerCode.Value
        End If

        AddNewCCFollowup = Result

    End Function


    ''' <summary>
    ''' Changes only LastInvoiceDate; the four key columns select the row. The transaction and error
    ''' handling work as in AddNewCCFollowup.
    ''' </summary>
    Function UpdateCCFollowup(ByRef CCFollowup As GCCFollowUp, ByRef GCommit As Boolean) As Boolean

        Dim SQLQuery As String

        Dim Result As Boolean
        Result = True


        SQLQuery = "UPDATE ContractCustomerFollowUp SET LastInvoiceDate = " & CCFollowup.LastInvoiceDate.DateTimeVBtoSQL(MDB.BaseType)


        ' The SQL has no operator before the value, so VBtoSQLEgal must supply the comparison as
        ' well as the literal. IType uses a plain "=" because it is a number.
        SQLQuery = SQLQuery & " WHERE CompanyCode " & CCFollowup.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND ContractCustomer_CompanyCode " & CCFollowup.ContractCustomerCompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND ContractCustomer_Code " & CCFollowup.ContractCustomerCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND IType=" & CCFollowup.IType

        If GCommit Then Result = MDB.BeginTransaction

        If Result Then Result = MDB.ExecuteQuery(SQLQuery)

        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMFollowUp"
            GII.Error_Renamed.Method = "UpdateCCFollowup"
            GII.Error_Renamed.Info = CCFollowup.CompanyCode.Value & " " & CCFollowup.ContractCustomerCompanyCode.Value & " " & CCFollowup.ContractCustomerCode.Value
        End If

        UpdateCCFollowup = Result

    End Function


    ''' <summary>
    ''' Loads the follow-up row for the given key into CCFollowup. It returns True only when exactly
    ''' one row matches. For example, RowNumber 0 (no row yet) or 2 both initialise an error and
    ''' return False, leaving CCFollowup untouched.
    ''' </summary>
    Function FindCCFollowup(ByRef CompanyCode As GBasic.GBString, ByRef CCCompanyCode As GBasic.GBString, ByRef CCCode As GBasic.GBString, ByRef InvType As EInvoiceType, ByRef CCFollowup As GCCFollowUp) As Boolean

        Dim SQLQuery As String
        Dim RScustomer As GBasic.GMDBResultSet
        Dim Result As Boolean
        Dim RowNumber As Integer


        Result = True
        RScustomer = Nothing

        SQLQuery = "SELECT CompanyCode,ContractCustomer_CompanyCode,ContractCustomer_Code,IType,LastInvoiceDate "
        SQLQuery = SQLQuery & " FROM ContractCustomerFollowUp "
        SQLQuery = SQLQuery & " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND ContractCustomer_CompanyCode " & CCCompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND ContractCustomer_Code " & CCCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND IType=" & InvType

        ' ExecuteQueryWithResult fills both the result set and RowNumber, which the row-count
        ' check below depends on.
        Result = MDB.ExecuteQueryWithResult(SQLQuery, RScustomer, RowNumber)

        If Result Then
            If RowNumber <> 1 Then
                ' A missing or duplicate row is logged as an error-level batch-session message,
                ' with the company code and customer code as context.
                GII.Error_Renamed.Init(MMessage, GBasic.GDeclaration.ESession.EBatchSession, _
                                    0, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicketCCFollowup", "FindCCFollowup", CompanyCode.Value & " " & CCCode.Value, "", 0, "")
                Result = False
            Else
                ' SQLToVB converts each database value back into the matching GBasic field.
                CCFollowup.CompanyCode.SQLToVB(RScustomer.rdoColumns("CompanyCode").Value)
                CCFollowup.ContractCustomerCompanyCode.SQLToVB(RScustomer.rdoColumns("ContractCustomer_CompanyCode").Value)
                CCFollowup.ContractCustomerCode.SQLToVB(RScustomer.rdoColumns("ContractCustomer_Code").Value)
                CCFollowup.LastInvoiceDate.SQLToVB(RScustomer.rdoColumns("LastInvoiceDate").Value)
                ' IType is assigned straight from the column, so the stored number must be a valid
                ' EInvoiceType value.
                CCFollowup.IType = RScustomer.rdoColumns("IType").Value
            End If
        End If

        ' The result set is closed on both the found and not-found paths before the result is
        ' returned.
        RScustomer.Close()
        FindCCFollowup = Result

    End Function


    ''' <summary>
    ''' Reads the last invoice date stored for one follow-up and one group into LDate. The key joins
    ''' the follow-up's four fields with the group's company code, type and code. As in
    ''' FindCCFollowup, zero or several matching rows give False and leave LDate unchanged.
    ''' </summary>
    Function FindLastInvoiceDate(ByRef CCFollowup As GCCFollowUp, ByRef group As GData.GGroup, ByRef LDate As GBasic.GBDate) As Boolean

        Dim SQLQuery As String
        Dim RScustomer As GBasic.GMDBResultSet
        Dim Result As Boolean
        Dim RowNumber As Integer


        Result = True
        RScustomer = Nothing

        SQLQuery = "SELECT LastInvoiceDate FROM CCFollowUpGroup"
        SQLQuery = SQLQuery & " WHERE CCFollowUp_CompanyCode " & CCFollowup.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CCFollowUp_CCCompanyCode " & CCFollowup.ContractCustomerCompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CCFollowUp_CCCode " & CCFollowup.ContractCustomerCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CCFollowUp_IType = " & CCFollowup.IType
        SQLQuery = SQLQuery & " AND Group_CompanyCode " & group.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Group_Type " & group.GroupType_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Group_Code " & group.Code.VBtoSQLEgal
        Result = MDB.ExecuteQueryWithResult(SQLQuery, RScustomer, RowNumber)

        If Result Then
            If RowNumber <> 1 Then
                GII.Error_Renamed.Init(MMessage, GBasic.GDeclaration.ESession.EBatchSession, _
                                    0, GBasic.GDeclaration.EErrorLevel.ELError, "GMCCFollowup", "FindLastInvoiceDate", " ", "", 0, "")
                Result = False
            Else
                LDate.SQLToVB(RScustomer.rdoColumns("LastInvoiceDate").Value)
            End If
        End If

        RScustomer.Close()
        FindLastInvoiceDate = Result

    End Function

    ''' <summary>
    ''' Inserts the link row between a follow-up and a group, starting it with LDate. Seven key
    ''' columns come from CCFollowup and group, so inserting the same pair twice depends on the
    ''' table's own constraints.
    ''' </summary>
    Function LinkGroup(ByRef CCFollowup As GCCFollowUp, ByRef group As GData.GGroup, ByRef LDate As GBasic.GBDate, ByRef GCommit As Boolean) As Boolean

        Dim SQLQuery As String

        Dim Result As Boolean
        Result = True


        SQLQuery = "INSERT INTO CCFollowUpGroup (CCFollowUp_CompanyCode,CCFollowUp_CCCompanyCode,CCFollowUp_CCCode,CCFollowUp_IType,Group_CompanyCode,Group_Type,Group_Code,LastInvoiceDate)"
        SQLQuery = SQLQuery & " VALUES (" & CCFollowup.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & CCFollowup.ContractCustomerCompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & CCFollowup.ContractCustomerCode.VBtoSQL
        SQLQuery = SQLQuery & "," & CCFollowup.IType
        SQLQuery = SQLQuery & "," & group.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & group.GroupType_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & group.Code.VBtoSQL
        ' LDate is written with the same MDB.BaseType date format used for the follow-up row.
        SQLQuery = SQLQuery & "," & LDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ")"


        If GCommit Then Result = MDB.BeginTransaction

        If Result Then Result = MDB.ExecuteQuery(SQLQuery)

        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMCCFollowUp"
            GII.Error_Renamed.Method = "LinkGroup"
            GII.Error_Renamed.Info = CCFollowup.CompanyCode.Value & " " & CCFollowup.ContractCustomerCode.Value
        End If

        LinkGroup = Result

    End Function


    ''' <summary>
    ''' Sets the group-specific LastInvoiceDate to LDate for the row matching all seven key columns.
    ''' This leaves the follow-up row's own date in ContractCustomerFollowUp unchanged, so callers
    ''' that track both must update each.
    ''' </summary>
    Function UpdateLinkGroup(ByRef CCFollowup As GCCFollowUp, ByRef group As GData.GGroup, ByRef LDate As GBasic.GBDate, ByRef GCommit As Boolean) As Boolean

        Dim SQLQuery As String

        Dim Result As Boolean
        Result = True


        ' The key conditions below must match those used in FindLastInvoiceDate and UnLinkGroup so
        ' the same row is addressed.
        SQLQuery = "UPDATE CCFollowUpGroup SET LastInvoiceDate = " & LDate.DateTimeVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & " WHERE CCFollowUp_CompanyCode " & CCFollowup.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CCFollowUp_CCCompanyCode " & CCFollowup.ContractCustomerCompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CCFollowUp_CCCode " & CCFollowup.ContractCustomerCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CCFollowUp_IType =" & CCFollowup.IType
        SQLQuery = SQLQuery & " AND Group_CompanyCode " & group.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Group_Type " & group.GroupType_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Group_Code " & group.Code.VBtoSQLEgal

        If GCommit Then Result = MDB.BeginTransaction

        If Result Then Result = MDB.ExecuteQuery(SQLQuery)

        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMFollowUp"
            GII.Error_Renamed.Method = "UpdateLinkGroup"
            GII.Error_Renamed.Info = CCFollowup.CompanyCode.Value & " " & CCFollowup.ContractCustomerCompanyCode.Value & " " & CCFollowup.ContractCustomerCode.Value
        End If

        UpdateLinkGroup = Result

    End Function


    ''' <summary>
    ''' Deletes the follow-up row for the four-part key. Only ContractCustomerFollowUp is touched;
    ''' any CCFollowUpGroup rows for the same follow-up are removed only through UnLinkGroup.
    ''' </summary>
    Function Delete(ByRef CCFollowup As GCCFollowUp, ByRef GCommit As Boolean) As Boolean

        Dim SQLQuery As String
        Dim Result As Boolean

        Result = True

        Result = True


        ' Every key column is part of the condition, so at most the rows for this exact company,
        ' customer and invoice type are removed.
        SQLQuery = "DELETE FROM ContractCustomerFollowUp WHERE CompanyCode " & CCFollowup.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND ContractCustomer_CompanyCode " & CCFollowup.ContractCustomerCompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND ContractCustomer_Code " & CCFollowup.ContractCustomerCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND IType=" & CCFollowup.IType

        If GCommit Then Result = MDB.BeginTransaction

        If Result Then Result = MDB.ExecuteQuery(SQLQuery)

        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMFollowUp"
            ' The method name recorded for errors is "DeleteCCFollowup", not Delete, so error
            ' searches must use that text.
            GII.Error_Renamed.Method = "DeleteCCFollowup"
            GII.Error_Renamed.Info = CCFollowup.CompanyCode.Value & " " & CCFollowup.ContractCustomerCompanyCode.Value & " " & CCFollowup.ContractCustomerCode.Value
        End If

        Delete = Result

    End Function

    ''' <summary>
    ''' Deletes the single link row between this follow-up and this group, matched on all seven key
    ''' columns. The follow-up row itself and its links to other groups remain.
    ''' </summary>
    Function UnLinkGroup(ByRef CCFollowup As GCCFollowUp, ByRef group As GData.GGroup, ByRef GCommit As Boolean) As Boolean

        Dim SQLQuery As String
        Dim Result As Boolean

        Result = True

        Result = True


        SQLQuery = "DELETE FROM CCFollowUpGroup WHERE CCFollowUp_CompanyCode " & CCFollowup.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CCFollowUp_CCCompanyCode " & CCFollowup.ContractCustomerCompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CCFollowUp_CCCode " & CCFollowup.ContractCustomerCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CCFollowUp_IType = " & CCFollowup.IType
        SQLQuery = SQLQuery & " AND Group_CompanyCode " & group.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Group_Type " & group.GroupType_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Group_Code " & group.Code.VBtoSQLEgal

        If GCommit Then Result = MDB.BeginTransaction

        If Result Then Result = MDB.ExecuteQuery(SQLQuery)

        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMFollowUp"
            ' Errors from this method are recorded under the name "DeleteLinkGroup".
            GII.Error_Renamed.Method = "DeleteLinkGroup"
            GII.Error_Renamed.Info = CCFollowup.CompanyCode.Value & " " & CCFollowup.ContractCustomerCompanyCode.Value & " " & CCFollowup.ContractCustomerCode.Value
        End If

        UnLinkGroup = Result

    End Function

End Class
