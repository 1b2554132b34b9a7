' Stores invoices and the tables that hang off them through the shared GGlobal.MDB object. Every
' statement is built as SQL text from the value wrappers' VBtoSQL and VBtoSQLEgal helpers, and
' every row is read back by column name. Each writer builds its statement, opens a transaction
' only when GCommit is True, runs the statement, ends the transaction with the result and fills
' the error context on failure, so a caller can chain several writers under one transaction by
' passing False. Single-row lookups treat any row count other than one as failure. The
' FindFirst/FindNext pairs keep a result set in a public field between calls. Header, detail,
' payment, information, voucher and ride rows are all tied together by the pair of company code
' and invoice code.
Imports GBasic
Imports GBasic.GDeclaration
Imports GData
Imports GData.GDeclaration
Imports GAccount


''' <summary>
''' Data access for invoices and their related tables. Every method that writes takes GCommit:
''' True opens a transaction and ends it with the method's result, and False runs inside a
''' transaction the caller already opened. Methods return True on success and fill
''' GII.Error_Renamed on failure.
''' </summary>
Public Class GMInvoice
    ''' <summary>
    ''' These result sets hold the open cursors of the FindFirst/FindNext pairs. Each pair owns
    ''' one of them, so only one walk of each kind can run at a time per instance.
    ''' </summary>
    Public resultInfoDetail As GMDBResultSet
    ''' <summary>
    ''' Holds the InvoiceDetail rows joined to their Invoice headers, opened by
    ''' FindFirstInvoiceDetailByCustomer and advanced by FindNextInvoiceDetailByCustomer until EOF
    ''' closes it.
    ''' </summary>
    Public resultInvoiceDetail As GMDBResultSet
    ''' <summary>
    ''' Holds the MoreCommission rows not yet adjusted, opened by FindFirstMoreCommission and
    ''' advanced by FindNextMoreCommission.
    ''' </summary>
    Public resultMoreComm As GMDBResultSet
    ''' <summary>
    ''' Holds the AdjAccount rows of one company and commission type, opened by FindFirstTicketByTax
    ''' and advanced by FindNextTicketByTax.
    ''' </summary>
    Public resultTaxTicket As GMDBResultSet
    ''' <summary>
    ''' Holds the grouped invoice-line totals, opened by FindFirstAdjBedContractbycustomer and
    ''' advanced by FindNextAdjBedContractbycustomer.
    ''' </summary>
    Public resultAdjBedContract As GMDBResultSet

    ''' <summary>
    ''' Each entry's numeric value is passed as the error number, so reordering or inserting
    ''' entries changes the numbers reported.
    ''' </summary>
    Private Enum Error_Renamed
        ''' <summary>
        ''' First member, so its value is 0. FindInvoice reports it when company and code match zero
        ''' rows or more than one.
        ''' </summary>
        EFindInvoice
        ''' <summary>
        ''' Value 1, reported by FindConfig when the company has no Config row or more than one.
        ''' </summary>
        EFindConfig
        ''' <summary>
        ''' Value 2, reported by FindControlInvoiceWithContractCustomer when the customer, group,
        ''' type and control-status filters do not narrow the rows to exactly one invoice.
        ''' </summary>
        EFindControlInvoiceWithContractCustomer
        ''' <summary>
        ''' Value 3, reported by FindInvoiceCode when the group has no counter row in GroupConfig or
        ''' has several.
        ''' </summary>
        EFindInvoiceCode
        ''' <summary>
        ''' Value 4, reported by FindAdjustmentOperation when company and InternalRef do not
        ''' identify exactly one operation.
        ''' </summary>
        EFindAdjustmentOperation
        ''' <summary>
        ''' Value 5, reported by FindAdjAccount when company, commission type and tax code match
        ''' zero or several accounts.
        ''' </summary>
        EFindAdjAccount
    End Enum

    ''' <summary>
    ''' Renames an invoice in four steps: insert a copy under NewCode, point the detail,
    ''' payment, information and voucher rows at NewCode, then delete the row under the old
    ''' code. The new header must exist before the child rows are moved, and the old header goes
    ''' last. With GCommit True every step shares one transaction; with False the caller's
    ''' transaction covers them.
    ''' </summary>
    Public Function ChangeInvoiceCode(ByRef Invoice As GInvoice, ByRef NewCode As GBString, ByRef GCommit As Boolean) As Boolean
        ' OldCode is a separate GBString. Copying .Value into it keeps the original code after
        ' Invoice.Code is overwritten, and that saved value drives every WHERE clause and the
        ' final delete.
        Dim OldCode As New GBString
        ' Declared at method level so that it can be passed to AddNewInvoice even when no group
        ' lookup runs.
        Dim group As GGroup
        Dim ResultOK As Boolean
        Dim SqlCmd As String
        group = Nothing
        ' ResultOK starts True, so with GCommit False the steps run straight away inside the
        ' caller's transaction.
        ResultOK = True
        If GCommit = True Then
            ' When BeginTransaction fails, every step below is skipped, and EndTransaction is
            ' still called with False at the end.
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If

        If ResultOK = True Then
            ' The Invoice object is changed in place. It carries NewCode while the copy is
            ' inserted and OldCode again once the old row is deleted, so after a successful
            ' call the caller's object still shows the old code.
            OldCode.Value = Invoice.Code.Value
            Invoice.Code.Value = NewCode.Value
            ' The group is looked up only for a grouped invoice, so that AddNewInvoice
            ' advances that group's counter. Otherwise group stays Nothing and the
            ' company-wide counter moves.
            If Invoice.Group_Code.Value <> "" Then
                group = New GGroup
                ' The group is looked up by the invoice's company, the group type code obtained
                ' for EGTCInvoice and the invoice's Group_Code. If the lookup fails, ResultOK
                ' turns False and nothing is inserted, moved or deleted.
                ResultOK = UpgradeSupport.GDataGDGlobal_definst.GD.FindGroup(Invoice.CompanyCode, UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(EGroupTypeCode.EGTCInvoice), Invoice.Group_Code, group)
            End If
            ' Passing False keeps AddNewInvoice inside this transaction. AddNewInvoice also
            ' resets the next number from NewCode; for example, NewCode "FA120" makes the
            ' counter "FA121".
            If ResultOK Then ResultOK = AddNewInvoice(Invoice, group, False)
        End If

        ' Each child update runs only while every earlier step has succeeded. The first failure
        ' therefore stops the chain, and the transaction is then ended with False (or the caller
        ' receives False).
        If ResultOK Then
            'update all children
            'invoice detail
            SqlCmd = "UPDATE InvoiceDetail SET Invoice_Code=" + NewCode.VBtoSQL
            ' VBtoSQLEgal supplies the comparison together with the value, which is why no "="
            ' is written before it.
            SqlCmd = SqlCmd + " WHERE CompanyCode" + Invoice.CompanyCode.VBtoSQLEgal
            ' Rows are matched on company as well as on the old code. A row of another company
            ' that happens to use the same code keeps its code.
            SqlCmd = SqlCmd + " AND Invoice_Code" + OldCode.VBtoSQLEgal
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If
        If ResultOK Then
            ' Payment lines move under the same company and old-code condition as the detail lines
            ' above, so after this step they point at the new header.
            SqlCmd = "UPDATE SalePaymentDetail SET Invoice_Code=" + NewCode.VBtoSQL
            SqlCmd = SqlCmd + " WHERE CompanyCode" + Invoice.CompanyCode.VBtoSQLEgal
            SqlCmd = SqlCmd + " AND Invoice_Code" + OldCode.VBtoSQLEgal
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If
        If ResultOK Then
            ' Information lines are the last unconditional child table. They move by the same
            ' company and old-code match.
            SqlCmd = "UPDATE InformationDetail SET Invoice_Code=" + NewCode.VBtoSQL
            SqlCmd = SqlCmd + " WHERE CompanyCode" + Invoice.CompanyCode.VBtoSQLEgal
            SqlCmd = SqlCmd + " AND Invoice_Code" + OldCode.VBtoSQLEgal
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If
        ' Voucher rows exist only for invoices with LimitVoucher set. DeleteInvoice and
        ' FindInvoice use the same condition.
        If ResultOK And Invoice.LimitVoucher.Value Then
            ' The LimitVoucher value checked is the one carried by the Invoice object passed in,
            ' so the caller's object decides whether voucher rows are moved.
            SqlCmd = "UPDATE InvoiceVoucher SET Invoice_Code=" + NewCode.VBtoSQL
            SqlCmd = SqlCmd + " WHERE CompanyCode" + Invoice.CompanyCode.VBtoSQLEgal
            SqlCmd = SqlCmd + " AND Invoice_Code" + OldCode.VBtoSQLEgal
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If

        If ResultOK Then
            ' The old code is restored so the delete hits the original row and not the copy
            ' just inserted.
            Invoice.Code.Value = OldCode.Value    'to delete the old invoice
            ' At this point the child rows already point at NewCode. The delete therefore acts on
            ' the old header under OldCode, and its result is combined with the earlier steps like
            ' any other step.
            ResultOK = Invoice.Delete(False)
        End If

        ' The transaction is ended with the combined result of every step above, so the rename
        ' succeeds or fails as a whole.
        If GCommit = True Then
            ' With GCommit False no transaction is ended here. The caller receives ResultOK and
            ' ends its own transaction with it.
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        ChangeInvoiceCode = ResultOK
    End Function

    ''' <summary>
    ''' Inserts the invoice header and then advances the next-invoice number. The group argument
    ''' chooses which counter moves: Nothing moves the company-wide counter in the config, and a
    ''' group moves that group's counter.
    ''' </summary>
    Public Function AddNewInvoice(ByRef Invoice As GInvoice, ByRef group As GGroup, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean
        ' NewValue carries the advanced counter text to either the company config or the group
        ' counter, whichever the group argument selects below.
        Dim NewValue As New GBString
        ' Because FalseValue is a GBBoolean, VBtoSQL can write False in the form that the current
        ' database type expects. The Report column below uses it.
        Dim FalseValue As New GBBoolean

        FalseValue.Value = False
        ResultOK = True
        ' Amounts are rounded on the object before the SQL is built, so the object and the
        ' stored row agree after the insert.
        Invoice.RoundAmount()
        ' The column list and the VALUES list are built in the same order. A new column must go at
        ' the same position in both, or values will land in the wrong columns.
        SqlCommand = "INSERT INTO Invoice (CompanyCode,Code,IType,Comment,ExternalRef,CreationDate,StartDate,"
        SqlCommand = SqlCommand + "EndDate,InvoiceDate,ValidationDate,PaymentDate,IrrecoverableDate,Status,Edit,"
        SqlCommand = SqlCommand + "Irrecoverable,CurrencyCode,SaveSaleAmount,DetailAmount,SalePayDetailAmount,"
        SqlCommand = SqlCommand + "TermPayDetailAmount,InvoiceAmount,TaxAmount,SaleAmount,AdjustmentAmount,InvoiceAmountTotal,"
        SqlCommand = SqlCommand + "PaymentAmountTotal,CreditAmount,CreditAmountRest,PaymentAmountRest,ContractDiscount,"
        SqlCommand = SqlCommand + "MoreInfo,InformationAmount,TaxInformationAmount,ExtraDiscount,EDComment,PartialPayment,"
        SqlCommand = SqlCommand + "PPComment,DetailPresentation,TotalsPresentation,Rollup,Group_CompanyCode,Group_Type,"
        SqlCommand = SqlCommand + "Group_Code,ContractCustomer_CompanyCode,ContractCustomer_Code,Report,PriceGroup,Adjustment"
        SqlCommand = SqlCommand + ",LimitVoucher, IDateMode, BAlreadySent"
        SqlCommand = SqlCommand + ")"
        SqlCommand = SqlCommand + " VALUES (" + Invoice.CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.Code.VBtoSQL
        ' Enum-typed fields such as IType, Status, DetailPresentation and IDateMode are written as
        ' their numeric values through CStr. Renumbering those enums changes what is stored.
        SqlCommand = SqlCommand + "," + CStr(Invoice.IType)
        SqlCommand = SqlCommand + "," + Invoice.Comment.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.ExternalRef.VBtoSQL
        ' CreationDate and the other plain dates go through DateVBtoSQL. StartDate and EndDate use
        ' DateTimeVBtoSQL and keep their time of day. Both forms take the database type so that
        ' the literal matches the database.
        SqlCommand = SqlCommand + "," + Invoice.CreationDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.StartDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.InvoiceDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.ValidationDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.PaymentDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.IrrecoverableDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + CStr(Invoice.Status)
        ' Flag fields such as Edit and Irrecoverable take the database type as well, so each one
        ' is written in that database's Boolean form.
        SqlCommand = SqlCommand + "," + Invoice.Edit.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.Irrecoverable.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.CurrencyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.SaveSaleAmount.VBtoSQL(GGlobal.MDB.BaseType)
        ' Amount fields take no database-type argument, unlike the flags and dates around them.
        SqlCommand = SqlCommand + "," + Invoice.DetailAmount.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.SalePayDetailAmount.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.TermPayDetailAmount.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.InvoiceAmount.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.TaxAmount.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.SaleAmount.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.AdjustmentAmount.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.InvoiceAmountTotal.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.PaymentAmountTotal.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.CreditAmount.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.CreditAmountRest.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.PaymentAmountRest.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.ContractDiscount.VBtoSQL()
        SqlCommand = SqlCommand + "," + Invoice.MoreInfo.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.InformationAmount.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.TaxInformationAmount.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.ExtraDiscount.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.EDComment.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.PartialPayment.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.PPComment.VBtoSQL
        SqlCommand = SqlCommand + "," + CStr(Invoice.DetailPresentation)
        SqlCommand = SqlCommand + "," + CStr(Invoice.TotalsPresentation)
        SqlCommand = SqlCommand + "," + CStr(Invoice.Rollup)
        SqlCommand = SqlCommand + "," + Invoice.Group_CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.Group_Type.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.Group_Code.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.ContractCustomer_CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + Invoice.ContractCustomer_Code.VBtoSQL
        ' The Report column is always written False on insert, and UpdateInvoice never sets
        ' it.
        SqlCommand = SqlCommand + "," + FalseValue.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.PriceGroup.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.Adjustment.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + Invoice.LimitVoucher.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + CStr(Invoice.IDateMode)
        ' The BAlreadySent column is filled from the IsAlreadySent property. The column name and
        ' the property name differ, and FindInvoice maps them back the same way.
        SqlCommand = SqlCommand + "," + Invoice.IsAlreadySent.VBtoSQL(MDB.BaseType)
        SqlCommand = SqlCommand + ")"

        ' The statement is fully built before any transaction opens, so no database work happens
        ' until BeginTransaction has succeeded.
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK = True Then
            ' A failed insert skips the counter step below, so the counter only moves after the
            ' header row is in place.
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        If ResultOK = True Then
            ' The next code keeps the first two characters and reads the rest as a number plus
            ' one. "FA0099" gives "FA100" and "FA0041" gives "FA42", so leading zeros in the
            ' numeric part are dropped. The counter is set from this invoice's own code, not
            ' from the counter's current value, so adding an invoice with a lower code moves
            ' the counter down. A non-numeric tail makes the method return False, and by then
            ' the insert has already run.
            ResultOK = IsNumeric(Mid(Invoice.Code.Value, 3))
        End If
        If ResultOK = True Then
            ' The tail after the two-character prefix is read with CDbl and printed back with
            ' CStr, with no fixed width. For example, "FA120" gives 120 + 1 and then "FA121".
            NewValue.Value = Left(Invoice.Code.Value, 2) & CStr(CDbl(Mid(Invoice.Code.Value, 3)) + 1)
            ' A group object chooses the group counter even for an invoice whose Group_Code is
            ' empty. The caller decides which counter moves by what it passes.
            If group Is Nothing Then
                ' The shared GII.IConfig object is changed in memory before Update writes it. It
                ' therefore already holds the new counter text even when the update fails.
                GII.IConfig.IInvoiceCode.Value = NewValue.Value
                ResultOK = GII.IConfig.Update(False)
            Else
                ' The group counter is rewritten with the same False flag, following the GCommit
                ' rule, so it stays inside the transaction covering the insert.
                ResultOK = GII.IConfig.UpdateInvoiceCode(group, NewValue, False)
            End If

        End If
        If GCommit = True Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        ' The error fields are filled only on failure, with the class, the method and "company
        ' code" as context. Nothing is cleared on success.
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "AddNewInvoice"
            ' Info records the code the invoice carries at the moment of failure. When the call
            ' comes from ChangeInvoiceCode, that is the new code.
            GII.Error_Renamed.Info = Invoice.CompanyCode.Value & " " & Invoice.Code.Value
        End If
        AddNewInvoice = ResultOK
    End Function

    ''' <summary>
    ''' Rewrites every stored field of the invoice except its key (CompanyCode, Code),
    ''' CreationDate and Report. Changing the code goes through ChangeInvoiceCode instead.
    ''' </summary>
    Public Function UpdateInvoice(ByRef Invoice As GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim ResultOK As Boolean
        Dim SqlCommand As String

        ResultOK = True
        ' RoundAmount changes the caller's object. After the call, the object's amounts show the
        ' rounded values that were written.
        Invoice.RoundAmount()
        ' Comment opens the SET list, and every later column brings its own leading comma. A new
        ' column can go anywhere after this line as long as it does the same.
        SqlCommand = " UPDATE Invoice SET Comment = " + Invoice.Comment.VBtoSQL
        SqlCommand = SqlCommand + ", ExternalRef=" + Invoice.ExternalRef.VBtoSQL
        ' IType and Status are written as their enum numbers, the same way AddNewInvoice writes
        ' them.
        SqlCommand = SqlCommand + ", IType=" + CStr(Invoice.IType)
        SqlCommand = SqlCommand + ", StartDate=" + Invoice.StartDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", EndDate=" + Invoice.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", InvoiceDate=" + Invoice.InvoiceDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", ValidationDate=" + Invoice.ValidationDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", PaymentDate=" + Invoice.PaymentDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", IrrecoverableDate=" + Invoice.IrrecoverableDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", Status=" + CStr(Invoice.Status)
        SqlCommand = SqlCommand + ", Edit=" + Invoice.Edit.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", SaveSaleAmount=" + Invoice.SaveSaleAmount.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", Irrecoverable=" + Invoice.Irrecoverable.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", CurrencyCode=" + Invoice.CurrencyCode.VBtoSQL
        SqlCommand = SqlCommand + ", InvoiceAmount=" + Invoice.InvoiceAmount.VBtoSQL()
        SqlCommand = SqlCommand + ", DetailAmount=" + Invoice.DetailAmount.VBtoSQL()
        SqlCommand = SqlCommand + ", SalePayDetailAmount=" + Invoice.SalePayDetailAmount.VBtoSQL()
        SqlCommand = SqlCommand + ", TermPayDetailAmount=" + Invoice.TermPayDetailAmount.VBtoSQL()
        SqlCommand = SqlCommand + ", SaleAmount=" + Invoice.SaleAmount.VBtoSQL()
        SqlCommand = SqlCommand + ", AdjustmentAmount=" + Invoice.AdjustmentAmount.VBtoSQL()
        SqlCommand = SqlCommand + ", InvoiceAmountTotal=" + Invoice.InvoiceAmountTotal.VBtoSQL()
        SqlCommand = SqlCommand + ", PaymentAmountTotal=" + Invoice.PaymentAmountTotal.VBtoSQL()
        SqlCommand = SqlCommand + ", CreditAmount=" + Invoice.CreditAmount.VBtoSQL()
        SqlCommand = SqlCommand + ", CreditAmountRest=" + Invoice.CreditAmountRest.VBtoSQL()
        SqlCommand = SqlCommand + ", PaymentAmountRest=" + Invoice.PaymentAmountRest.VBtoSQL()
        SqlCommand = SqlCommand + ", ContractDiscount=" + Invoice.ContractDiscount.VBtoSQL()
        SqlCommand = SqlCommand + ", ExtraDiscount=" + Invoice.ExtraDiscount.VBtoSQL()
        SqlCommand = SqlCommand + ", TaxAmount=" + Invoice.TaxAmount.VBtoSQL()
        SqlCommand = SqlCommand + ", InformationAmount=" + Invoice.InformationAmount.VBtoSQL
        SqlCommand = SqlCommand + ", TaxInformationAmount=" + Invoice.TaxInformationAmount.VBtoSQL
        SqlCommand = SqlCommand + ", MoreInfo=" + Invoice.MoreInfo.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", EDComment=" + Invoice.EDComment.VBtoSQL
        SqlCommand = SqlCommand + ", PartialPayment=" + Invoice.PartialPayment.VBtoSQL
        SqlCommand = SqlCommand + ", PPComment=" + Invoice.PPComment.VBtoSQL
        SqlCommand = SqlCommand + ", DetailPresentation=" + CStr(Invoice.DetailPresentation)
        SqlCommand = SqlCommand + ", TotalsPresentation=" + CStr(Invoice.TotalsPresentation)
        SqlCommand = SqlCommand + ", Rollup=" + CStr(Invoice.Rollup)
        SqlCommand = SqlCommand + ", Group_CompanyCode=" + Invoice.Group_CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + ", Group_Type=" + Invoice.Group_Type.VBtoSQL
        SqlCommand = SqlCommand + ", Group_Code=" + Invoice.Group_Code.VBtoSQL
        SqlCommand = SqlCommand + ", ContractCustomer_CompanyCode=" + Invoice.ContractCustomer_CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + ", ContractCustomer_Code=" + Invoice.ContractCustomer_Code.VBtoSQL
        SqlCommand = SqlCommand + ", PriceGroup=" + Invoice.PriceGroup.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", Adjustment=" + Invoice.Adjustment.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", LimitVoucher=" + Invoice.LimitVoucher.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", IDateMode=" + CStr(Invoice.IDateMode)
        SqlCommand = SqlCommand + ", BAlreadySent=" + Invoice.IsAlreadySent.VBtoSQL(GGlobal.MDB.BaseType)
        ' The row is chosen by the object's CompanyCode and Code. An object whose key is not
        ' stored changes no row.
        SqlCommand = SqlCommand + " WHERE CompanyCode " + Invoice.CompanyCode.VBtoSQLEgal + " AND Code " + Invoice.Code.VBtoSQLEgal

        ' The statement is built before the transaction opens, so nothing runs against the
        ' database when BeginTransaction fails.
        If GCommit = True Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If

        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit = True Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If

        ' Context is filled only after the transaction is ended, so it describes the failed update
        ' whatever the GCommit value.
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "UpdateInvoice"
            GII.Error_Renamed.Info = Invoice.CompanyCode.Value & " " & Invoice.Code.Value
        End If
        UpdateInvoice = ResultOK
    End Function

    ''' <summary>
    ''' Deletes the child rows first and the header last. Adjustment operations linked to the
    ''' invoice are not touched here; UnInvoicingAdjustmentOperation is the method that clears
    ''' those links.
    ''' </summary>
    Public Function DeleteInvoice(ByRef Invoice As GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        'invoice details
        If ResultOK Then
            SqlCommand = "DELETE FROM InvoiceDetail "
            ' Detail lines go first. Every delete in this method uses the same company and
            ' invoice-code condition, taken from the object passed in.
            SqlCommand = SqlCommand + " WHERE CompanyCode " & Invoice.CompanyCode.VBtoSQLEgal & " AND Invoice_Code " & Invoice.Code.VBtoSQLEgal
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        'credit details
        If ResultOK = True Then
            SqlCommand = "DELETE FROM SalePaymentDetail"
            ' Payment lines are removed by the same pair of keys. DeleteAllPaymentDetail runs the
            ' same statement on its own.
            SqlCommand = SqlCommand + " WHERE CompanyCode " + Invoice.CompanyCode.VBtoSQLEgal + " AND Invoice_Code " + Invoice.Code.VBtoSQLEgal
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        'information details
        If ResultOK = True Then
            SqlCommand = "DELETE FROM InformationDetail"
            ' Information lines are the last child table deleted unconditionally.
            ' DeleteAllInformationDetail removes the same rows.
            SqlCommand = SqlCommand + " WHERE CompanyCode " + Invoice.CompanyCode.VBtoSQLEgal + " AND Invoice_Code " + Invoice.Code.VBtoSQLEgal
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        ' The voucher delete and the ride delete follow the flags on the object passed in
        ' (LimitVoucher, ride type), not the flags on the stored row.
        If ResultOK And Invoice.LimitVoucher.Value Then
            SqlCommand = "DELETE FROM InvoiceVoucher"
            SqlCommand = SqlCommand + " WHERE CompanyCode" + Invoice.CompanyCode.VBtoSQLEgal
            SqlCommand = SqlCommand + " AND Invoice_Code" + Invoice.Code.VBtoSQLEgal
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        If ResultOK And Invoice.IType = EInvoiceType.EITRide Then
            SqlCommand = "DELETE FROM InvoiceRide"
            SqlCommand = SqlCommand + " WHERE CompanyCode " + Invoice.CompanyCode.VBtoSQLEgal
            SqlCommand = SqlCommand + " AND Invoice_Code " + Invoice.Code.VBtoSQLEgal
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        If ResultOK Then
            'invoice
            SqlCommand = "DELETE FROM Invoice"
            ' Each step runs only after the previous one succeeded. A failure before this point
            ' leaves the header row in place, and the transaction is ended with False.
            SqlCommand = SqlCommand + " WHERE CompanyCode " + Invoice.CompanyCode.VBtoSQLEgal + " AND Code " + Invoice.Code.VBtoSQLEgal
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit = True Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "DeleteInvoice"
            GII.Error_Renamed.Info = Invoice.CompanyCode.Value & " " & Invoice.Code.Value
        End If
        DeleteInvoice = ResultOK
    End Function

    ''' <summary>
    ''' Loads one invoice by company and code. Zero rows and several rows both fail with
    ''' EFindInvoice, and Invoice is filled only on an exact match.
    ''' </summary>
    Public Function FindInvoice(ByRef CompanyCode As GBString, ByRef Code As GBString, ByRef Invoice As GInvoice) As Boolean
        Dim SqlCommand As String
        ' MyResult starts as Nothing. ExecuteQueryWithResult fills it and also returns the row
        ' count in NbR.
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " SELECT CompanyCode,Code,IType,Comment,ExternalRef,CreationDate,StartDate,EndDate,"
        SqlCommand = SqlCommand + "InvoiceDate,ValidationDate,PaymentDate,IrrecoverableDate,Status,Edit,"
        SqlCommand = SqlCommand + "Irrecoverable,CurrencyCode,SaveSaleAmount,DetailAmount,SalePayDetailAmount,"
        SqlCommand = SqlCommand + "TermPayDetailAmount,InvoiceAmount,TaxAmount,SaleAmount,AdjustmentAmount,"
        SqlCommand = SqlCommand + "InvoiceAmountTotal,PaymentAmountTotal,CreditAmount,CreditAmountRest,"
        SqlCommand = SqlCommand + "PaymentAmountRest,ContractDiscount,InformationAmount,TaxInformationAmount,MoreInfo,"
        SqlCommand = SqlCommand + "ExtraDiscount,EDComment,PartialPayment,PPComment,DetailPresentation,"
        SqlCommand = SqlCommand + "TotalsPresentation,Rollup,Group_CompanyCode,Group_Type,Group_Code,"
        SqlCommand = SqlCommand + "ContractCustomer_CompanyCode,ContractCustomer_Code,PriceGroup,Adjustment"
        SqlCommand = SqlCommand + ", LimitVoucher, IDateMode, BAlreadySent"
        SqlCommand = SqlCommand + " FROM Invoice"
        SqlCommand = SqlCommand + " WHERE CompanyCode " + CompanyCode.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND Code " + Code.VBtoSQLEgal
        ' NbR is checked below before any column is read, so InitInvoice only ever sees a result
        ' with exactly one row.
        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbR)

        If ResultOK Then
            If NbR <> 1 Then
                ' The error is built through Init with the domain, the enum value EFindInvoice, an
                ' error level and the searched keys. The method then returns False without
                ' touching Invoice.
                GII.Error_Renamed.Init(MMessage, GDeclaration.EGIDomain.EGIDGMInvoice, Error_Renamed.EFindInvoice, EErrorLevel.ELError, "GMInvoice", "FindInvoice", CompanyCode.Value & " " & Code.Value, "", 0, "")
                ResultOK = False
            Else
                ' InitInvoice reads the current row, which here is the first and only row.
                InitInvoice(MyResult, Invoice)
                ' Vouchers are loaded only for LimitVoucher invoices. For any other invoice,
                ' InvoiceVouchers keeps whatever the object already held.
                If Invoice.LimitVoucher.Value Then LoadAllInvoiceVouchers(Invoice)
            End If
        End If

        ' The result set is closed on both the match path and the mismatch path before the result
        ' is returned.
        MyResult.Close()
        FindInvoice = ResultOK
    End Function

    ''' <summary>
    ''' Returns every invoice of the contract customer, whatever its status. Nothing means the
    ''' query failed, and an empty list means no invoices were found. Vouchers are not loaded
    ''' here, unlike FindInvoice.
    ''' </summary>
    Public Function GetAllInvoices(ByVal ContractCustomer As GData.GContractCustomer) As List(Of GInvoice)
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ' InvoiceSet stays Nothing until the query succeeds. The list is created before the loop,
        ' so zero rows give an empty list.
        Dim InvoiceSet As List(Of GInvoice) = Nothing

        ' This column list is exactly the set InitInvoice reads by name. A column added to
        ' InitInvoice must be added here and in the other invoice selects.
        SqlCommand = " SELECT CompanyCode,Code,IType,Comment,ExternalRef,CreationDate,StartDate,EndDate,"
        SqlCommand = SqlCommand + "InvoiceDate,ValidationDate,PaymentDate,IrrecoverableDate,Status,Edit,"
        SqlCommand = SqlCommand + "Irrecoverable,CurrencyCode,SaveSaleAmount,DetailAmount,SalePayDetailAmount,"
        SqlCommand = SqlCommand + "TermPayDetailAmount,InvoiceAmount,TaxAmount,SaleAmount,AdjustmentAmount,"
        SqlCommand = SqlCommand + "InvoiceAmountTotal,PaymentAmountTotal,CreditAmount,CreditAmountRest,"
        SqlCommand = SqlCommand + "PaymentAmountRest,ContractDiscount,InformationAmount,TaxInformationAmount,MoreInfo,"
        SqlCommand = SqlCommand + "ExtraDiscount,EDComment,PartialPayment,PPComment,DetailPresentation,"
        SqlCommand = SqlCommand + "TotalsPresentation,Rollup,Group_CompanyCode,Group_Type,Group_Code,"
        SqlCommand = SqlCommand + "ContractCustomer_CompanyCode,ContractCustomer_Code,PriceGroup,Adjustment"
        SqlCommand = SqlCommand + ", LimitVoucher, IDateMode, BAlreadySent"
        SqlCommand = SqlCommand + " FROM Invoice"
        ' Only the contract-customer keys filter the rows. The invoice's own CompanyCode is not
        ' part of the condition.
        SqlCommand = SqlCommand + " WHERE ContractCustomer_CompanyCode " + ContractCustomer.CompanyCode.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND ContractCustomer_Code " + ContractCustomer.Code.VBtoSQLEgal
        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbR)

        If ResultOK Then
            InvoiceSet = New List(Of GInvoice)
            ' A new GInvoice is made for every row, so the list entries never share one object.
            Do While Not MyResult.EOF
                Dim Invoice As New GInvoice
                InitInvoice(MyResult, Invoice)
                InvoiceSet.Add(Invoice)
                ' MoveNext comes after the row has been read, and the loop ends when EOF is
                ' reached.
                MyResult.MoveNext()
            Loop
            MyResult.Close()
        End If
        Return InvoiceSet
    End Function

    ''' <summary>
    ''' Returns the invoices still open for payment: not cancelled, with a positive
    ''' InvoiceAmount (so zero and credit invoices are skipped), and not referenced by any
    ''' PaymentInvoice row of the company. Nothing and an empty list mean the same as in
    ''' GetAllInvoices.
    ''' </summary>
    Public Function GetAllInvoicesUnpaid(ByVal ContractCustomer As GData.GContractCustomer) As List(Of GInvoice)
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        Dim InvoiceSet As List(Of GInvoice) = Nothing

        SqlCommand = " SELECT CompanyCode,Code,IType,Comment,ExternalRef,CreationDate,StartDate,EndDate,"
        SqlCommand = SqlCommand + "InvoiceDate,ValidationDate,PaymentDate,IrrecoverableDate,Status,Edit,"
        SqlCommand = SqlCommand + "Irrecoverable,CurrencyCode,SaveSaleAmount,DetailAmount,SalePayDetailAmount,"
        SqlCommand = SqlCommand + "TermPayDetailAmount,InvoiceAmount,TaxAmount,SaleAmount,AdjustmentAmount,"
        SqlCommand = SqlCommand + "InvoiceAmountTotal,PaymentAmountTotal,CreditAmount,CreditAmountRest,"
        SqlCommand = SqlCommand + "PaymentAmountRest,ContractDiscount,InformationAmount,TaxInformationAmount,MoreInfo,"
        SqlCommand = SqlCommand + "ExtraDiscount,EDComment,PartialPayment,PPComment,DetailPresentation,"
        SqlCommand = SqlCommand + "TotalsPresentation,Rollup,Group_CompanyCode,Group_Type,Group_Code,"
        SqlCommand = SqlCommand + "ContractCustomer_CompanyCode,ContractCustomer_Code,PriceGroup,Adjustment"
        SqlCommand = SqlCommand + ", LimitVoucher, IDateMode, BAlreadySent"
        SqlCommand = SqlCommand + " FROM Invoice"
        SqlCommand = SqlCommand + " WHERE ContractCustomer_CompanyCode " + ContractCustomer.CompanyCode.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND ContractCustomer_Code " + ContractCustomer.Code.VBtoSQLEgal
        ' The enum value is added with &, so the statement carries its number. Cancelled invoices
        ' are the only status left out.
        SqlCommand = SqlCommand + " AND Status<>" & EInvoiceStatus.EISCancel
        ' Example: invoices of 150, 0 and -40 for the same customer leave only the 150 invoice in
        ' the result.
        SqlCommand = SqlCommand + " AND InvoiceAmount > 0"
        ' This check matches on company and invoice code only. Under standard SQL, NOT IN
        ' matches no row at all if the subquery returns a NULL Invoice_Code.
        SqlCommand = SqlCommand + " AND Code NOT IN( SELECT Invoice_Code FROM PaymentInvoice WHERE CompanyCode" + ContractCustomer.CompanyCode.VBtoSQLEgal + ")"
        ResultOK = MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbR)

        If ResultOK Then
            ' As in GetAllInvoices, an empty list means the query ran and nothing matched.
            InvoiceSet = New List(Of GInvoice)
            Do While Not MyResult.EOF
                Dim Invoice As New GInvoice
                InitInvoice(MyResult, Invoice)
                InvoiceSet.Add(Invoice)
                MyResult.MoveNext()
            Loop
            MyResult.Close()
        End If
        Return InvoiceSet
    End Function

    ''' <summary>
    ''' Finds the single cancelled invoice of the given type for the customer, and also for the
    ''' group when one is passed. With group Nothing, invoices of every group match. Zero
    ''' matches or several matches fail.
    ''' </summary>
    Public Function FindControlInvoiceWithContractCustomer(ByRef CCCompanyCode As GBString, ByRef CCCode As GBString, ByRef group As GGroup, ByRef InvType As GDeclaration.EInvoiceType, ByRef Invoice As GInvoice) As Boolean
        Dim SqlCommand As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " SELECT CompanyCode,Code,IType,Comment,ExternalRef,CreationDate,StartDate,EndDate,"
        SqlCommand = SqlCommand + " InvoiceDate,ValidationDate,PaymentDate,IrrecoverableDate,Status,Edit,"
        SqlCommand = SqlCommand + " Irrecoverable,CurrencyCode,SaveSaleAmount,DetailAmount,SalePayDetailAmount,"
        SqlCommand = SqlCommand + " TermPayDetailAmount,InvoiceAmount,TaxAmount,SaleAmount,AdjustmentAmount,"
        SqlCommand = SqlCommand + " InvoiceAmountTotal,PaymentAmountTotal,CreditAmount,CreditAmountRest,"
        SqlCommand = SqlCommand + " PaymentAmountRest,ContractDiscount,InformationAmount,TaxInformationAmount,"
        SqlCommand = SqlCommand + " MoreInfo,ExtraDiscount,EDComment,PartialPayment,PPComment,DetailPresentation,"
        SqlCommand = SqlCommand + " TotalsPresentation,Rollup,Group_CompanyCode,Group_Type,Group_Code,"
        SqlCommand = SqlCommand + " ContractCustomer_CompanyCode,ContractCustomer_Code,PriceGroup,Adjustment,"
        ' The columns come in a different order from the other selects. InitInvoice reads them
        ' by name, so only the set of columns matters.
        SqlCommand = SqlCommand + " IDateMode, LimitVoucher, BAlreadySent"
        SqlCommand = SqlCommand + " FROM Invoice"
        SqlCommand = SqlCommand + " WHERE ContractCustomer_CompanyCode " & CCCompanyCode.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND ContractCustomer_Code " & CCCode.VBtoSQLEgal
        ' With a group, the filter uses all three group keys. A group with the same code under
        ' another company or type does not match.
        If Not group Is Nothing Then
            SqlCommand = SqlCommand + " AND Group_CompanyCode " & group.CompanyCode.VBtoSQLEgal
            SqlCommand = SqlCommand + " AND Group_Type " & group.GroupType_Code.VBtoSQLEgal
            SqlCommand = SqlCommand + " AND Group_Code " & group.Code.VBtoSQLEgal
        End If
        ' Only invoices still at control status are accepted here.
        SqlCommand = SqlCommand + " AND (Status=" & EInvoiceStatus.EISControl & ")"
        ' InvType is written as its number. Together with the control-status test, exactly one
        ' invoice must remain.
        SqlCommand = SqlCommand + " AND (IType=" & CStr(InvType) & ")"
        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbR)
        If ResultOK Then
            If NbR <> 1 Then
                ' Errors from here are logged under the names GMTicketInvoice and
                ' FindInvoiceWithContractCustomer.
                GII.Error_Renamed.Init(MMessage, GDeclaration.EGIDomain.EGIDGMInvoice, Error_Renamed.EFindControlInvoiceWithContractCustomer, EErrorLevel.ELError, "GMTicketInvoice", "FindInvoiceWithContractCustomer", CCCompanyCode.Value & " " & CCCode.Value, "", 0, "")
                ResultOK = False
            Else
                ' The single matching row is copied into Invoice by column name, the same way
                ' FindInvoice does it.
                InitInvoice(MyResult, Invoice)
                If Invoice.LimitVoucher.Value Then LoadAllInvoiceVouchers(Invoice)
            End If
        End If
        ' The result set is closed whether or not exactly one row came back.
        MyResult.Close()
        FindControlInvoiceWithContractCustomer = ResultOK
    End Function

    ''' <summary>
    ''' Inserts one invoice line. Num comes from the caller, and nothing here checks it against
    ''' the invoice's existing lines.
    ''' </summary>
    Public Function AddNewInvoiceDetail(ByRef InvoiceDetail As GInvoiceDetail, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " INSERT INTO InvoiceDetail (CompanyCode,Invoice_Code,Num,AccountingDate,OperationDate,Reference,Label,"
        ' IDType is the last column, and it is written as its enum number.
        SqlCommand = SqlCommand + " Quantity,UnitPrice,TaxRate,Amount,Voucher,PriceGroup_CompanyCode,PriceGroup_Code,IDType)"
        SqlCommand = SqlCommand + " VALUES (" + InvoiceDetail.CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceDetail.Invoice_Code.VBtoSQL
        ' Num is written as a number. FindAllAdjInvoiceRide matches it against
        ' InvoiceRide.InvoiceDetail_Num, so a ride points to its line through this value.
        SqlCommand = SqlCommand + "," + CStr(InvoiceDetail.Num)
        ' AccountingDate and OperationDate go through DateVBtoSQL, which drops the time of day.
        SqlCommand = SqlCommand + "," + InvoiceDetail.AccountingDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + InvoiceDetail.OperationDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + InvoiceDetail.Reference.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceDetail.Label.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceDetail.Quantity.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceDetail.UnitPrice.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceDetail.TaxRate.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceDetail.Amount.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceDetail.Voucher.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceDetail.PriceGroup_CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceDetail.PriceGroup_Code.VBtoSQL
        SqlCommand = SqlCommand + "," + CStr(InvoiceDetail.IDType)
        SqlCommand = SqlCommand + ")"
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "AddNewInvoiceDetail"
            ' Num is added to the company and invoice code in Info, so the failing line can be
            ' told apart from the others of the same invoice.
            GII.Error_Renamed.Info = InvoiceDetail.CompanyCode.Value & " " & InvoiceDetail.Invoice_Code.Value & " " & CStr(InvoiceDetail.Num)
        End If
        AddNewInvoiceDetail = ResultOK
    End Function

    ''' <summary>
    ''' Removes every detail line of the invoice and leaves the header in place.
    ''' </summary>
    Public Function DeleteAllInvoiceDetail(ByRef Invoice As GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ' SqlCommand starts empty and gets its text only when the transaction step succeeded. The
        ' execute step checks the same flag, so the empty text never runs.
        SqlCommand = ""
        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            SqlCommand = "DELETE FROM InvoiceDetail"
            ' The header row and the other child tables are left untouched. Only InvoiceDetail
            ' rows with this company and invoice code go.
            SqlCommand = SqlCommand + " WHERE CompanyCode " + Invoice.CompanyCode.VBtoSQLEgal + " AND Invoice_Code " + Invoice.Code.VBtoSQLEgal
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit = True Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "DeleteAllInvoiceDetail"
            GII.Error_Renamed.Info = Invoice.CompanyCode.Value & " " & Invoice.Code.Value
        End If
        DeleteAllInvoiceDetail = ResultOK
    End Function

    ''' <summary>
    ''' Loads a company's invoicing settings. A missing or duplicated Config row fails with
    ''' EFindConfig.
    ''' </summary>
    Public Function FindConfig(ByRef CompanyCode As GBString, ByRef InvoiceConfig As GIConfig) As Boolean
        Dim SqlCommand As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer
        Dim ResultOK As Boolean

        ResultOK = True
        ' BottomMargin is written in brackets in the column list. Every other name is written
        ' bare.
        SqlCommand = "SELECT CompanyCode,IInvoiceModel,ICompanyPresentation, IContractCustomerPresentation,"
        SqlCommand = SqlCommand + "IDetailPresentation,ITotalsPresentation, ITotalsCarryOver, IRollup,IMoreInfo,"
        SqlCommand = SqlCommand + "IInvoiceCode,IPaymentCode,ICreditCode,IComment,IAccount_CompanyCode,IAccount_Code,"
        SqlCommand = SqlCommand + "NullInvoice,TaxCashing,Duplicate, ShowNegativeAmount,[BottomMargin], MailFrom, MailBody, Logo, DunningPrinter"
        SqlCommand = SqlCommand + " FROM Config"
        SqlCommand = SqlCommand + " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal

        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbR)

        If ResultOK Then
            If NbR <> 1 Then
                ' Info takes InvoiceConfig.CompanyCode, the value the object already held, and not
                ' the CompanyCode argument that was searched for.
                GII.Error_Renamed.Init(MMessage, GDeclaration.EGIDomain.EGIDGMInvoice, Error_Renamed.EFindConfig, EErrorLevel.ELError, "GMInvoice", "FindConfig", InvoiceConfig.CompanyCode.Value, "", 0, "")
                ResultOK = False
            Else
                ' Wrapper fields load through SQLToVB with the column value. Plain numeric fields
                ' are assigned directly or through CShort.
                InvoiceConfig.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
                InvoiceConfig.IInvoiceModel.SQLToVB(MyResult.rdoColumns("IInvoiceModel").Value)
                InvoiceConfig.ICompanyPresentation = CShort(MyResult.rdoColumns("ICompanyPresentation").Value)
                InvoiceConfig.IContractCustomerPresentation = CShort(MyResult.rdoColumns("IContractCustomerPresentation").Value)
                ' IDetailPresentation, ITotalsPresentation, IRollup and NullInvoice take the raw
                ' column value and rely on implicit conversion to their declared types.
                InvoiceConfig.IDetailPresentation = MyResult.rdoColumns("IDetailPresentation").Value
                InvoiceConfig.ITotalsPresentation = MyResult.rdoColumns("ITotalsPresentation").Value
                ' Flag fields such as ITotalsCarryOver, IMoreInfo, TaxCashing and
                ' ShowNegativeAmount receive the column object itself together with the database
                ' type, not the column's .Value.
                InvoiceConfig.ITotalsCarryOver.SQLToVB(MyResult.rdoColumns("ITotalsCarryOver"), MDB.BaseType)
                InvoiceConfig.IRollup = MyResult.rdoColumns("IRollup").Value
                InvoiceConfig.IMoreInfo.SQLToVB(MyResult.rdoColumns("IMoreInfo"), GGlobal.MDB.BaseType)
                ' IInvoiceCode is the company-wide next-invoice text. AddNewInvoice advances it
                ' when no group is passed.
                InvoiceConfig.IInvoiceCode.SQLToVB(MyResult.rdoColumns("IInvoiceCode").Value)
                InvoiceConfig.IPaymentCode.SQLToVB(MyResult.rdoColumns("IPaymentCode").Value)
                InvoiceConfig.ICreditCode.SQLToVB(MyResult.rdoColumns("ICreditCode").Value)
                InvoiceConfig.IComment.SQLToVB(MyResult.rdoColumns("IComment").Value)
                InvoiceConfig.IAccount_CompanyCode.SQLToVB(MyResult.rdoColumns("IAccount_CompanyCode").Value)
                InvoiceConfig.IAccount_Code.SQLToVB(MyResult.rdoColumns("IAccount_Code").Value)
                InvoiceConfig.NullInvoice = MyResult.rdoColumns("NullInvoice").Value
                InvoiceConfig.TaxCashing.SQLToVB(MyResult.rdoColumns("TaxCashing"), MDB.BaseType)
                InvoiceConfig.Duplicate.SQLToVB(MyResult.rdoColumns("Duplicate").Value)
                InvoiceConfig.ShowNegativeAmount.SQLToVB(MyResult.rdoColumns("ShowNegativeAmount"), MDB.BaseType)
                ' BottomMargin and Logo keep the object's previous values when the stored
                ' column is NULL.
                If Not IsDBNull(MyResult.rdoColumns("BottomMargin").Value) Then InvoiceConfig.BottomMargin = CShort(MyResult.rdoColumns("BottomMargin").Value)
                InvoiceConfig.MailFrom.SQLToVB(MyResult.rdoColumns("MailFrom").Value)
                InvoiceConfig.MailBody.SQLToVB(MyResult.rdoColumns("MailBody").Value)
                ' Logo takes the raw column value. The empty-logo test below treats it as a byte
                ' array and checks it for Nothing and for zero length.
                If Not IsDBNull(MyResult.rdoColumns("Logo").Value) Then InvoiceConfig.Logo = MyResult.rdoColumns("Logo").Value
                InvoiceConfig.DunningPrinter.SQLToVB(MyResult.rdoColumns("DunningPrinter").Value)
            End If
        End If
        ' This runs whether or not the lookup succeeded. An empty logo is replaced by
        ' picture\blanc.bmp under the G7Path folder and written back at once, and
        ' Image.FromFile throws if that file is absent.
        If InvoiceConfig.Logo Is Nothing OrElse InvoiceConfig.Logo.Length = 0 Then
            ' The default picture's path is built from G7Path, with the folder written as
            ' "Picture".
            Dim Path As String = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\Picture\blanc.bmp"
            Dim Image As System.Drawing.Image
            ' File.ReadAllBytes reads the whole file into memory, and the image is built from a
            ' MemoryStream over those bytes. The file is therefore not held open while the image
            ' lives. ReadAllBytes throws when the file is missing.
            Image = System.Drawing.Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(Path)))
            ' ImageToBytes turns the picture into the byte array kept in Logo. Once Logo is
            ' non-empty, this default branch will not fire again for the same object.
            InvoiceConfig.Logo = UpgradeSupport.GBasicGBGlobal_definst.GB.ImageToBytes(Image)
            ' Image.FromFile keeps the file locked while the image lives, so the image is
            ' disposed right after it has been converted to bytes.
            Image.Dispose()
            ' Passing False keeps this write inside any transaction already open. Its result
            ' does not change what FindConfig returns.
            InvoiceConfig.Update(False)
        End If

        ' The result set is closed after the default-logo branch, so it stays open while the
        ' picture is loaded and saved.
        MyResult.Close()
        FindConfig = ResultOK
    End Function

    Public Function AddNewConfig(ByRef InvoiceConfig As GIConfig, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ' WhereSQL picks the Config row for UpdateBlob. It is built only when there is a logo to
        ' write.
        Dim WhereSQL As String

        ResultOK = True
        ' Logo is not in this column list. It is written by UpdateBlob after the row exists, and
        ' CompanyCode is the only key.
        SqlCommand = "INSERT INTO Config (CompanyCode,"
        SqlCommand = SqlCommand + " IInvoiceModel,ICompanyPresentation, IContractCustomerPresentation,IDetailPresentation,"
        SqlCommand = SqlCommand + " ITotalsPresentation, ITotalsCarryOver, IRollup, IMoreInfo,IInvoiceCode,IPaymentCode,ICreditCode,IComment,IAccount_CompanyCode"
        SqlCommand = SqlCommand + ",IAccount_Code,NullInvoice,TaxCashing,Duplicate,ShowNegativeAmount,[BottomMargin], MailFrom, MailBody,DunningPrinter)"
        SqlCommand = SqlCommand + " VALUES (" + InvoiceConfig.CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceConfig.IInvoiceModel.VBtoSQL
        SqlCommand = SqlCommand + "," + CStr(InvoiceConfig.ICompanyPresentation)
        SqlCommand = SqlCommand + "," + CStr(InvoiceConfig.IContractCustomerPresentation)
        SqlCommand = SqlCommand + "," + CStr(InvoiceConfig.IDetailPresentation)
        SqlCommand = SqlCommand + "," + CStr(InvoiceConfig.ITotalsPresentation)
        SqlCommand = SqlCommand + "," + InvoiceConfig.ITotalsCarryOver.VBtoSQL(MDB.BaseType)
        SqlCommand = SqlCommand + "," + CStr(InvoiceConfig.IRollup)
        SqlCommand = SqlCommand + "," + InvoiceConfig.IMoreInfo.VBtoSQL(MDB.BaseType)
        SqlCommand = SqlCommand + "," + InvoiceConfig.IInvoiceCode.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceConfig.IPaymentCode.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceConfig.ICreditCode.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceConfig.IComment.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceConfig.IAccount_CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceConfig.IAccount_Code.VBtoSQL
        ' NullInvoice is written as a plain number through CStr. TaxCashing and ShowNegativeAmount
        ' go through VBtoSQL with the database type, like the other flags.
        SqlCommand = SqlCommand + "," + CStr(InvoiceConfig.NullInvoice)
        SqlCommand = SqlCommand + "," + InvoiceConfig.TaxCashing.VBtoSQL(MDB.BaseType)
        SqlCommand = SqlCommand + "," + InvoiceConfig.Duplicate.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceConfig.ShowNegativeAmount.VBtoSQL(MDB.BaseType)
        ' BottomMargin is a plain numeric field, written with ToString rather than through a
        ' wrapper.
        SqlCommand = SqlCommand + "," + InvoiceConfig.BottomMargin.ToString()
        SqlCommand = SqlCommand + "," + InvoiceConfig.MailFrom.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceConfig.MailBody.VBtoSQL
        SqlCommand = SqlCommand + "," + InvoiceConfig.DunningPrinter.VBtoSQL
        SqlCommand = SqlCommand + ")"

        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK = True Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        ' The logo is written as a separate blob after the insert, because UpdateBlob finds
        ' the row through its WHERE clause and the row must exist first. A Nothing logo leaves
        ' the column as the insert stored it.
        If ResultOK And Not (InvoiceConfig.Logo Is Nothing) Then
            WhereSQL = " WHERE CompanyCode " + InvoiceConfig.CompanyCode.VBtoSQLEgal
            ' UpdateBlob takes the table, the column, the WHERE text and the bytes, and its result
            ' joins ResultOK like any other step.
            ResultOK = GGlobal.MDB.UpdateBlob("Config", "Logo", WhereSQL, InvoiceConfig.Logo)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "AddNewConfig"
            GII.Error_Renamed.Info = InvoiceConfig.CompanyCode.Value
        End If
        AddNewConfig = ResultOK
    End Function

    ''' <summary>
    ''' TicketMinUnit is set only here; UpdateAdjAccount does not change it.
    ''' </summary>
    Public Function AddNewAdjAccount(ByRef AdjAccount As GAdjAccount, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ResultOK = True
        ' FindAdjAccount and UpdateAdjAccount locate the row by company, CType and TaxCode
        ' together.
        SqlCommand = "INSERT INTO AdjAccount (CompanyCode,CType,TaxCode,TicketCode,TicketMinUnit)"
        SqlCommand = SqlCommand + " VALUES (" + AdjAccount.CompanyCode.VBtoSQL
        ' CType_Renamed is written as its enum number, the same way DeleteAllAdjAccount and
        ' FindAdjAccount compare it.
        SqlCommand = SqlCommand + "," + CStr(AdjAccount.CType_Renamed)
        SqlCommand = SqlCommand + "," + AdjAccount.TaxCode.VBtoSQL
        SqlCommand = SqlCommand + "," + AdjAccount.TicketCode.VBtoSQL
        SqlCommand = SqlCommand + "," + CStr(AdjAccount.TicketMinUnit)
        SqlCommand = SqlCommand + ")"

        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK = True Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "AddNewAdjAccount"
            ' Info joins company and tax code with a dash, without the commission type.
            GII.Error_Renamed.Info = AdjAccount.CompanyCode.Value & "-" & AdjAccount.TaxCode.Value
        End If
        AddNewAdjAccount = ResultOK
    End Function

    Public Function UpdateConfig(ByRef InvoiceConfig As GIConfig, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        Dim WhereSQL As String

        ResultOK = True
        ' The SET list mirrors the columns of AddNewConfig except CompanyCode, which is the key,
        ' and Logo, which is written separately below.
        SqlCommand = "UPDATE Config SET IInvoiceModel=" + InvoiceConfig.IInvoiceModel.VBtoSQL
        SqlCommand = SqlCommand + " , ICompanyPresentation=" + CStr(InvoiceConfig.ICompanyPresentation)
        SqlCommand = SqlCommand + " , IContractCustomerPresentation=" + CStr(InvoiceConfig.IContractCustomerPresentation)
        SqlCommand = SqlCommand + " , IDetailPresentation=" + CStr(InvoiceConfig.IDetailPresentation)
        SqlCommand = SqlCommand + " , ITotalsPresentation=" + CStr(InvoiceConfig.ITotalsPresentation)
        SqlCommand = SqlCommand + " , ITotalsCarryOver=" + InvoiceConfig.ITotalsCarryOver.VBtoSQL(MDB.BaseType)
        SqlCommand = SqlCommand + " , IRollup=" + CStr(InvoiceConfig.IRollup)
        SqlCommand = SqlCommand + " , IMoreInfo=" + InvoiceConfig.IMoreInfo.VBtoSQL(MDB.BaseType)
        ' IInvoiceCode is the company counter. Writing the whole config also overwrites it with
        ' whatever value the object holds at that moment.
        SqlCommand = SqlCommand + " , IInvoiceCode=" + InvoiceConfig.IInvoiceCode.VBtoSQL
        SqlCommand = SqlCommand + " , IPaymentCode=" + InvoiceConfig.IPaymentCode.VBtoSQL
        SqlCommand = SqlCommand + " , ICreditCode=" + InvoiceConfig.ICreditCode.VBtoSQL
        SqlCommand = SqlCommand + " , IComment=" + InvoiceConfig.IComment.VBtoSQL
        SqlCommand = SqlCommand + " , IAccount_CompanyCode=" + InvoiceConfig.IAccount_CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + " , IAccount_Code=" + InvoiceConfig.IAccount_Code.VBtoSQL
        SqlCommand = SqlCommand + " , NullInvoice=" + CStr(InvoiceConfig.NullInvoice)
        SqlCommand = SqlCommand + " , TaxCashing=" + InvoiceConfig.TaxCashing.VBtoSQL(MDB.BaseType)
        SqlCommand = SqlCommand + " , Duplicate=" + InvoiceConfig.Duplicate.VBtoSQL
        SqlCommand = SqlCommand + " , ShowNegativeAmount=" + InvoiceConfig.ShowNegativeAmount.VBtoSQL(MDB.BaseType)
        SqlCommand = SqlCommand & ",[BottomMargin]=" & InvoiceConfig.BottomMargin.ToString()
        SqlCommand = SqlCommand + ", MailFrom=" + InvoiceConfig.MailFrom.VBtoSQL
        SqlCommand = SqlCommand + ", MailBody=" + InvoiceConfig.MailBody.VBtoSQL
        SqlCommand = SqlCommand + ", DunningPrinter=" + InvoiceConfig.DunningPrinter.VBtoSQL
        ' Only CompanyCode selects the row, so there is one config per company.
        SqlCommand = SqlCommand + " WHERE CompanyCode " + InvoiceConfig.CompanyCode.VBtoSQLEgal

        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK = True Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        ' A Nothing logo leaves the stored logo unchanged, while an empty array is still
        ' written.
        If ResultOK And Not (InvoiceConfig.Logo Is Nothing) Then
            WhereSQL = " WHERE CompanyCode " + InvoiceConfig.CompanyCode.VBtoSQLEgal
            ResultOK = GGlobal.MDB.UpdateBlob("Config", "Logo", WhereSQL, InvoiceConfig.Logo)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "UpdateConfig"
            GII.Error_Renamed.Info = InvoiceConfig.CompanyCode.Value
        End If
        UpdateConfig = ResultOK
    End Function

    Public Function UpdateAdjAccount(ByRef AdjAccount As GAdjAccount, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ResultOK = True
        ' CType and TaxCode are set to the same values the WHERE clause matches, so the row keeps
        ' its key. In effect only TicketCode changes.
        SqlCommand = "UPDATE AdjAccount SET CType=" + CStr(AdjAccount.CType_Renamed)
        SqlCommand = SqlCommand + ", TaxCode=" + AdjAccount.TaxCode.VBtoSQL
        SqlCommand = SqlCommand + ", TicketCode=" + AdjAccount.TicketCode.VBtoSQL
        SqlCommand = SqlCommand + " WHERE CompanyCode " & AdjAccount.CompanyCode.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND CType=" + CStr(AdjAccount.CType_Renamed)
        ' Company, CType and TaxCode together pick the row, the same three keys FindAdjAccount
        ' uses.
        SqlCommand = SqlCommand + " AND TaxCode " + AdjAccount.TaxCode.VBtoSQLEgal

        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK = True Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "UpdateAdjAccount"
            ' CType is appended in parentheses, so Info reads as company-tax (type).
            GII.Error_Renamed.Info = AdjAccount.CompanyCode.Value & "-" & AdjAccount.TaxCode.Value & " (" & AdjAccount.CType_Renamed & ")"
        End If
        UpdateAdjAccount = ResultOK
    End Function

    ''' <summary>
    ''' Fills an invoice from the current row by column name, so every select that feeds it must
    ''' include all of these columns. Vouchers are loaded separately, by LoadAllInvoiceVouchers.
    ''' </summary>
    Private Sub InitInvoice(ByRef MyResult As GMDBResultSet, ByRef Invoice As GInvoice)
        Invoice.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Invoice.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        ' IType, Status and the presentation fields take the raw column value and rely on implicit
        ' conversion to the enum or numeric field.
        Invoice.IType = MyResult.rdoColumns("IType").Value
        Invoice.Comment.SQLToVB(MyResult.rdoColumns("Comment").Value)
        Invoice.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        ' Dates load through SQLToVB, which takes the value as stored, including the time of day
        ' for StartDate and EndDate.
        Invoice.CreationDate.SQLToVB(MyResult.rdoColumns("CreationDate").Value)
        Invoice.StartDate.SQLToVB(MyResult.rdoColumns("StartDate").Value)
        Invoice.EndDate.SQLToVB(MyResult.rdoColumns("EndDate").Value)
        Invoice.InvoiceDate.SQLToVB(MyResult.rdoColumns("InvoiceDate").Value)
        Invoice.ValidationDate.SQLToVB(MyResult.rdoColumns("ValidationDate").Value)
        Invoice.PaymentDate.SQLToVB(MyResult.rdoColumns("PaymentDate").Value)
        Invoice.IrrecoverableDate.SQLToVB(MyResult.rdoColumns("IrrecoverableDate").Value)
        Invoice.Status = MyResult.rdoColumns("Status").Value
        ' Flag fields receive the column object and the database type, so the wrapper can read
        ' that database's Boolean form.
        Invoice.Edit.SQLToVB(MyResult.rdoColumns("Edit"), GGlobal.MDB.BaseType)
        Invoice.SaveSaleAmount.SQLToVB(MyResult.rdoColumns("SaveSaleAmount"), GGlobal.MDB.BaseType)
        Invoice.Irrecoverable.SQLToVB(MyResult.rdoColumns("Irrecoverable"), GGlobal.MDB.BaseType)
        Invoice.CurrencyCode.SQLToVB(MyResult.rdoColumns("CurrencyCode").Value)
        Invoice.DetailAmount.SQLToVB(MyResult.rdoColumns("DetailAmount").Value)
        Invoice.SalePayDetailAmount.SQLToVB(MyResult.rdoColumns("SalePayDetailAmount").Value)
        Invoice.TermPayDetailAmount.SQLToVB(MyResult.rdoColumns("TermPayDetailAmount").Value)
        Invoice.InvoiceAmount.SQLToVB(MyResult.rdoColumns("InvoiceAmount").Value)
        Invoice.MoreInfo.SQLToVB(MyResult.rdoColumns("MoreInfo"), GGlobal.MDB.BaseType)
        Invoice.TaxAmount.SQLToVB(MyResult.rdoColumns("TaxAmount").Value)
        Invoice.SaleAmount.SQLToVB(MyResult.rdoColumns("SaleAmount").Value)
        Invoice.AdjustmentAmount.SQLToVB(MyResult.rdoColumns("AdjustmentAmount").Value)
        ' From here on several amounts are assigned through .Value directly rather than through
        ' SQLToVB. These columns must hold a number for the conversion to succeed.
        Invoice.InvoiceAmountTotal.Value = MyResult.rdoColumns("InvoiceAmountTotal").Value
        Invoice.PaymentAmountTotal.Value = MyResult.rdoColumns("PaymentAmountTotal").Value
        Invoice.CreditAmount.Value = MyResult.rdoColumns("CreditAmount").Value
        Invoice.CreditAmountRest.Value = MyResult.rdoColumns("CreditAmountRest").Value
        Invoice.PaymentAmountRest.Value = MyResult.rdoColumns("PaymentAmountRest").Value
        Invoice.ContractDiscount.Value = MyResult.rdoColumns("ContractDiscount").Value
        Invoice.ExtraDiscount.Value = MyResult.rdoColumns("ExtraDiscount").Value
        Invoice.EDComment.SQLToVB(MyResult.rdoColumns("EDComment").Value)
        Invoice.PartialPayment.Value = MyResult.rdoColumns("PartialPayment").Value
        Invoice.PPComment.SQLToVB(MyResult.rdoColumns("PPComment").Value)
        Invoice.DetailPresentation = MyResult.rdoColumns("DetailPresentation").Value
        Invoice.TotalsPresentation = MyResult.rdoColumns("TotalsPresentation").Value
        Invoice.Rollup = MyResult.rdoColumns("Rollup").Value
        Invoice.Group_CompanyCode.SQLToVB(MyResult.rdoColumns("Group_CompanyCode").Value)
        Invoice.Group_Type.SQLToVB(MyResult.rdoColumns("Group_Type").Value)
        Invoice.Group_Code.SQLToVB(MyResult.rdoColumns("Group_Code").Value)
        Invoice.ContractCustomer_CompanyCode.SQLToVB(MyResult.rdoColumns("ContractCustomer_CompanyCode").Value)
        Invoice.ContractCustomer_Code.SQLToVB(MyResult.rdoColumns("ContractCustomer_Code").Value)
        Invoice.PriceGroup.SQLToVB(MyResult.rdoColumns("PriceGroup"), GGlobal.MDB.BaseType)
        Invoice.Adjustment.SQLToVB(MyResult.rdoColumns("Adjustment"), GGlobal.MDB.BaseType)
        ' InformationAmount and TaxInformationAmount are read through .Value like the totals
        ' above, even though AddNewInvoice writes them through VBtoSQL.
        Invoice.InformationAmount.Value = MyResult.rdoColumns("InformationAmount").Value
        Invoice.TaxInformationAmount.Value = MyResult.rdoColumns("TaxInformationAmount").Value
        Invoice.LimitVoucher.SQLToVB(MyResult.rdoColumns("LimitVoucher"), GGlobal.MDB.BaseType)
        Invoice.IDateMode = MyResult.rdoColumns("IDateMode").Value
        ' The BAlreadySent column feeds IsAlreadySent, the same pairing used by AddNewInvoice and
        ' UpdateInvoice.
        Invoice.IsAlreadySent.SQLToVB(MyResult.rdoColumns("BAlreadySent"), MDB.BaseType)
    End Sub

    ''' <summary>
    ''' Sums InvoiceAmount over the customer's invoices that are not cancelled, and credit
    ''' invoices with negative amounts reduce the sum. SUM returns NULL when no row matches,
    ''' which leaves Amount at 0. Example: invoices of 200 and 50 and a credit of -30 give 220.
    ''' </summary>
    Public Function GetInvoiceTotal(ByRef ContractCustomer As GContractCustomer, ByRef Amount As GBDouble) As Boolean
        Dim ResultOK As Boolean
        Dim SqlCommand As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer

        ' Amount is set to 0 before the query runs, so it reads 0 both when no invoice matches and
        ' when the query fails.
        Amount.Value = 0
        SqlCommand = " SELECT SUM(InvoiceAmount) AS SAmount"
        SqlCommand = SqlCommand + " FROM Invoice"
        SqlCommand = SqlCommand + " WHERE ContractCustomer_CompanyCode " & ContractCustomer.CompanyCode.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND ContractCustomer_Code " & ContractCustomer.Code.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND (Status<>" & EInvoiceStatus.EISCancel & ")"
        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbR)
        If ResultOK Then
            ' An aggregate without GROUP BY returns exactly one row. The NULL check below is what
            ' decides whether Amount changes.
            If NbR > 0 Then
                If Not IsDBNull(MyResult.rdoColumns("SAmount").Value) Then Amount.Value = MyResult.rdoColumns("SAmount").Value
            End If
            ' The result set is closed only on the success path, inside the block that used it.
            MyResult.Close()
        End If
        GetInvoiceTotal = ResultOK
    End Function

    ''' <summary>
    ''' Follows the same rules as GetInvoiceTotal, but sums SaleAmount.
    ''' </summary>
    Public Function GetSaleAmountTotal(ByRef ContractCustomer As GContractCustomer, ByRef SaleAmount As GBDouble) As Boolean
        Dim ResultOK As Boolean
        Dim SqlCommand As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer

        ' SaleAmount is reset to 0 first, so a failed query leaves 0 as well.
        SaleAmount.Value = 0
        ' Example: SaleAmount values of 70 and 30 on two invoices that are not cancelled give 100.
        ' A cancelled invoice of 50 adds nothing.
        SqlCommand = " SELECT SUM(SaleAmount) AS SAmount"
        SqlCommand = SqlCommand + " FROM Invoice"
        SqlCommand = SqlCommand + " WHERE ContractCustomer_CompanyCode " & ContractCustomer.CompanyCode.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND ContractCustomer_Code " & ContractCustomer.Code.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND (Status<>" & EInvoiceStatus.EISCancel & ")"
        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbR)
        If ResultOK Then
            If NbR > 0 Then
                If Not IsDBNull(MyResult.rdoColumns("SAmount").Value) Then SaleAmount.Value = MyResult.rdoColumns("SAmount").Value
            End If
            MyResult.Close()
        End If
        GetSaleAmountTotal = ResultOK
    End Function

    ''' <summary>
    ''' Returns the highest balance the customer has ever owed. Invoices and payments are
    ''' replayed in date order, and after each row the balance is total invoiced minus total
    ''' paid so far. Only the peak of that balance is kept.
    ''' </summary>
    Public Function GetRemainMax(ByVal B2B As GCodeAndCompany, ByRef RemainMax As GBDouble) As Boolean
        Dim SqlCommand As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim ResultOK As Boolean
        Dim PrevAmount As Double
        ' SaleAmount and PaidAmount are running totals. As local Doubles they start at 0.
        Dim SaleAmount As Double
        Dim PaidAmount As Double
        Dim DateItem As GBDate
        Dim TotalRemain As Double


        ' PrevAmount is the running peak and starts at 0. A customer whose payments always
        ' cover the invoices therefore gets 0, never a negative figure.
        PrevAmount = 0

        ' The first half of the UNION reads invoices (MType 1), dated by ValidationDate.
        ' Cancelled invoices are left out, and negative invoice amounts lower the balance when
        ' they come.
        SqlCommand = "(SELECT InvoiceAmount as MAmount, ValidationDate as MDate, 1 as MType"
        SqlCommand += " FROM Invoice"
        ' New GBString wraps the plain code of B2B so that VBtoSQLEgal can build the comparison.
        SqlCommand += " WHERE ContractCustomer_Code" + New GBString(B2B.Code).VBtoSQLEgal
        SqlCommand += " AND ContractCustomer_CompanyCode" + New GBString(B2B.CompanyCode).VBtoSQLEgal
        SqlCommand += " AND (Status<>" & EInvoiceStatus.EISCancel & ")"
        SqlCommand += ")"

        ' UNION ALL keeps duplicate rows, so two equal payments on the same date both count toward
        ' PaidAmount.
        SqlCommand += " UNION ALL "

        ' The second half reads payments (MType 2), dated by PaymentDate. Only cash and cheque
        ' payments count toward the balance.
        SqlCommand += "(SELECT Amount as MAmount, PaymentDate as MDate, 2 as MType"
        SqlCommand += " FROM Payment"
        SqlCommand += " WHERE ContractCustomer_Code" + New GBString(B2B.Code).VBtoSQLEgal
        SqlCommand += " AND ContractCustomer_CompanyCode" + New GBString(B2B.CompanyCode).VBtoSQLEgal
        ' Payments are matched on the numbers of EPTPayment and EPTRePayment. Any other payment
        ' type never enters PaidAmount.
        SqlCommand += " AND PType IN (" & EPaymentType.EPTPayment & "," & EPaymentType.EPTRePayment & ")"
        SqlCommand += ")"

        ' Example: an invoice of 100 on the 1st, a payment of 60 on the 2nd and an invoice of
        ' 80 on the 3rd give balances 100, 40 and 120, so RemainMax is 120. Rows sharing a
        ' date come back in no fixed order, so when an invoice and a payment fall on the same
        ' day the peak depends on which is read first.
        SqlCommand += " ORDER BY MDate ASC"

        ' The NoNbr variant returns no row count, so the loop runs on EOF alone.
        ResultOK = MDB.ExecuteQueryWithResultNoNbr(SqlCommand, MyResult)
        If ResultOK Then
            DateItem = New GBDate
            Do While Not MyResult.EOF
                DateItem.SQLToVB(MyResult.rdoColumns("MDate").Value)
                ' Both halves return the amount under the same column name, and only MType
                ' tells them apart.
                If MyResult.rdoColumns("MType").Value = 1 Then
                    ' MAmount is added as read, with implicit conversion to Double. Rows with
                    ' MType 1 feed SaleAmount and every other row feeds PaidAmount.
                    SaleAmount = SaleAmount + MyResult.rdoColumns("MAmount").Value
                Else
                    PaidAmount = PaidAmount + MyResult.rdoColumns("MAmount").Value
                End If
                ' TotalRemain is the balance after this row. With 180 invoiced and 60 paid so far,
                ' it is 120.
                TotalRemain = SaleAmount - PaidAmount
                ' The test is strictly greater. A balance equal to the current peak leaves it
                ' unchanged, and a balance that never rises above 0 leaves the peak at 0.
                If TotalRemain > PrevAmount Then
                    PrevAmount = TotalRemain
                End If
                MyResult.MoveNext()
            Loop
            MyResult.Close()
        End If
        ' On a failed query RemainMax is still set, to 0, and False is returned.
        RemainMax.Value = PrevAmount
        GetRemainMax = ResultOK
    End Function

    ''' <summary>
    ''' Inserts one payment line for an invoice. Invoice_Code and Num come from the object, and
    ''' nothing here checks them against the Invoice table.
    ''' </summary>
    Public Function AddNewSalePaymentDetail(ByRef SalePaymentDetail As GSalePaymentDetail, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " INSERT INTO SalePaymentDetail (CompanyCode,Invoice_Code,Num,AccountingDate,OperationDate,PaymentTypeCode,Label,"
        SqlCommand = SqlCommand + "Amount,Voucher)"
        SqlCommand = SqlCommand + " VALUES (" + SalePaymentDetail.CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + SalePaymentDetail.Invoice_Code.VBtoSQL
        SqlCommand = SqlCommand + "," + CStr(SalePaymentDetail.Num)
        SqlCommand = SqlCommand + "," + SalePaymentDetail.AccountingDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + SalePaymentDetail.OperationDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        ' PaymentTypeCode is stored as a code string, while GetRemainMax filters the Payment table
        ' on a numeric PType.
        SqlCommand = SqlCommand + "," + SalePaymentDetail.PaymentTypeCode.VBtoSQL
        SqlCommand = SqlCommand + "," + SalePaymentDetail.Label.VBtoSQL
        SqlCommand = SqlCommand + "," + SalePaymentDetail.Amount.VBtoSQL
        SqlCommand = SqlCommand + "," + SalePaymentDetail.Voucher.VBtoSQL
        SqlCommand = SqlCommand + ")"
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "AddNewSalePaymentDetail"
            ' Info holds company, invoice code and Num, the three values that identify the line.
            GII.Error_Renamed.Info = SalePaymentDetail.CompanyCode.Value & " " & SalePaymentDetail.Invoice_Code.Value & " " & CStr(SalePaymentDetail.Num)
        End If
        AddNewSalePaymentDetail = ResultOK
    End Function

    ''' <summary>
    ''' Removes every payment line of the invoice by company and invoice code and leaves the header.
    ''' DeleteInvoice runs the same delete as one of its steps.
    ''' </summary>
    Public Function DeleteAllPaymentDetail(ByRef Invoice As GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        SqlCommand = ""
        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK = True Then
            ' The statement is built only after the transaction step succeeded. The execute step
            ' below checks the same flag.
            SqlCommand = "DELETE FROM SalePaymentDetail"
            SqlCommand = SqlCommand + " WHERE CompanyCode " + Invoice.CompanyCode.VBtoSQLEgal + " AND Invoice_Code " + Invoice.Code.VBtoSQLEgal
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        If GCommit = True Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If

        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "DeleteAllPaymentDetail"
            GII.Error_Renamed.Info = Invoice.CompanyCode.Value & " " & Invoice.Code.Value
        End If
        DeleteAllPaymentDetail = ResultOK
    End Function

    ''' <summary>
    ''' Stores the day count of one info-list item, keyed by company, list code and item code.
    ''' FindPaymentDateCalculation reads it back by the same three keys.
    ''' </summary>
    Public Function AddNewPaymentDateCalculation(ByRef InfoListItem As GInfoListItem, ByRef NbOfDays As Short, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " INSERT INTO PaymentDatecalculation (CompanyCode,InfoListItem_List,InfoListItem_Code,NbOfDays)"
        SqlCommand = SqlCommand + " VALUES (" + InfoListItem.CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + InfoListItem.InfoList_Code.VBtoSQL
        SqlCommand = SqlCommand + "," + InfoListItem.Code.VBtoSQL
        ' NbOfDays is a Short and is written as plain digits.
        SqlCommand = SqlCommand + "," + CStr(NbOfDays)
        SqlCommand = SqlCommand + ")"
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "AddNewPaymentDateCalculation"
            GII.Error_Renamed.Info = InfoListItem.CompanyCode.Value & " " & InfoListItem.Code.Value
        End If
        AddNewPaymentDateCalculation = ResultOK
    End Function

    ''' <summary>
    ''' Clears the table for every company, not just one. The DeleteAll methods for
    ''' StartPaymentDateCalculation, GroupConfig and MoreCommission do the same.
    ''' </summary>
    Public Function DeleteAllPaymentDateCalculation(ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        SqlCommand = ""
        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ' No WHERE clause is built, so every row of the table is removed.
            SqlCommand = "DELETE FROM PaymentDateCalculation "
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "DeleteAllPaymentDateCalculation"
            ' Info stays empty because a whole-table delete has no key to report.
            GII.Error_Renamed.Info = ""
        End If
        DeleteAllPaymentDateCalculation = ResultOK
    End Function

    ''' <summary>
    ''' Uses the same three keys as AddNewPaymentDateCalculation and stores the StartType enum as
    ''' its number instead of a day count.
    ''' </summary>
    Public Function AddNewStartPaymentDateCalculation(ByRef InfoListItem As GInfoListItem, ByRef StartType As EStartPaymentDateCalculation, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " INSERT INTO StartPaymentDateCalculation (CompanyCode,InfoListItem_List,InfoListItem_Code,StartType)"
        SqlCommand = SqlCommand + " VALUES (" + InfoListItem.CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + InfoListItem.InfoList_Code.VBtoSQL
        SqlCommand = SqlCommand + "," + InfoListItem.Code.VBtoSQL
        ' StartType is written as its number. FindStartPaymentDateCalculation reads it back
        ' through CShort.
        SqlCommand = SqlCommand + "," + CStr(StartType)
        SqlCommand = SqlCommand + ")"
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "AddNewStartPaymentDateCalculation"
            GII.Error_Renamed.Info = InfoListItem.CompanyCode.Value & " " & InfoListItem.Code.Value
        End If
        AddNewStartPaymentDateCalculation = ResultOK
    End Function

    Public Function DeleteAllStartPaymentDateCalculation(ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        SqlCommand = ""
        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ' Like DeleteAllPaymentDateCalculation, the statement has no WHERE clause.
            SqlCommand = "DELETE FROM StartPaymentDateCalculation "
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "DeleteAllStartPaymentDateCalculation"
            GII.Error_Renamed.Info = ""
        End If
        DeleteAllStartPaymentDateCalculation = ResultOK
    End Function

    ''' <summary>
    ''' Returns False, with NbOfDays untouched, when the item has no row. If several rows match,
    ''' the first one read is used.
    ''' </summary>
    Public Function FindPaymentDateCalculation(ByRef InfoListItem As GInfoListItem, ByRef NbOfDays As Short) As Boolean
        Dim SqlCommand As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbRows As Integer
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " SELECT NbOfDays"
        SqlCommand = SqlCommand + " FROM PaymentDateCalculation"
        SqlCommand = SqlCommand + " WHERE CompanyCode " & InfoListItem.CompanyCode.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND InfoListItem_List " & InfoListItem.InfoList_Code.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND InfoListItem_Code " & InfoListItem.Code.VBtoSQLEgal
        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbRows)
        If ResultOK Then
            If NbRows > 0 Then
                ' Only the first row is read. CShort converts the stored number and raises an
                ' overflow for a value outside the Short range.
                NbOfDays = CShort(MyResult.rdoColumns("NbOfDays").Value)
            Else
                ResultOK = False
            End If
            ' The result set is closed on both the found and the not-found paths.
            MyResult.Close()
        End If
        FindPaymentDateCalculation = ResultOK
    End Function

    ''' <summary>
    ''' Reads back the StartType stored by AddNewStartPaymentDateCalculation. No row gives False and
    ''' leaves StartType untouched, and with several rows the first one read is used.
    ''' </summary>
    Public Function FindStartPaymentDateCalculation(ByRef InfoListItem As GInfoListItem, ByRef StartType As EStartPaymentDateCalculation) As Boolean
        Dim SqlCommand As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbRows As Integer
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " SELECT StartType "
        SqlCommand = SqlCommand + " FROM StartPaymentDateCalculation "
        SqlCommand = SqlCommand + " WHERE CompanyCode " & InfoListItem.CompanyCode.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND InfoListItem_List " & InfoListItem.InfoList_Code.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND InfoListItem_Code " & InfoListItem.Code.VBtoSQLEgal
        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbRows)
        If ResultOK Then
            If NbRows > 0 Then
                ' StartType is read as a Short and converted to the enum, so a stored value
                ' outside the enum still loads.
                StartType = CShort(MyResult.rdoColumns("StartType").Value)
            Else
                ResultOK = False
            End If
            MyResult.Close()
        End If
        FindStartPaymentDateCalculation = ResultOK
    End Function

    ''' <summary>
    ''' Creates a group's invoice counter. Rows are keyed by group company and group code only;
    ''' GroupType_Code is not stored.
    ''' </summary>
    Public Function AddNewInvoiceCode(ByRef group As GGroup, ByRef InvoiceCode As GBString, ByRef GCommit As Boolean) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean

        ResultOK = True
        ' FindInvoiceCode and UpdateInvoiceCode locate the row by these same two columns. Groups
        ' that differ only in type therefore share one counter row.
        SqlCmd = " INSERT INTO GroupConfig (Group_CompanyCode,Group_Code,InvoiceCode)"
        SqlCmd = SqlCmd + " VALUES (" + group.CompanyCode.VBtoSQL
        SqlCmd = SqlCmd + "," + group.Code.VBtoSQL
        ' InvoiceCode is stored as given. This is where the counter text of a new group starts.
        SqlCmd = SqlCmd + "," + InvoiceCode.VBtoSQL
        SqlCmd = SqlCmd + ")"

        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "AddNewInvoiceCode"
            GII.Error_Renamed.Info = group.CompanyCode.Value & " " & group.Code.Value
        End If
        AddNewInvoiceCode = ResultOK
    End Function

    ''' <summary>
    ''' Overwrites the stored counter text of the group, found by group company and group code.
    ''' </summary>
    Public Function UpdateInvoiceCode(ByRef group As GGroup, ByRef InvoiceCode As GBString, ByRef GCommit As Boolean) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean

        ResultOK = True

        SqlCmd = " UPDATE GroupConfig SET InvoiceCode=" + InvoiceCode.VBtoSQL
        SqlCmd = SqlCmd + " WHERE Group_CompanyCode " & group.CompanyCode.VBtoSQLEgal
        ' The group type is not part of the condition, matching the two keys AddNewInvoiceCode
        ' stores.
        SqlCmd = SqlCmd + " AND Group_Code " & group.Code.VBtoSQLEgal

        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "UpdateInvoiceCode"
            GII.Error_Renamed.Info = group.CompanyCode.Value & " " & group.Code.Value
        End If
        UpdateInvoiceCode = ResultOK
    End Function

    Public Function DeleteAllInvoiceCode(ByRef GCommit As Boolean) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean

        SqlCmd = ""
        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ' With no WHERE clause, this removes the counter of every group.
            SqlCmd = "DELETE FROM GroupConfig"
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "DeleteallInvoiceCode"
            GII.Error_Renamed.Info = ""
        End If
        DeleteAllInvoiceCode = ResultOK
    End Function


    ''' <summary>
    ''' Deletes the adjustment accounts of one commission type across all companies.
    ''' </summary>
    Public Function DeleteAllAdjAccount(ByRef CType_Renamed As ECommissionType, ByRef GCommit As Boolean) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean

        SqlCmd = ""
        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ' Only CType limits the delete. Accounts of that type are removed for every company.
            SqlCmd = "DELETE FROM AdjAccount WHERE CType = " & CStr(CType_Renamed)
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "DeleteAllAdjAccount"
            GII.Error_Renamed.Info = ""
        End If
        DeleteAllAdjAccount = ResultOK
    End Function

    ''' <summary>
    ''' Reads a group's counter. No row or several rows fail with EFindInvoiceCode.
    ''' </summary>
    Public Function FindInvoiceCode(ByRef group As GGroup, ByRef InvoiceCode As GBString) As Boolean
        Dim SqlCmd As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer
        Dim ResultOK As Boolean

        ResultOK = True

        SqlCmd = " SELECT InvoiceCode "
        SqlCmd = SqlCmd + " FROM GroupConfig "
        SqlCmd = SqlCmd + " WHERE Group_CompanyCode " & group.CompanyCode.VBtoSQLEgal
        SqlCmd = SqlCmd + " AND Group_Code " & group.Code.VBtoSQLEgal

        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCmd, MyResult, NbR)

        If ResultOK Then
            If NbR <> 1 Then
                ' Info carries only the group code, without the group's company.
                GII.Error_Renamed.Init(MMessage, GDeclaration.EGIDomain.EGIDGMInvoice, Error_Renamed.EFindInvoiceCode, EErrorLevel.ELError, "GMInvoice", "FindInvoiceCode", group.Code.Value, "", 0, "")
                ResultOK = False
            Else
                ' The counter text is copied into InvoiceCode only when exactly one row matched.
                InvoiceCode.SQLToVB(MyResult.rdoColumns("InvoiceCode").Value)
            End If
            MyResult.Close()
        End If
        FindInvoiceCode = ResultOK
    End Function

    ''' <summary>
    ''' Expects exactly one account per company, commission type and tax code.
    ''' </summary>
    Public Function FindAdjAccount(ByRef CompanyCode As GBString, ByRef CType_Renamed As ECommissionType, ByRef TaxCode As GBString, ByRef AdjAccount As GAdjAccount) As Boolean
        Dim SqlCommand As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = "SELECT CompanyCode,CType,TaxCode,TicketCode,TicketMinUnit"
        SqlCommand = SqlCommand + " FROM AdjAccount"
        SqlCommand = SqlCommand + " WHERE CompanyCode " + CompanyCode.VBtoSQLEgal
        ' CType is matched as a number and TaxCode through VBtoSQLEgal, the same pair
        ' UpdateAdjAccount uses in its WHERE clause.
        SqlCommand = SqlCommand + " AND CType=" + CStr(CType_Renamed)
        SqlCommand = SqlCommand + " AND TaxCode " + TaxCode.VBtoSQLEgal

        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbR)
        If ResultOK Then
            If NbR <> 1 Then
                ' Info holds only the tax code, not the company or the commission type.
                GII.Error_Renamed.Init(MMessage, GDeclaration.EGIDomain.EGIDGMInvoice, Error_Renamed.EFindAdjAccount, EErrorLevel.ELError, "GMInvoice", "FindAdjAccount", TaxCode.Value, "", 0, "")
                ResultOK = False
            Else
                InitAdjAccount(MyResult, AdjAccount)
            End If
            MyResult.Close()
        End If
        FindAdjAccount = ResultOK
    End Function

    ''' <summary>
    ''' Fills an adjustment account from the current row. FindAdjAccount and both steps of the
    ''' ticket walk use it, and their selects share the same five columns.
    ''' </summary>
    Sub InitAdjAccount(ByRef result As GMDBResultSet, ByRef AdjAccount As GAdjAccount)
        AdjAccount.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        AdjAccount.CType_Renamed = result.rdoColumns("CType").Value
        AdjAccount.TaxCode.SQLToVB(result.rdoColumns("TaxCode").Value)
        AdjAccount.TicketCode.SQLToVB(result.rdoColumns("TicketCode").Value)
        AdjAccount.TicketMinUnit = result.rdoColumns("TicketMinUnit").Value
    End Sub

    ''' <summary>
    ''' Starts a walk over all adjustment accounts of a commission type, kept open in
    ''' resultTaxTicket; continue with FindNextTicketByTax. Starting again replaces the shared
    ''' result set, so only one such walk can run per GMInvoice instance.
    ''' </summary>
    Public Function FindFirstTicketByTax(ByRef CompanyCode As GBString, ByRef CType_Renamed As ECommissionType, ByRef AdjAccount As GAdjAccount) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean
        Dim AfterOne As Integer

        ResultOK = True
        SqlCmd = "SELECT CompanyCode,CType,TaxCode,TicketCode,TicketMinUnit"
        SqlCmd = SqlCmd + " FROM AdjAccount"
        SqlCmd = SqlCmd + " WHERE CompanyCode " + CompanyCode.VBtoSQLEgal
        ' Unlike FindAdjAccount, there is no TaxCode filter, so every tax code of the commission
        ' type is walked.
        SqlCmd = SqlCmd + " AND CType=" + CStr(CType_Renamed)

        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCmd, resultTaxTicket, AfterOne)
        If ResultOK Then
            ' AfterOne holds the row count, and any nonzero count reads as True.
            If AfterOne Then
                InitAdjAccount(resultTaxTicket, AdjAccount)
            Else
                ' With zero rows the set is closed here, and False tells the caller not to call
                ' FindNextTicketByTax.
                resultTaxTicket.Close()
                ResultOK = False
            End If
        End If
        FindFirstTicketByTax = ResultOK
    End Function

    ''' <summary>
    ''' Call this only after FindFirstTicketByTax returned True, and stop once it returns False.
    ''' The result set is closed when the end is reached; a caller that stops early leaves it
    ''' open.
    ''' </summary>
    Public Function FindNextTicketByTax(ByRef AdjAccount As GAdjAccount) As Boolean
        Dim ResultOK As Boolean

        ResultOK = True

        ' MoveNext runs before the EOF check, so the row already handed out by
        ' FindFirstTicketByTax is not returned again.
        resultTaxTicket.MoveNext()
        If resultTaxTicket.EOF Then
            resultTaxTicket.Close()
            ResultOK = False
        End If
        If ResultOK Then
            InitAdjAccount(resultTaxTicket, AdjAccount)
        End If
        FindNextTicketByTax = ResultOK
    End Function

    ''' <summary>
    ''' InternalRef is supplied by the caller, and together with CompanyCode it identifies the
    ''' row for update, find and delete.
    ''' </summary>
    Public Function AddNewAdjustmentOperation(ByRef AdjustmentOperation As GAdjustmentOperation, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " INSERT INTO AdjustmentOperation (CompanyCode,InternalRef,ContractCustomerCode,GroupCode,AccountingDate,Reference,Label,"
        SqlCommand = SqlCommand + " TaxRate,Amount,Voucher,Invoice_CompanyCode,Invoice_Code,CurrencyCode,TaxCode)"
        SqlCommand = SqlCommand + " VALUES (" + AdjustmentOperation.CompanyCode.VBtoSQL
        ' InternalRef is written through CStr. FindAdjustmentOperation receives it as a Double and
        ' compares it with =.
        SqlCommand = SqlCommand + "," + CStr(AdjustmentOperation.InternalRef)
        SqlCommand = SqlCommand + "," + AdjustmentOperation.ContractCustomerCode.VBtoSQL
        SqlCommand = SqlCommand + "," + AdjustmentOperation.GroupCode.VBtoSQL
        SqlCommand = SqlCommand + "," + AdjustmentOperation.AccountingDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + AdjustmentOperation.Reference.VBtoSQL
        SqlCommand = SqlCommand + "," + AdjustmentOperation.Label.VBtoSQL
        SqlCommand = SqlCommand + "," + AdjustmentOperation.TaxRate.VBtoSQL
        SqlCommand = SqlCommand + "," + AdjustmentOperation.Amount.VBtoSQL
        SqlCommand = SqlCommand + "," + AdjustmentOperation.Voucher.VBtoSQL
        ' Invoice_CompanyCode and Invoice_Code link the operation to an invoice.
        ' InvoicingAdjustmentOperation only picks operations whose Invoice_Code is NULL.
        SqlCommand = SqlCommand + "," + AdjustmentOperation.Invoice_CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + AdjustmentOperation.Invoice_Code.VBtoSQL
        ' CurrencyCode comes before TaxCode in both the column list and the values, so the order
        ' must be kept in step.
        SqlCommand = SqlCommand + "," + AdjustmentOperation.CurrencyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + AdjustmentOperation.TaxCode.VBtoSQL
        SqlCommand = SqlCommand + ")"
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "AddNewAdjustmentOperation"
            GII.Error_Renamed.Info = AdjustmentOperation.CompanyCode.Value & " " & CStr(AdjustmentOperation.InternalRef)
        End If
        AddNewAdjustmentOperation = ResultOK
    End Function

    Public Function UpdateAdjustmentOperation(ByRef AdjustmentOperation As GAdjustmentOperation, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " Update AdjustmentOperation set "
        ' Every column except CompanyCode and InternalRef is rewritten. Those two form the key in
        ' the WHERE clause.
        SqlCommand = SqlCommand + " AccountingDate=" + AdjustmentOperation.AccountingDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ", ContractCustomerCode=" + AdjustmentOperation.ContractCustomerCode.VBtoSQL
        SqlCommand = SqlCommand + ", GroupCode=" + AdjustmentOperation.GroupCode.VBtoSQL
        SqlCommand = SqlCommand + ", Reference=" + AdjustmentOperation.Reference.VBtoSQL
        SqlCommand = SqlCommand + ", Label=" + AdjustmentOperation.Label.VBtoSQL
        SqlCommand = SqlCommand + ", TaxRate=" + AdjustmentOperation.TaxRate.VBtoSQL
        SqlCommand = SqlCommand + ", Amount=" + AdjustmentOperation.Amount.VBtoSQL
        SqlCommand = SqlCommand + ", Voucher=" + AdjustmentOperation.Voucher.VBtoSQL
        SqlCommand = SqlCommand + ", Invoice_CompanyCode=" + AdjustmentOperation.Invoice_CompanyCode.VBtoSQL
        ' Writing Invoice_Code here links or relinks the operation to an invoice directly, outside
        ' InvoicingAdjustmentOperation and UnInvoicingAdjustmentOperation.
        SqlCommand = SqlCommand + ", Invoice_Code=" + AdjustmentOperation.Invoice_Code.VBtoSQL
        SqlCommand = SqlCommand + ", TaxCode=" + AdjustmentOperation.TaxCode.VBtoSQL
        SqlCommand = SqlCommand + ", CurrencyCode=" + AdjustmentOperation.CurrencyCode.VBtoSQL
        SqlCommand = SqlCommand + "  WHERE CompanyCode " + AdjustmentOperation.CompanyCode.VBtoSQLEgal
        SqlCommand = SqlCommand + "  AND InternalRef = " + CStr(AdjustmentOperation.InternalRef)
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "UpdateAdjustmentOperation"
            GII.Error_Renamed.Info = AdjustmentOperation.CompanyCode.Value & " " & CStr(AdjustmentOperation.InternalRef)
        End If
        UpdateAdjustmentOperation = ResultOK
    End Function

    ''' <summary>
    ''' Zero matches or several matches fail with EFindAdjustmentOperation, logged under the
    ''' class name GMTicketAdjustmentOperation.
    ''' </summary>
    Public Function FindAdjustmentOperation(ByRef CompanyCode As GBString, ByRef InternalRef As Double, ByRef AdjustmentOperation As GAdjustmentOperation) As Boolean
        Dim SqlCommand As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer

        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " SELECT CompanyCode,InternalRef,ContractCustomerCode,GroupCode,AccountingDate,Reference,Label,"
        SqlCommand = SqlCommand + " TaxRate,Amount,Voucher,Invoice_CompanyCode,Invoice_Code,TaxCode,CurrencyCode "
        SqlCommand = SqlCommand + " FROM AdjustmentOperation "
        SqlCommand = SqlCommand + " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal
        ' InternalRef is a Double turned into text with CStr. A whole number such as 42 prints as
        ' 42.
        SqlCommand = SqlCommand + " AND InternalRef=" + CStr(InternalRef)

        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbR)
        If ResultOK Then
            If NbR <> 1 Then
                GII.Error_Renamed.Init(MMessage, GDeclaration.EGIDomain.EGIDGMInvoice, Error_Renamed.EFindAdjustmentOperation, EErrorLevel.ELError, "GMTicketAdjustmentOperation", "FindAdjustmentOperation", CompanyCode.Value & " " & CStr(InternalRef), "", 0, "")
                ResultOK = False
            Else
                ' The single matching row is copied into AdjustmentOperation. On a mismatch the
                ' object keeps its previous values.
                InitAdjustmentOperation(MyResult, AdjustmentOperation)
            End If
        End If
        MyResult.Close()
        FindAdjustmentOperation = ResultOK
    End Function

    ''' <summary>
    ''' Reads by column name, so the column order of the select does not matter. Amount and TaxRate
    ''' are assigned through .Value and the rest go through SQLToVB.
    ''' </summary>
    Private Sub InitAdjustmentOperation(ByRef MyResult As GMDBResultSet, ByRef AdjustmentOperation As GAdjustmentOperation)
        AdjustmentOperation.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        AdjustmentOperation.ContractCustomerCode.SQLToVB(MyResult.rdoColumns("ContractCustomerCode").Value)
        AdjustmentOperation.GroupCode.SQLToVB(MyResult.rdoColumns("GroupCode").Value)
        AdjustmentOperation.InternalRef = MyResult.rdoColumns("InternalRef").Value
        AdjustmentOperation.AccountingDate.SQLToVB(MyResult.rdoColumns("AccountingDate").Value)
        AdjustmentOperation.Amount.Value = MyResult.rdoColumns("Amount").Value
        AdjustmentOperation.Invoice_Code.SQLToVB(MyResult.rdoColumns("Invoice_Code").Value)
        AdjustmentOperation.Invoice_CompanyCode.SQLToVB(MyResult.rdoColumns("Invoice_CompanyCode").Value)
        AdjustmentOperation.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        AdjustmentOperation.Reference.SQLToVB(MyResult.rdoColumns("Reference").Value)
        AdjustmentOperation.TaxRate.Value = MyResult.rdoColumns("TaxRate").Value
        AdjustmentOperation.Voucher.SQLToVB(MyResult.rdoColumns("Voucher").Value)
        AdjustmentOperation.TaxCode.SQLToVB(MyResult.rdoColumns("TaxCode").Value)
        AdjustmentOperation.CurrencyCode.SQLToVB(MyResult.rdoColumns("CurrencyCode").Value)
    End Sub

    Public Function DeleteAdjustmentOperation(ByRef AdjustmentOperation As GAdjustmentOperation, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        SqlCommand = ""
        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            SqlCommand = "DELETE FROM AdjustmentOperation"
            SqlCommand = SqlCommand + " WHERE CompanyCode " + AdjustmentOperation.CompanyCode.VBtoSQLEgal
            ' Company and InternalRef together identify the single row to remove, the same pair
            ' the update and the find use.
            SqlCommand = SqlCommand + " AND InternalRef=" + CStr(AdjustmentOperation.InternalRef)
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            ' Failures here are logged under the class name GMAdjustmentOperation, not GMInvoice.
            GII.Error_Renamed.Class = "GMAdjustmentOperation"
            GII.Error_Renamed.Method = "DeleteAdjustmentOperation"
            GII.Error_Renamed.Info = AdjustmentOperation.CompanyCode.Value & " " & CStr(AdjustmentOperation.InternalRef)
        End If
        DeleteAdjustmentOperation = ResultOK
    End Function

    ''' <summary>
    ''' Links this invoice to every adjustment operation that is not yet invoiced (Invoice_Code
    ''' IS NULL) and shares its company, customer code and group code. The operation's
    ''' AccountingDate must fall between StartDate and EndDate, both ends included.
    ''' </summary>
    Public Function InvoicingAdjustmentOperation(ByRef Invoice As GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer
        Dim ResultOK As Boolean
        Dim i As Short

        ResultOK = True
        ' Only the two key columns are selected, because each match is then updated by its key one
        ' statement at a time.
        SqlCommand = " SELECT CompanyCode,InternalRef "
        SqlCommand = SqlCommand + " FROM AdjustmentOperation "
        SqlCommand = SqlCommand + " WHERE CompanyCode " & Invoice.CompanyCode.VBtoSQLEgal
        ' DateTimeVBtoSQL is used here, so both bounds carry their time of day.
        SqlCommand = SqlCommand + " AND AccountingDate >= " + Invoice.StartDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + " AND AccountingDate <= " + Invoice.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + " AND ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND Invoice_Code IS NULL "
        ' Example: an invoice with StartDate day 1 at 00:00 and EndDate day 31 at 23:59 takes
        ' every operation of its customer and group whose AccountingDate falls between those two
        ' instants.
        SqlCommand = SqlCommand + " AND GroupCode " & Invoice.Group_Code.VBtoSQLEgal

        ' The select runs before the transaction is opened. Its result is carried into the
        ' transaction step through the And below.
        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbR)

        If GCommit Then
            ' And combines the two results. A failed select makes ResultOK False even when
            ' BeginTransaction succeeds, so no update statement is run.
            ResultOK = GGlobal.MDB.BeginTransaction() And ResultOK
        End If
        ' Each operation is updated by its own key, one statement per row. Once a statement
        ' fails, the remaining statements are skipped, but the loop still walks the result
        ' set.
        For i = 0 To NbR - 1
            SqlCommand = "UPDATE AdjustmentOperation set Invoice_Code=" + Invoice.Code.VBtoSQL
            ' Both link columns are written from the invoice, so the operation ends up pointing at
            ' exactly this invoice's company and code.
            SqlCommand = SqlCommand + ", Invoice_CompanyCode=" + Invoice.CompanyCode.VBtoSQL
            ' Trim drops padding spaces from the value read back before it is quoted again for
            ' the WHERE clause.
            SqlCommand = SqlCommand + " WHERE CompanyCode = " + New GBString(Trim(MyResult.rdoColumns("CompanyCode").Value)).VBtoSQL
            ' InternalRef is appended as read, with & turning it into text.
            SqlCommand = SqlCommand & " AND InternalRef = " & MyResult.rdoColumns("InternalRef").Value
            If ResultOK Then
                ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
            End If
            MyResult.MoveNext()
        Next i
        If MyResult IsNot Nothing Then MyResult.Close()

        If GCommit Then
            ' The transaction is ended with the combined result of the select, the begin step and
            ' every update that ran.
            GGlobal.MDB.EndTransaction(ResultOK)
        End If

        InvoicingAdjustmentOperation = ResultOK
    End Function

    ''' <summary>
    ''' Clears the invoice link on every operation tied to this invoice, so that
    ''' InvoicingAdjustmentOperation can pick them up again.
    ''' </summary>
    Public Function UnInvoicingAdjustmentOperation(ByRef Invoice As GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean = True

        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        ' The WHERE clause matches on Invoice_CompanyCode rather than CompanyCode. Every operation
        ' linked to this invoice is cleared whatever its own company.
        SqlCommand = " UPDATE AdjustmentOperation SET Invoice_Code = NULL,Invoice_CompanyCode = NULL "
        SqlCommand = SqlCommand + " WHERE Invoice_CompanyCode " + Invoice.CompanyCode.VBtoSQLEgal
        SqlCommand = SqlCommand + " AND Invoice_Code " + Invoice.Code.VBtoSQLEgal
        ' The update runs only when the begin step succeeded, or at once when GCommit is False.
        If ResultOK Then ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If

        UnInvoicingAdjustmentOperation = ResultOK
    End Function

    ''' <summary>
    ''' Finds the validated invoice of the customer (and of the group, when one is given) with
    ''' the latest EndDate. It returns that invoice's Code, and its StartDate in LDate.
    ''' </summary>
    Public Function FindLastInvoiceDateBeforeMe(ByRef CCCompanyCode As GBString, ByRef CCCode As GBString, ByRef InvoiceCode As GBString, ByRef group As GGroup, ByRef InvType As GDeclaration.EInvoiceType, ByRef Code As GBString, ByRef LDate As GBDate) As Boolean
        Dim SqlCommand As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer

        Dim ResultOK As Boolean

        ResultOK = True

        SqlCommand = "SELECT Code, StartDate"
        SqlCommand += " FROM Invoice "
        SqlCommand += " WHERE ContractCustomer_CompanyCode " & CCCompanyCode.VBtoSQLEgal
        SqlCommand += " AND ContractCustomer_Code " & CCCode.VBtoSQLEgal
        If Not group Is Nothing Then
            SqlCommand += " AND Group_CompanyCode " & group.CompanyCode.VBtoSQLEgal
            SqlCommand += " AND Group_Type " & group.GroupType_Code.VBtoSQLEgal
            SqlCommand += " AND Group_Code " & group.Code.VBtoSQLEgal
        End If
        ' Only validated invoices are considered, in the outer query and again in the subquery
        ' below.
        SqlCommand += " AND (Status=" & EInvoiceStatus.EISValid & ")"
        ' Example: InvType EITContractDiscount gives (IType = contract discount OR IType =
        ' ticket), EITStandard gives (standard OR information), and any other type gives a single
        ' test.
        SqlCommand += " AND ((IType=" & CStr(InvType) & ")"
        ' A contract-discount search also counts ticket invoices, and a standard search also
        ' counts information invoices.
        If InvType = EInvoiceType.EITContractDiscount Then
            SqlCommand += " OR (IType=" & CStr(EInvoiceType.EITTicket) & ")"
        End If
        If InvType = EInvoiceType.EITStandard Then
            SqlCommand += " OR (IType=" & CStr(EInvoiceType.EITInvoiceInfo) & ")"
        End If
        ' This parenthesis closes the IType alternatives, so the OR terms stay inside them and do
        ' not escape the customer and status filters.
        SqlCommand += ")"
        ' The subquery repeats the outer filters, so the latest EndDate is taken over the same
        ' set of invoices. If several invoices share that EndDate, the first row read is
        ' returned.
        SqlCommand += " AND EndDate= (SELECT Max(EndDate) FROM Invoice"
        SqlCommand += " WHERE ContractCustomer_CompanyCode " & CCCompanyCode.VBtoSQLEgal
        SqlCommand += " AND ContractCustomer_Code " & CCCode.VBtoSQLEgal
        If Not group Is Nothing Then
            SqlCommand += " AND Group_CompanyCode " & group.CompanyCode.VBtoSQLEgal
            SqlCommand += " AND Group_Type " & group.GroupType_Code.VBtoSQLEgal
            SqlCommand += " AND Group_Code " & group.Code.VBtoSQLEgal
        End If
        SqlCommand += " AND (Status=" & EInvoiceStatus.EISValid & ")"
        SqlCommand += " AND ((IType=" & CStr(InvType) & ") "
        If InvType = EInvoiceType.EITContractDiscount Then
            SqlCommand += " OR (IType=" & CStr(EInvoiceType.EITTicket) & ")"
        End If
        If InvType = EInvoiceType.EITStandard Then
            SqlCommand += " OR (IType=" & CStr(EInvoiceType.EITInvoiceInfo) & ")"
        End If
        SqlCommand += "))"
        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCommand, MyResult, NbR)
        ' Zero rows count as failure, which leaves Code and LDate as they were.
        ResultOK = ResultOK And NbR > 0
        If ResultOK Then
            ' Only the first row is read. Code comes from the same row whose StartDate fills
            ' LDate.
            Code.SQLToVB(MyResult.rdoColumns("Code").Value)
            LDate.Value = MyResult.rdoColumns("StartDate").Value
        End If
        MyResult.Close()

        FindLastInvoiceDateBeforeMe = ResultOK
    End Function

    ''' <summary>
    ''' Inserts one information line. Company, invoice code and Num are the key that
    ''' UpdateAdjustmentInformationDetail later uses.
    ''' </summary>
    Public Function AddNewInformationDetail(ByRef InformationDetail As GInformationDetail, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCommand = " INSERT INTO InformationDetail (CompanyCode,Invoice_Code,IDType,Num,InformationDate,"
        SqlCommand = SqlCommand + "Reference,Label,Quantity,UnitPrice,TaxRate,Amount,Voucher,Adjustment)"
        SqlCommand = SqlCommand + " VALUES (" + InformationDetail.CompanyCode.VBtoSQL
        SqlCommand = SqlCommand + "," + InformationDetail.Invoice_Code.VBtoSQL
        SqlCommand = SqlCommand + "," + CStr(InformationDetail.IDType)
        SqlCommand = SqlCommand + "," + CStr(InformationDetail.Num)
        SqlCommand = SqlCommand + "," + InformationDetail.InformationDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + "," + InformationDetail.Reference.VBtoSQL
        SqlCommand = SqlCommand + "," + InformationDetail.Label.VBtoSQL
        SqlCommand = SqlCommand + "," + InformationDetail.Quantity.VBtoSQL
        SqlCommand = SqlCommand + "," + InformationDetail.UnitPrice.VBtoSQL
        SqlCommand = SqlCommand + "," + InformationDetail.TaxRate.VBtoSQL
        SqlCommand = SqlCommand + "," + InformationDetail.Amount.VBtoSQL
        SqlCommand = SqlCommand + "," + InformationDetail.Voucher.VBtoSQL
        ' Adjustment is written from the object. FindFirstInformationDetailByCustomer only walks
        ' lines where it is False.
        SqlCommand = SqlCommand + "," + InformationDetail.Adjustment.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCommand = SqlCommand + ")"
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "AddNewInformationDetail"
            GII.Error_Renamed.Info = InformationDetail.CompanyCode.Value & " " & InformationDetail.Invoice_Code.Value & " " & CStr(InformationDetail.Num)
        End If
        AddNewInformationDetail = ResultOK
    End Function

    ''' <summary>
    ''' Removes every information line of the invoice by company and invoice code. DeleteInvoice
    ''' runs the same delete, and ChangeInvoiceCode moves the same rows.
    ''' </summary>
    Public Function DeleteAllInformationDetail(ByRef Invoice As GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        SqlCommand = ""
        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            SqlCommand = "DELETE FROM InformationDetail"
            SqlCommand = SqlCommand + " WHERE CompanyCode " + Invoice.CompanyCode.VBtoSQLEgal + " AND Invoice_Code " + Invoice.Code.VBtoSQLEgal
        End If

        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
        End If
        If GCommit = True Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "DeleteAllInformationDetail"
            GII.Error_Renamed.Info = Invoice.CompanyCode.Value & " " & Invoice.Code.Value
        End If
        DeleteAllInformationDetail = ResultOK
    End Function


    ''' <summary>
    ''' Starts a walk over the company's information lines not yet marked as adjusted, kept in
    ''' resultInfoDetail; continue with FindNextInformationDetailByCustomer. Lines come ordered
    ''' by customer code and then tax rate, so totals per customer and rate can be built by
    ''' watching CustomerCode change.
    ''' </summary>
    Public Function FindFirstInformationDetailByCustomer(ByRef CompanyCode As GBString, ByRef InfoDetail As GInformationDetail, ByRef CustomerCode As GBString) As Boolean
        ' AfterOne holds False and is used only to write the Adjustment filter in the database's
        ' Boolean form.
        Dim AfterOne As New GBBoolean
        Dim ResultOK As Boolean
        Dim SqlCmd As String

        AfterOne.Value = False
        ResultOK = True

        SqlCmd = "SELECT ID.CompanyCode,ID.Invoice_Code,ID.IDType,ID.Num,ID.InformationDate,"
        SqlCmd = SqlCmd + "ID.Reference,ID.Label,ID.Quantity,ID.UnitPrice,ID.TaxRate,ID.Amount,"
        SqlCmd = SqlCmd + "ID.Voucher,ID.Adjustment,I.ContractCustomer_Code"
        ' Header and lines are joined with the join conditions in WHERE, so a line whose invoice
        ' header is missing does not appear.
        SqlCmd = SqlCmd + " FROM InformationDetail AS ID,Invoice AS I"
        SqlCmd = SqlCmd + " WHERE ID.CompanyCode " + CompanyCode.VBtoSQLEgal
        SqlCmd = SqlCmd + " AND ID.Invoice_Code = I.Code AND ID.CompanyCode = I.CompanyCode"
        SqlCmd = SqlCmd + " AND ID.Adjustment = " + AfterOne.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCmd = SqlCmd + " ORDER BY I.ContractCustomer_Code,ID.TaxRate"

        ' The NoNbr variant returns no row count, so whether rows came back is tested through EOF.
        ResultOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SqlCmd, resultInfoDetail)
        If ResultOK And resultInfoDetail IsNot Nothing And Not resultInfoDetail.EOF Then
            InitInformationDetail(resultInfoDetail, InfoDetail)
            ' CustomerCode comes from the joined invoice header, not from the information line,
            ' which has no customer column here.
            CustomerCode.SQLToVB(resultInfoDetail.rdoColumns("ContractCustomer_Code").Value)
        Else
            resultInfoDetail.Close()
            ResultOK = False
        End If
        FindFirstInformationDetailByCustomer = ResultOK
    End Function

    ''' <summary>
    ''' Closes the result set on reaching the end, the same as FindNextTicketByTax.
    ''' </summary>
    Public Function FindNextInformationDetailByCustomer(ByRef InfoDetail As GInformationDetail, ByRef CustomerCode As GBString) As Boolean
        Dim ResultOK As Boolean

        ResultOK = True
        ' MoveNext runs before the EOF check, so the first row, already handed out by FindFirst,
        ' is skipped here.
        resultInfoDetail.MoveNext()
        If resultInfoDetail.EOF Then
            resultInfoDetail.Close()
            ResultOK = False
        End If
        If ResultOK Then
            InitInformationDetail(resultInfoDetail, InfoDetail)
            CustomerCode.SQLToVB(resultInfoDetail.rdoColumns("ContractCustomer_Code").Value)
        End If
        FindNextInformationDetailByCustomer = ResultOK
    End Function

    ''' <summary>
    ''' Public, and reads only the information-line columns. The walk reads ContractCustomer_Code
    ''' separately after calling it.
    ''' </summary>
    Public Sub InitInformationDetail(ByRef resultInfoDetail As GMDBResultSet, ByRef InfoDetail As GInformationDetail)
        InfoDetail.CompanyCode.SQLToVB(resultInfoDetail.rdoColumns("CompanyCode").Value)
        InfoDetail.Invoice_Code.SQLToVB(resultInfoDetail.rdoColumns("Invoice_Code").Value)
        InfoDetail.IDType = resultInfoDetail.rdoColumns("IDType").Value
        InfoDetail.Num = resultInfoDetail.rdoColumns("Num").Value
        InfoDetail.InformationDate.SQLToVB(resultInfoDetail.rdoColumns("InformationDate").Value)
        InfoDetail.Reference.SQLToVB(resultInfoDetail.rdoColumns("Reference").Value)
        InfoDetail.Label.SQLToVB(resultInfoDetail.rdoColumns("Label").Value)
        InfoDetail.Quantity.Value = resultInfoDetail.rdoColumns("Quantity").Value
        InfoDetail.UnitPrice.Value = resultInfoDetail.rdoColumns("UnitPrice").Value
        InfoDetail.TaxRate.Value = resultInfoDetail.rdoColumns("TaxRate").Value
        InfoDetail.Amount.Value = resultInfoDetail.rdoColumns("Amount").Value
        InfoDetail.Voucher.SQLToVB(resultInfoDetail.rdoColumns("Voucher").Value)
        InfoDetail.Adjustment.SQLToVB(resultInfoDetail.rdoColumns("Adjustment"), GGlobal.MDB.BaseType)
    End Sub

    ''' <summary>
    ''' Sets the Adjustment flag of one information line, identified by company, invoice code
    ''' and Num. Once the flag is True, the line no longer appears in
    ''' FindFirstInformationDetailByCustomer.
    ''' </summary>
    Public Function UpdateAdjustmentInformationDetail(ByRef InfoDetail As GInformationDetail, ByRef Adj As GBBoolean, ByRef GCommit As Boolean) As Boolean
        Dim ResultOK As Boolean
        Dim SqlCmd As String

        ResultOK = True
        SqlCmd = "UPDATE InformationDetail SET Adjustment=" + Adj.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCmd = SqlCmd + " WHERE CompanyCode " + InfoDetail.CompanyCode.VBtoSQLEgal
        SqlCmd = SqlCmd + " AND Invoice_Code " + InfoDetail.Invoice_Code.VBtoSQLEgal
        ' Num is compared as a number together with company and invoice code, so exactly one line
        ' of one invoice is targeted.
        SqlCmd = SqlCmd + " AND Num=" + CStr(InfoDetail.Num)
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If

        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "UpdateAdjustmentInformationDetail"
            ' Info joins company, invoice code and Num with dashes.
            GII.Error_Renamed.Info = InfoDetail.CompanyCode.Value & "-" & InfoDetail.Invoice_Code.Value & "-" & CStr(InfoDetail.Num)
        End If
        UpdateAdjustmentInformationDetail = ResultOK
    End Function

    ''' <summary>
    ''' Walks the detail lines of invoices that are not yet adjusted. The adjustment flag read
    ''' is the invoice header's, not the line's, so a whole invoice drops out at once when it is
    ''' marked. Validated limits the walk to validated invoices.
    ''' </summary>
    Public Function FindFirstInvoiceDetailByCustomer(ByVal CompanyCode As GBString, ByRef InvoiceDetail As GInvoiceDetail, ByRef CustomerCode As GBString, ByVal Validated As Boolean) As Boolean

        Dim ResultOK As Boolean
        Dim SqlCmd As String

        ResultOK = True

        SqlCmd = "SELECT ID.CompanyCode,ID.Invoice_Code,ID.IDType,ID.Num,ID.AccountingDate,"
        SqlCmd += "ID.Reference,ID.Label,ID.Quantity,ID.UnitPrice,ID.TaxRate,ID.Amount,"
        ' Adjustment in this select comes from the invoice alias I, not from the line.
        ' InitInvoiceDetail does not read it.
        SqlCmd += "ID.Voucher,I.Adjustment,ID.PriceGroup_Code,ID.PriceGroup_CompanyCode,I.ContractCustomer_Code"
        SqlCmd += " FROM InvoiceDetail AS ID,Invoice AS I"
        SqlCmd += " WHERE ID.CompanyCode " + CompanyCode.VBtoSQLEgal
        SqlCmd += " AND ID.Invoice_Code = I.Code AND ID.CompanyCode = I.CompanyCode"
        ' New GBBoolean(False) writes the filter value in the database's Boolean form, the same
        ' way FalseValue does elsewhere.
        SqlCmd += " AND I.Adjustment = " + New GBBoolean(False).VBtoSQL(GGlobal.MDB.BaseType)
        ' With Validated False, invoices of every status, cancelled ones included, are walked as
        ' long as they are not adjusted.
        If Validated Then SqlCmd += " AND Status=" + CStr(GDeclaration.EInvoiceStatus.EISValid)
        ' Rows are ordered by customer code and then tax rate, so a caller can total per
        ' customer and rate by watching CustomerCode change.
        SqlCmd = SqlCmd + " ORDER BY I.ContractCustomer_Code,ID.TaxRate"

        ' The result goes into the shared resultInvoiceDetail, which replaces any walk of this
        ' kind still open on the instance.
        ResultOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SqlCmd, resultInvoiceDetail)
        If ResultOK And resultInvoiceDetail IsNot Nothing And Not resultInvoiceDetail.EOF Then
            InitInvoiceDetail(resultInvoiceDetail, InvoiceDetail)
            ' CustomerCode comes from the invoice header in the join.
            CustomerCode.SQLToVB(resultInvoiceDetail.rdoColumns("ContractCustomer_Code").Value)
        Else
            resultInvoiceDetail.Close()
            ResultOK = False
        End If
        FindFirstInvoiceDetailByCustomer = ResultOK
    End Function

    Public Function FindNextInvoiceDetailByCustomer(ByRef InvoiceDetail As GInvoiceDetail, ByRef CustomerCode As GBString) As Boolean
        Dim ResultOK As Boolean

        ResultOK = True
        ' Follows the same end-of-walk rule as the other FindNext methods: the set is closed at
        ' EOF and False is returned.
        resultInvoiceDetail.MoveNext()
        If resultInvoiceDetail.EOF Then
            resultInvoiceDetail.Close()
            ResultOK = False
        End If
        If ResultOK Then
            InitInvoiceDetail(resultInvoiceDetail, InvoiceDetail)
            CustomerCode.SQLToVB(resultInvoiceDetail.rdoColumns("ContractCustomer_Code").Value)
        End If
        FindNextInvoiceDetailByCustomer = ResultOK
    End Function

    ''' <summary>
    ''' OperationDate is not in the walk's select and is not read here. It keeps whatever value the
    ''' object already held.
    ''' </summary>
    Private Sub InitInvoiceDetail(ByRef resultInvoiceDetail As GMDBResultSet, ByRef InvoiceDetail As GInvoiceDetail)
        InvoiceDetail.CompanyCode.SQLToVB(resultInvoiceDetail.rdoColumns("CompanyCode").Value)
        InvoiceDetail.Invoice_Code.SQLToVB(resultInvoiceDetail.rdoColumns("Invoice_Code").Value)
        InvoiceDetail.IDType = resultInvoiceDetail.rdoColumns("IDType").Value
        InvoiceDetail.Num = resultInvoiceDetail.rdoColumns("Num").Value
        InvoiceDetail.AccountingDate.SQLToVB(resultInvoiceDetail.rdoColumns("AccountingDate").Value)
        InvoiceDetail.Reference.SQLToVB(resultInvoiceDetail.rdoColumns("Reference").Value)
        InvoiceDetail.Label.SQLToVB(resultInvoiceDetail.rdoColumns("Label").Value)
        InvoiceDetail.Quantity.Value = resultInvoiceDetail.rdoColumns("Quantity").Value
        InvoiceDetail.UnitPrice.Value = resultInvoiceDetail.rdoColumns("UnitPrice").Value
        InvoiceDetail.TaxRate.Value = resultInvoiceDetail.rdoColumns("TaxRate").Value
        InvoiceDetail.Amount.Value = resultInvoiceDetail.rdoColumns("Amount").Value
        InvoiceDetail.Voucher.SQLToVB(resultInvoiceDetail.rdoColumns("Voucher").Value)
        InvoiceDetail.PriceGroup_CompanyCode.SQLToVB(resultInvoiceDetail.rdoColumns("PriceGroup_CompanyCode").Value)
        InvoiceDetail.PriceGroup_Code.SQLToVB(resultInvoiceDetail.rdoColumns("PriceGroup_Code").Value)
    End Sub

    ''' <summary>
    ''' Sets the flag on the whole invoice that owns this line, not on the line alone.
    ''' </summary>
    Public Function UpdateInvoiceAdjust(ByVal InvoiceDetail As GInvoiceDetail, ByVal Adj As GBBoolean, ByVal GCommit As Boolean) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean

        ResultOK = True
        ' Its arguments are ByVal. The statement matches UpdateInvoiceAdjustment, with the invoice
        ' key taken from the line's company and Invoice_Code.
        SqlCmd = "UPDATE Invoice SET Adjustment=" + Adj.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCmd += " WHERE CompanyCode " + InvoiceDetail.CompanyCode.VBtoSQLEgal
        SqlCmd += " AND Code " + InvoiceDetail.Invoice_Code.VBtoSQLEgal
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If

        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If

        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "UpdateInvoiceAdjust"
            GII.Error_Renamed.Info = InvoiceDetail.CompanyCode.Value & "-" & InvoiceDetail.Invoice_Code.Value
        End If
        Return ResultOK
    End Function

    ''' <summary>
    ''' Sets Adjustment on the header found by the object's company and code. A True flag removes
    ''' the invoice's lines from the next FindFirstInvoiceDetailByCustomer walk.
    ''' </summary>
    Public Function UpdateInvoiceAdjustment(ByRef Invoice As GInvoice, ByRef Adj As GBBoolean, ByRef GCommit As Boolean) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean

        ResultOK = True
        SqlCmd = "UPDATE Invoice SET Adjustment=" + Adj.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCmd = SqlCmd + " WHERE CompanyCode " + Invoice.CompanyCode.VBtoSQLEgal
        SqlCmd = SqlCmd + " AND Code " + Invoice.Code.VBtoSQLEgal
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If

        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If

        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "UpdateInvoiceAdjustment"
            GII.Error_Renamed.Info = Invoice.CompanyCode.Value & "-" & Invoice.Code.Value
        End If
        UpdateInvoiceAdjustment = ResultOK
    End Function

    Public Function AddNewMoreCommission(ByRef MoreCommission As GMoreCommission, ByRef GCommit As Boolean) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean

        ResultOK = True

        SqlCmd = " INSERT INTO MoreCommission (CompanyCode,InternalRef,ContractCustomerCode,"
        SqlCmd = SqlCmd + "InformationDate,Reference,Label,TaxRate,Amount,SaleAmount,MonthAmount,"
        SqlCmd = SqlCmd + "DiscountByPeriod,Adjustment)"
        SqlCmd = SqlCmd + " VALUES (" + MoreCommission.CompanyCode.VBtoSQL
        ' InternalRef is written as a number. UpdateAdjustmentMoreCommission matches it together
        ' with company and customer code.
        SqlCmd = SqlCmd + "," & CStr(MoreCommission.InternalRef)
        SqlCmd = SqlCmd + "," + MoreCommission.ContractCustomerCode.VBtoSQL
        SqlCmd = SqlCmd + "," + MoreCommission.InformationDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SqlCmd = SqlCmd + "," + MoreCommission.Reference.VBtoSQL
        SqlCmd = SqlCmd + "," + MoreCommission.Label.VBtoSQL
        SqlCmd = SqlCmd + "," + MoreCommission.TaxRate.VBtoSQL
        SqlCmd = SqlCmd + "," + MoreCommission.Amount.VBtoSQL
        SqlCmd = SqlCmd + "," + MoreCommission.SaleAmount.VBtoSQL
        SqlCmd = SqlCmd + "," + MoreCommission.MonthAmount.VBtoSQL
        SqlCmd = SqlCmd + "," + MoreCommission.DiscountByPeriod.VBtoSQL
        ' Adjustment is written from the object. FindFirstMoreCommission only walks rows where it
        ' is False.
        SqlCmd = SqlCmd + "," + MoreCommission.Adjustment.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCmd = SqlCmd + ")"

        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "AddNewMoreCommission"
            GII.Error_Renamed.Info = MoreCommission.CompanyCode.Value & " " & MoreCommission.ContractCustomerCode.Value
        End If
        AddNewMoreCommission = ResultOK
    End Function

    Public Function DeleteAllMoreCommission(ByRef GCommit As Boolean) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean

        SqlCmd = ""
        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ' With no WHERE clause, every company's extra commissions are removed.
            SqlCmd = "DELETE FROM MoreCommission"
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "DeleteAllMoreCommission"
            GII.Error_Renamed.Info = ""
        End If
        DeleteAllMoreCommission = ResultOK
    End Function

    ''' <summary>
    ''' The row is found by company, InternalRef and customer code together.
    ''' </summary>
    Public Function UpdateAdjustmentMoreCommission(ByRef MoreCommission As GMoreCommission, ByRef Adj As GBBoolean, ByRef GCommit As Boolean) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean

        ResultOK = True

        SqlCmd = "UPDATE MoreCommission SET Adjustment=" + Adj.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCmd = SqlCmd + " WHERE CompanyCode " + MoreCommission.CompanyCode.VBtoSQLEgal
        ' InternalRef is compared as a number, next to the two code columns that VBtoSQLEgal
        ' builds.
        SqlCmd = SqlCmd + " AND InternalRef = " + CStr(MoreCommission.InternalRef)
        SqlCmd = SqlCmd + " AND ContractCustomerCode " + MoreCommission.ContractCustomerCode.VBtoSQLEgal
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If

        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "UpdateAdjustmentMoreCommission"
            GII.Error_Renamed.Info = MoreCommission.CompanyCode.Value & "-" & MoreCommission.ContractCustomerCode.Value
        End If
        UpdateAdjustmentMoreCommission = ResultOK
    End Function


    ''' <summary>
    ''' Walks the company's extra commissions not yet marked as adjusted, ordered by customer
    ''' code and kept in resultMoreComm; continue with FindNextMoreCommission.
    ''' </summary>
    Public Function FindFirstMoreCommission(ByRef CompanyCode As GBString, ByRef MoreComm As GMoreCommission) As Boolean
        Dim FalseValue As New GBBoolean
        Dim ResultOK As Boolean
        Dim SqlCmd As String

        FalseValue.Value = False
        ResultOK = True

        SqlCmd = "SELECT CompanyCode,InternalRef,ContractCustomerCode,InformationDate,Reference,"
        SqlCmd = SqlCmd + "Label,TaxRate,Amount,SaleAmount,MonthAmount,DiscountByPeriod,Adjustment"
        SqlCmd = SqlCmd + " FROM MoreCommission"
        SqlCmd = SqlCmd + " WHERE CompanyCode " + CompanyCode.VBtoSQLEgal
        SqlCmd = SqlCmd + " AND Adjustment = " + FalseValue.VBtoSQL(GGlobal.MDB.BaseType)
        ' Rows are ordered by customer code only, so rows of the same customer come back in no
        ' fixed order among themselves.
        SqlCmd = SqlCmd + " ORDER BY ContractCustomerCode"

        ResultOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SqlCmd, resultMoreComm)
        ' A walk that starts on an empty result closes the set here and returns False, so
        ' FindNextMoreCommission must not be called.
        If ResultOK And Not resultMoreComm Is Nothing And Not resultMoreComm.EOF Then
            InitMoreCommission(resultMoreComm, MoreComm)
        Else
            resultMoreComm.Close()
            ResultOK = False
        End If
        FindFirstMoreCommission = ResultOK
    End Function

    Public Function FindNextMoreCommission(ByRef MoreComm As GMoreCommission) As Boolean
        Dim ResultOK As Boolean

        ResultOK = True
        ' MoveNext comes first, so the row handed out by FindFirstMoreCommission is not returned
        ' twice.
        resultMoreComm.MoveNext()
        If resultMoreComm.EOF Then
            resultMoreComm.Close()
            ResultOK = False
        End If
        If ResultOK = True Then
            InitMoreCommission(resultMoreComm, MoreComm)
        End If
        FindNextMoreCommission = ResultOK
    End Function

    Public Sub InitMoreCommission(ByRef resultMoreComm As GMDBResultSet, ByRef MoreComm As GMoreCommission)
        MoreComm.CompanyCode.SQLToVB(resultMoreComm.rdoColumns("CompanyCode").Value)
        MoreComm.InternalRef = resultMoreComm.rdoColumns("InternalRef").Value
        MoreComm.ContractCustomerCode.SQLToVB(resultMoreComm.rdoColumns("ContractCustomerCode").Value)
        ' InformationDate is assigned through .Value, while the other date readers in this class
        ' use SQLToVB.
        MoreComm.InformationDate.Value = resultMoreComm.rdoColumns("InformationDate").Value
        MoreComm.Reference.SQLToVB(resultMoreComm.rdoColumns("Reference").Value)
        MoreComm.Label.SQLToVB(resultMoreComm.rdoColumns("Label").Value)
        MoreComm.TaxRate.Value = resultMoreComm.rdoColumns("TaxRate").Value
        MoreComm.Amount.Value = resultMoreComm.rdoColumns("Amount").Value
        MoreComm.SaleAmount.Value = resultMoreComm.rdoColumns("SaleAmount").Value
        MoreComm.MonthAmount.Value = resultMoreComm.rdoColumns("MonthAmount").Value
        MoreComm.DiscountByPeriod.Value = resultMoreComm.rdoColumns("DiscountByPeriod").Value
        ' Adjustment receives the column object and the database type, like the other flag
        ' readers.
        MoreComm.Adjustment.SQLToVB(resultMoreComm.rdoColumns("Adjustment"), GGlobal.MDB.BaseType)
    End Sub

    Public Function MoreCommissionIsEmpty(ByRef CompanyCode As GBString) As Boolean
        Dim SqlCmd As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim FalseValue As New GBBoolean
        Dim ResultOK As Boolean

        FalseValue.Value = False

        SqlCmd = "SELECT InternalRef FROM MoreCommission"
        SqlCmd = SqlCmd + " WHERE CompanyCode " + CompanyCode.VBtoSQLEgal
        SqlCmd = SqlCmd + " AND Adjustment = " + FalseValue.VBtoSQL(GGlobal.MDB.BaseType)

        ResultOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SqlCmd, MyResult)
        If ResultOK = True Then
            If MyResult Is Nothing Then
                ResultOK = False
            Else
                MyResult.Close()
                ResultOK = True
            End If
        End If
        MoreCommissionIsEmpty = ResultOK

    End Function
    ''' <summary>
    ''' Walks validated, not-yet-adjusted invoices of type AdjType. Each row is one combination
    ''' of invoice, unit price and tax rate, with quantities and amounts summed. Example: lines
    ''' with quantities 2 and 3 at unit price 10 and the same rate in one invoice become a
    ''' single row with quantity 5 and the two amounts added. Rows are ordered by customer code,
    ''' then invoice code, and the walk is kept open in resultAdjBedContract.
    ''' </summary>
    Public Function FindFirstAdjBedContractbycustomer(ByRef CompanyCode As GBString, ByRef AdjBedContract As GAdjBedContract, ByRef CustomerCode As GBString, ByRef AdjType As EInvoiceType) As Boolean
        Dim AfterOne As New GBBoolean
        Dim ResultOK As Boolean
        Dim SqlCmd As String
        ' MySet receives the row count, but the walk tests EOF instead.
        Dim MySet As Integer

        AfterOne.Value = False
        ResultOK = True

        SqlCmd = "SELECT ID.CompanyCode,I.Code,I.IType,I.Adjustment,ID.UnitPrice,"
        SqlCmd = SqlCmd + "I.ContractCustomer_CompanyCode,I.ContractCustomer_Code, "
        ' Quantity and Amount are the only aggregated columns, and every other selected column
        ' appears in GROUP BY.
        SqlCmd = SqlCmd + " ID.TaxRate, sum(ID.Quantity)as quantity,sum(ID.Amount) as Amount "
        SqlCmd = SqlCmd + " FROM InvoiceDetail AS ID,Invoice AS I"
        SqlCmd = SqlCmd + " WHERE ID.CompanyCode " + CompanyCode.VBtoSQLEgal
        SqlCmd = SqlCmd + " AND I.CompanyCode = ID.CompanyCode"
        SqlCmd = SqlCmd + " AND ID.Invoice_Code = I.Code "
        SqlCmd = SqlCmd + " AND I.IType = " + CStr(AdjType)
        SqlCmd = SqlCmd + " AND I.Status = " + CStr(EInvoiceStatus.EISValid)
        SqlCmd = SqlCmd + " AND I.Adjustment =" + AfterOne.VBtoSQL(GGlobal.MDB.BaseType)
        ' GROUP BY lists every non-aggregated column of the select, as standard SQL requires, so
        ' each row is one invoice, unit price and tax rate.
        SqlCmd = SqlCmd + " GROUP BY ID.CompanyCode,I.Code,I.IType,I.Adjustment,ID.UnitPrice,"
        SqlCmd = SqlCmd + " I.ContractCustomer_CompanyCode,I.ContractCustomer_Code,ID.TaxRate"
        SqlCmd = SqlCmd + " ORDER BY I.ContractCustomer_Code,i.code "
        ResultOK = GGlobal.MDB.ExecuteQueryWithResult(SqlCmd, resultAdjBedContract, MySet)
        If ResultOK And resultAdjBedContract IsNot Nothing And Not resultAdjBedContract.EOF Then
            InitAdjBedContract(resultAdjBedContract, AdjBedContract)
            ' CustomerCode is read from the invoice header's ContractCustomer_Code, the first sort
            ' key.
            CustomerCode.SQLToVB(resultAdjBedContract.rdoColumns("ContractCustomer_Code").Value)
        Else
            resultAdjBedContract.Close()
            ResultOK = False
        End If
        FindFirstAdjBedContractbycustomer = ResultOK
    End Function

    Public Function FindNextAdjBedContractbycustomer(ByRef AdjBedContract As GAdjBedContract, ByRef CustomerCode As GBString) As Boolean
        Dim ResultOK As Boolean
        ResultOK = True
        resultAdjBedContract.MoveNext()
        ' At the last row the shared set is closed and False ends the walk.
        If resultAdjBedContract.EOF Then
            resultAdjBedContract.Close()
            ResultOK = False
        End If
        If ResultOK = True Then
            InitAdjBedContract(resultAdjBedContract, AdjBedContract)
            CustomerCode.SQLToVB(resultAdjBedContract.rdoColumns("ContractCustomer_Code").Value)
        End If
        FindNextAdjBedContractbycustomer = ResultOK
    End Function

    Public Sub InitAdjBedContract(ByRef resultAdjBedContract As GMDBResultSet, ByRef AdjBedContract As GAdjBedContract)
        AdjBedContract.CompanyCode.SQLToVB(resultAdjBedContract.rdoColumns("CompanyCode").Value)
        ' Invoice_Code takes the invoice's Code column, because the select reads I.Code rather
        ' than the line's Invoice_Code.
        AdjBedContract.Invoice_Code.SQLToVB(resultAdjBedContract.rdoColumns("Code").Value)
        AdjBedContract.IType = resultAdjBedContract.rdoColumns("IType").Value
        ' Quantity and Amount hold the sums over the grouped lines, not the values of a single
        ' line.
        AdjBedContract.Quantity.Value = resultAdjBedContract.rdoColumns("Quantity").Value
        AdjBedContract.UnitPrice.Value = resultAdjBedContract.rdoColumns("UnitPrice").Value
        AdjBedContract.TaxRate.Value = resultAdjBedContract.rdoColumns("TaxRate").Value
        AdjBedContract.Amount.Value = resultAdjBedContract.rdoColumns("Amount").Value
        AdjBedContract.ContractCustomer_CompanyCode.SQLToVB(resultAdjBedContract.rdoColumns("ContractCustomer_CompanyCode").Value)
        AdjBedContract.ContractCustomer_Code.SQLToVB(resultAdjBedContract.rdoColumns("ContractCustomer_Code").Value)
        AdjBedContract.Adjustment.SQLToVB(resultAdjBedContract.rdoColumns("Adjustment"), GGlobal.MDB.BaseType)
    End Sub

    ''' <summary>
    ''' Marks the whole invoice as adjusted, which removes all of its grouped rows from the next
    ''' walk.
    ''' </summary>
    Public Function UpdateAdjBedContract(ByRef AdjBedContract As GAdjBedContract, ByRef Adj As GBBoolean, ByRef GCommit As Boolean) As Boolean
        Dim ResultOK As Boolean
        Dim SqlCmd As String

        ResultOK = True

        SqlCmd = "UPDATE Invoice SET Adjustment=" + Adj.VBtoSQL(GGlobal.MDB.BaseType)
        SqlCmd = SqlCmd + " WHERE CompanyCode " + AdjBedContract.CompanyCode.VBtoSQLEgal
        ' Company and invoice code from the grouped row pick the header. Every grouped row of that
        ' invoice shares the same flag.
        SqlCmd = SqlCmd + " AND Code " + AdjBedContract.Invoice_Code.VBtoSQLEgal

        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "UpdateAdjBedContract"
            GII.Error_Renamed.Info = AdjBedContract.CompanyCode.Value & "-" & AdjBedContract.Invoice_Code.Value
        End If

        UpdateAdjBedContract = ResultOK
    End Function

    ''' <summary>
    ''' Inserts one InvoiceVoucher row per voucher, copying the invoice's customer and group
    ''' keys onto each. There is no transaction of its own, so it runs inside whatever the
    ''' caller opened, and it stops at the first failure. With an empty collection the loop
    ''' never runs and False is returned, since ResultOK keeps its default.
    ''' </summary>
    Public Function AddAllInvoiceVouchers(ByRef Invoice As GInvoice) As Boolean
        Dim i As Short
        Dim SqlCommand As String
        Dim ResultOK As Boolean

        ' The collection is indexed from 1.
        For i = 1 To Invoice.InvoiceVouchers.Count
            SqlCommand = "INSERT INTO InvoiceVoucher (CompanyCode, Invoice_Code"
            SqlCommand += ", ContractCustomer_CompanyCode, ContractCustomer_Code"
            SqlCommand += ", Group_CompanyCode, Group_Code "
            SqlCommand += ", Voucher) VALUES ("
            SqlCommand += Invoice.CompanyCode.VBtoSQL()
            SqlCommand += "," + Invoice.Code.VBtoSQL()
            SqlCommand += "," + Invoice.ContractCustomer_CompanyCode.VBtoSQL()
            SqlCommand += "," + Invoice.ContractCustomer_Code.VBtoSQL()
            SqlCommand += "," + Invoice.Group_CompanyCode.VBtoSQL()
            SqlCommand += "," + Invoice.Group_Code.VBtoSQL()
            ' Each voucher is written through its own VBtoSQL. Customer and group keys are copied
            ' from the invoice onto every row.
            SqlCommand += "," + Invoice.InvoiceVouchers.Item(i).VBtoSQL
            SqlCommand += ")"
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCommand)
            ' Exit For stops at the first failed insert, and the False it returns reaches the
            ' caller.
            If Not ResultOK Then Exit For
        Next i

        Return ResultOK
    End Function

    ''' <summary>
    ''' Replaces InvoiceVouchers with the stored vouchers, keyed by their trimmed text. If the
    ''' query fails, the object's collection is left as it was.
    ''' </summary>
    Public Sub LoadAllInvoiceVouchers(ByRef Invoice As GInvoice)
        Dim SqlCmd As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim ResultOK As Boolean
        Dim Voucher As New GBString

        SqlCmd = "SELECT CompanyCode, Invoice_Code, Voucher"
        SqlCmd += " FROM InvoiceVoucher"
        SqlCmd += " WHERE CompanyCode" & Invoice.CompanyCode.VBtoSQLEgal()
        SqlCmd += " AND Invoice_Code" & Invoice.Code.VBtoSQLEgal()
        ResultOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SqlCmd, MyResult)
        If ResultOK Then
            ' A new collection replaces the old one, so a voucher no longer in the table
            ' disappears from the object.
            Invoice.InvoiceVouchers = New GCollectionGBString
            Do Until MyResult.EOF
                Voucher = New GBString
                Voucher.Value = Trim(MyResult.rdoColumns("Voucher").Value)
                ' The value and the key are trimmed the same way, so each entry can be found by
                ' the same text it holds.
                Invoice.InvoiceVouchers.Add(Voucher, CStr(Trim(MyResult.rdoColumns("Voucher").Value)))
                MyResult.MoveNext()
            Loop
            MyResult.Close()
        End If
    End Sub

    Public Function AddNewInvoiceRide(ByRef InvoiceRide As GInvoiceRide, ByRef GCommit As Boolean) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean

        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            ' The statement is built only inside the successful transaction step.
            ' InvoiceDetail_Num ties the ride to a detail line's Num for FindAllAdjInvoiceRide.
            SqlCmd = "INSERT INTO InvoiceRide(CompanyCode,Invoice_Code,InvoiceDetail_Num,RideDate,SerialNumber,PermissionId)"
            SqlCmd = SqlCmd + "VALUES (" + InvoiceRide.CompanyCode.VBtoSQL
            SqlCmd = SqlCmd + "," + InvoiceRide.Invoice_Code.VBtoSQL
            SqlCmd = SqlCmd + "," + CStr(InvoiceRide.InvoiceDetail_Num)
            SqlCmd = SqlCmd + "," + InvoiceRide.RideDate.DateVBtoSQL(MDB.BaseType)
            SqlCmd = SqlCmd + "," + InvoiceRide.SerialNumber.VBtoSQL
            SqlCmd = SqlCmd + "," + InvoiceRide.PermissionId.VBtoSQL
            SqlCmd = SqlCmd + ")"
            ResultOK = MDB.ExecuteQuery(SqlCmd)
        End If
        ' Unlike most writers here, no error context is filled when the insert fails.
        If GCommit = True Then GGlobal.MDB.EndTransaction((ResultOK))
        AddNewInvoiceRide = ResultOK
    End Function

    ''' <summary>
    ''' Removes every ride of the invoice by company and invoice code. DeleteInvoice runs the same
    ''' delete only for ride-type invoices.
    ''' </summary>
    Public Function DeleteAllInvoiceRide(ByRef Invoice As GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim SqlCmd As String
        Dim ResultOK As Boolean


        SqlCmd = ""
        ResultOK = True
        If GCommit Then
            ResultOK = GGlobal.MDB.BeginTransaction()
        End If
        If ResultOK Then
            SqlCmd = "DELETE FROM InvoiceRide"
            SqlCmd += " WHERE CompanyCode " + Invoice.CompanyCode.VBtoSQLEgal
            SqlCmd += " AND Invoice_Code " + Invoice.Code.VBtoSQLEgal
        End If
        If ResultOK Then
            ResultOK = GGlobal.MDB.ExecuteQuery(SqlCmd)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ResultOK)
        End If
        If ResultOK = False Then
            GII.Error_Renamed.Class = "GMInvoice"
            GII.Error_Renamed.Method = "DeleteAllInvoiceRide"
            GII.Error_Renamed.Info = Invoice.CompanyCode.Value & " " & Invoice.Code.Value
        End If
        DeleteAllInvoiceRide = ResultOK
    End Function

    ''' <summary>
    ''' Succeeds only when exactly one ride matches on date, serial number and permission id
    ''' together. A failed query and any count other than one both give False.
    ''' </summary>
    Public Function FindInvoiceRideFromRide(ByVal RideDate As GBDate, ByVal SerialNumber As GBString, ByVal PermissionId As GBString, ByRef InvoiceRide As GInvoiceRide) As Boolean
        Dim SqlCmd As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer
        Dim ResultOK As Boolean

        SqlCmd = "SELECT CompanyCode,Invoice_Code,InvoiceDetail_Num,RideDate,SerialNumber,PermissionId"
        SqlCmd += " FROM InvoiceRide"
        ' RideDate is compared in the DateVBtoSQL form, the same form AddNewInvoiceRide writes.
        SqlCmd += " WHERE RideDate=" + RideDate.DateVBtoSQL(MDB.BaseType)
        SqlCmd += " AND SerialNumber" + SerialNumber.VBtoSQLEgal
        SqlCmd += " AND PermissionId" + PermissionId.VBtoSQLEgal

        ResultOK = MDB.ExecuteQueryWithResult(SqlCmd, MyResult, NbR)
        ResultOK = ResultOK And (NbR = 1)
        If ResultOK Then
            With InvoiceRide
                ' The wrapper fields receive the column object itself, while RideDate below is
                ' assigned from the column's .Value.
                .CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode"))
                .Invoice_Code.SQLToVB(MyResult.rdoColumns("Invoice_Code"))
                .RideDate.Value = MyResult.rdoColumns("RideDate").Value
                .SerialNumber.SQLToVB(MyResult.rdoColumns("SerialNumber"))
                .PermissionId.SQLToVB(MyResult.rdoColumns("PermissionId"))
                ' InvoiceDetail_Num keeps its previous value when the stored value is NULL.
                If MyResult.rdoColumns("InvoiceDetail_Num").Value IsNot DBNull.Value Then
                    .InvoiceDetail_Num = MyResult.rdoColumns("InvoiceDetail_Num").Value
                End If
            End With
        End If
        If MyResult IsNot Nothing Then MyResult.Close()
        Return ResultOK
    End Function

    ''' <summary>
    ''' Shared, so it needs no instance, and it returns Nothing when the query fails. Each ride
    ''' is keyed by its short date, serial number and permission id.
    ''' </summary>
    Public Shared Function GetAllInvoiceRides(ByVal B2B As GData.GContractCustomer) As GGenericCollection(Of GInvoiceRide)
        Dim SqlCmd As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim NbR As Integer
        Dim ResultOK As Boolean

        Dim InvoiceRideSet As GGenericCollection(Of GInvoiceRide) = Nothing

        SqlCmd = "SELECT IR.CompanyCode,IR.Invoice_Code,IR.InvoiceDetail_Num,IR.RideDate,IR.SerialNumber,IR.PermissionId"
        ' Rides are joined to their invoice so that the filter can use the invoice's
        ' contract-customer keys.
        SqlCmd += " FROM InvoiceRide AS IR, Invoice"
        SqlCmd += " WHERE IR.Invoice_Code = Invoice.Code"
        SqlCmd += " AND IR.CompanyCode = Invoice.CompanyCode"
        SqlCmd += " AND Invoice.ContractCustomer_CompanyCode" + B2B.CompanyCode.VBtoSQLEgal
        SqlCmd += " AND Invoice.ContractCustomer_Code" + B2B.Code.VBtoSQLEgal

        ResultOK = MDB.ExecuteQueryWithResult(SqlCmd, MyResult, NbR)
        If ResultOK Then
            ' The collection is created only after a successful query, so Nothing means the query
            ' failed and an empty collection means no rides.
            InvoiceRideSet = New GGenericCollection(Of GInvoiceRide)
            Do While Not MyResult.EOF
                Dim InvoiceRide As New GInvoiceRide
                Dim Key As String
                With InvoiceRide
                    .CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode"))
                    .Invoice_Code.SQLToVB(MyResult.rdoColumns("Invoice_Code"))
                    .RideDate.Value = MyResult.rdoColumns("RideDate").Value
                    .SerialNumber.SQLToVB(MyResult.rdoColumns("SerialNumber"))
                    .PermissionId.SQLToVB(MyResult.rdoColumns("PermissionId"))
                    If MyResult.rdoColumns("InvoiceDetail_Num").Value IsNot DBNull.Value Then
                        .InvoiceDetail_Num = MyResult.rdoColumns("InvoiceDetail_Num").Value
                    End If
                    ' ToShortDateString follows the current culture, so the key text changes
                    ' with the regional settings.
                    Key = .RideDate.Value.ToShortDateString() & "-" & .SerialNumber.Value & "-" & .PermissionId.Value
                End With
                ' Each ride is added under the key built above from date, serial number and
                ' permission id.
                InvoiceRideSet.Add(InvoiceRide, Key)
                MyResult.MoveNext()
            Loop
            MyResult.Close()
        End If
        Return InvoiceRideSet
    End Function

    ''' <summary>
    ''' Collects rides joined to their invoice lines (by company, invoice code and line Num) for
    ''' validated, not-yet-adjusted invoices of AdjType. Rows are ordered by customer, invoice
    ''' and tax rate.
    ''' </summary>
    Public Function FindAllAdjInvoiceRide(ByVal CompanyCode As GBString, ByRef AdjInvoiceRides As GGenericCollection(Of GAdjInvoiceRide), ByVal AdjType As EInvoiceType) As Boolean
        Dim SqlCmd As String
        Dim FalseValue As New GBBoolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim ResultOK As Boolean

        Dim AdjInvoiceRide As GAdjInvoiceRide

        FalseValue.Value = False
        AdjInvoiceRide = Nothing
        ' AdjInvoiceRides is always replaced with a new collection, and False is returned when
        ' it ends up empty, even if the query ran.
        AdjInvoiceRides = New GGenericCollection(Of GAdjInvoiceRide)

        SqlCmd = "SELECT ID.CompanyCode,ID.Invoice_Code,ID.IDType,ID.Num,ID.AccountingDate,ID.OperationDate,"
        SqlCmd += "ID.Reference,ID.Label,ID.UnitPrice,ID.TaxRate,ID.Voucher,ID.PriceGroup_Code,"
        SqlCmd += "ID.PriceGroup_CompanyCode,I.ContractCustomer_Code,I.ContractCustomer_CompanyCode,"
        SqlCmd += "ID.Quantity,ID.Amount,IR.RideDate,IR.SerialNumber,IR.PermissionId"
        ' A line with no ride produces no row, and a line with two rides produces two rows, one
        ' per ride.
        SqlCmd += " FROM InvoiceDetail AS ID,Invoice AS I,InvoiceRide as IR"
        SqlCmd += " WHERE ID.CompanyCode " + CompanyCode.VBtoSQLEgal
        SqlCmd += " AND ID.CompanyCode = I.CompanyCode"
        SqlCmd += " AND ID.Invoice_Code = I.Code"
        SqlCmd += " AND ID.CompanyCode = IR.CompanyCode"
        SqlCmd += " AND ID.Invoice_Code = IR.Invoice_Code"
        SqlCmd += " AND ID.Num = IR.InvoiceDetail_Num"
        SqlCmd += " AND I.Adjustment = " + FalseValue.VBtoSQL(MDB.BaseType)
        SqlCmd += " AND I.Status = " + CStr(EInvoiceStatus.EISValid)
        SqlCmd += " AND I.IType = " + CStr(AdjType)
        SqlCmd += " ORDER BY I.ContractCustomer_Code,ID.Invoice_Code,ID.TaxRate"

        ResultOK = MDB.ExecuteQueryWithResultNoNbr(SqlCmd, MyResult)

        ' AndAlso keeps MyResult from being read when the query failed or returned no result set.
        If ResultOK AndAlso MyResult IsNot Nothing Then
            Do Until MyResult.EOF = True
                AdjInvoiceRide = New GAdjInvoiceRide
                With AdjInvoiceRide
                    .AccountingDate.SQLToVB(MyResult.rdoColumns("AccountingDate").Value)
                    .Amount.SQLToVB(MyResult.rdoColumns("Amount").Value)
                    .CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
                    .ContractCustomer_Code.SQLToVB(MyResult.rdoColumns("ContractCustomer_Code").Value)
                    .ContractCustomer_CompanyCode.SQLToVB(MyResult.rdoColumns("ContractCustomer_CompanyCode").Value)
                    .IDType = MyResult.rdoColumns("IDType").Value
                    .Invoice_Code.SQLToVB(MyResult.rdoColumns("Invoice_Code").Value)
                    .Label.SQLToVB(MyResult.rdoColumns("Label").Value)
                    .OperationDate.SQLToVB(MyResult.rdoColumns("OperationDate").Value)
                    .PriceGroup_Code.SQLToVB(MyResult.rdoColumns("PriceGroup_Code").Value)
                    .PriceGroup_CompanyCode.SQLToVB(MyResult.rdoColumns("PriceGroup_CompanyCode").Value)
                    ' Quantity and Amount are the line's own values, not sums as in
                    ' FindFirstAdjBedContractbycustomer.
                    .Quantity.SQLToVB(MyResult.rdoColumns("Quantity").Value)
                    .Reference.SQLToVB(MyResult.rdoColumns("Reference").Value)
                    .RideDate.SQLToVB(MyResult.rdoColumns("RideDate").Value)
                    .SerialNumber.SQLToVB(MyResult.rdoColumns("SerialNumber").Value)
                    .PermissionId.SQLToVB(MyResult.rdoColumns("PermissionId").Value)
                    .TaxRate.SQLToVB(MyResult.rdoColumns("TaxRate").Value)
                    .UnitPrice.SQLToVB(MyResult.rdoColumns("UnitPrice").Value)
                    .Voucher.SQLToVB(MyResult.rdoColumns("Voucher").Value)
                End With
                ' Rows are added in the query's order, by customer, then invoice, then tax rate.
                AdjInvoiceRides.Add(AdjInvoiceRide)
                MyResult.MoveNext()
            Loop
        End If
        If MyResult IsNot Nothing Then MyResult.Close()
        ' A successful query with no rows returns False, just as a failed one does. The collection
        ' is empty in both cases.
        If AdjInvoiceRides.Count = 0 Then
            Return False
        Else
            Return ResultOK
        End If
    End Function

End Class
