' Reads and writes customer payments in the Payment table and their links to invoices in
' PaymentInvoice. Each SQL statement is built as text and run through the shared GGlobal.MDB
' connection. Lookups return a Boolean success flag and hand their result back through a ByRef
' wrapper object such as GBDouble, GBDate or GPayment. The write methods share one pattern: with
' GCommit True they open and close their own transaction around all their statements, and with
' GCommit False they leave transaction control to the caller, so several calls can be grouped
' together. Unlinking from the payment side restores the invoices' PaymentAmountRest, while
' unlinking from the invoice side restores the payments' AmountRest.
Option Strict Off
Option Explicit On
Public Class GMPayment
    '-----------------------------------------
    Private Enum Error_Renamed
        EFindPayment
        EFindRefund
    End Enum
    '-------------------------------------------------------------------------------
    Public Function GetPaymentTotal(ByRef ContractCustomer As GData.GContractCustomer, ByRef Amount As GBasic.GBDouble) As Boolean
        ' Sums Amount over both ordinary payments and repayments of one contract customer and
        ' returns it through Amount; the Boolean result only reports whether the query ran.
        Dim MValues As GBasic.GMDBResultSet
        Dim Myquery As String
        Dim Valid As Boolean
        Dim Nbr As Integer
        ' Reset first so Amount reads 0 when the query fails or nothing matches; SUM over no rows
        ' yields NULL, so with no payments the column is DBNull and Amount keeps 0.
        Amount.Value = 0
        MValues = Nothing
        Myquery = "SELECT Sum(Amount) AS SAmount"
        Myquery = Myquery & " FROM Payment"
        ' VBtoSQLEgal is appended straight after the column name, so its text supplies the
        ' comparison operator as well as the value.
        Myquery = Myquery & " WHERE ContractCustomer_CompanyCode " & ContractCustomer.CompanyCode.VBtoSQLEgal
        Myquery = Myquery & " AND ContractCustomer_Code " & ContractCustomer.Code.VBtoSQLEgal
        ' The PType values are numeric enum members written inline; guarantee rows are left out
        ' here and are totalled by GetGuaranteeTotal instead.
        Myquery = Myquery & " AND PType IN (" & GDeclaration.EPaymentType.EPTPayment & "," & GDeclaration.EPaymentType.EPTRePayment & ")"
        Valid = GGlobal.MDB.ExecuteQueryWithResult(Myquery, MValues, Nbr)
        If Valid Then
            ' Nbr is the row count reported by ExecuteQueryWithResult; an aggregate query without
            ' GROUP BY gives one row.
            If Nbr > 0 Then
                If Not IsDBNull(MValues.rdoColumns("SAmount").Value) Then Amount.Value = MValues.rdoColumns("SAmount").Value
            End If
            MValues.Close()
        End If
        GetPaymentTotal = Valid
    End Function
    '-------------------------------------------------------------------------------
    Public Function GetGuaranteeTotal(ByRef ContractCustomer As GData.GContractCustomer, ByRef Guarantee As GBasic.GBDouble) As Boolean
        ' Same shape as GetPaymentTotal but restricted to guarantee rows, so the two totals never
        ' count the same row.
        Dim MValues As GBasic.GMDBResultSet
        Dim Myquery As String
        Dim Valid As Boolean
        Dim Nbr As Integer
        Guarantee.Value = 0
        MValues = Nothing
        Myquery = "SELECT Sum(Amount) AS SAmount"
        Myquery = Myquery & " FROM Payment"
        Myquery = Myquery & " WHERE ContractCustomer_CompanyCode " & ContractCustomer.CompanyCode.VBtoSQLEgal
        Myquery = Myquery & " AND ContractCustomer_Code " & ContractCustomer.Code.VBtoSQLEgal
        Myquery = Myquery & " AND PType=" & GDeclaration.EPaymentType.EPTGuarantee
        Valid = GGlobal.MDB.ExecuteQueryWithResult(Myquery, MValues, Nbr)
        If Valid Then
            If Nbr > 0 Then
                If Not IsDBNull(MValues.rdoColumns("SAmount").Value) Then Guarantee.Value = MValues.rdoColumns("SAmount").Value
            End If
        End If
        GetGuaranteeTotal = Valid
    End Function
    '-------------------------------------------------------------------------------
    Public Function GetLastPaymentDate(ByRef ContractCustomer As GData.GContractCustomer, ByRef PaymentDate As GBasic.GBDate) As Boolean
        ' Finds the latest PaymentDate among ordinary payments only; repayments and guarantees do
        ' not affect it.
        Dim Myquery As String
        Dim Valid As Boolean
        Dim Nbr As Integer
        Dim MValues As GBasic.GMDBResultSet
        MValues = Nothing
        Myquery = "SELECT Max(PaymentDate) AS MaxDate"
        Myquery = Myquery & " FROM Payment"
        Myquery = Myquery & " WHERE ContractCustomer_CompanyCode " & ContractCustomer.CompanyCode.VBtoSQLEgal
        Myquery = Myquery & " AND ContractCustomer_Code " & ContractCustomer.Code.VBtoSQLEgal
        Myquery = Myquery & " AND PType=" & GDeclaration.EPaymentType.EPTPayment
        Valid = GGlobal.MDB.ExecuteQueryWithResult(Myquery, MValues, Nbr)
        If Valid Then
            ' An aggregate query is expected to return exactly one row; any other count makes the
            ' method return False without touching PaymentDate.
            If Nbr = 1 Then
                ' When the customer has no ordinary payments, MAX returns NULL and that DBNull
                ' value is handed to SQLToVB as it is.
                PaymentDate.SQLToVB(MValues.rdoColumns("MaxDate").Value)
            Else
                GetLastPaymentDate = False
                Exit Function
            End If
        End If
        GetLastPaymentDate = Valid
    End Function
    '-------------------------------------------------------------------------------
    Public Function AddNewPayment(ByRef Payment As GPayment, ByRef GCommit As Boolean) As Boolean
        ' Inserts a new payment under the next code from the configuration counters and then
        ' advances that counter; both steps share one transaction when GCommit is True.
        Dim Nbr As Double
        Dim Prefix As String
        Dim MyInvoiceNumber As New GBasic.GBString
        Dim Myquery As String
        Dim Valid As Boolean = True
        ' Guarantees draw their code from ICreditCode and every other type from IPaymentCode, so
        ' the two series are numbered independently.
        Payment.Code.Value = IIf(Payment.PType = GDeclaration.EPaymentType.EPTGuarantee, GGlobal.GII.IConfig.ICreditCode.Value, GGlobal.GII.IConfig.IPaymentCode.Value)
        ' Rounding happens before the SQL text is built, so the stored amounts are the rounded
        ' ones.
        Payment.RoundAmount()
        Payment.InsertDate.Value = Now

        Myquery = "INSERT INTO Payment (CompanyCode,Code,PType,PaymentDate,Status,PayCurrencyCode,PayAmount,CurrencyCode,Difference,Amount,AmountRest,ExternalRef,"
        Myquery = Myquery & " Comment,ContractCustomer_CompanyCode,ContractCustomer_Code,PaymentType_Code,InsertDate)"
        Myquery = Myquery & " VALUES (" & Payment.CompanyCode.VBtoSQL
        Myquery = Myquery & "," & Payment.Code.VBtoSQL
        Myquery = Myquery & "," & Payment.PType
        Myquery = Myquery & "," & Payment.PaymentDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        Myquery = Myquery & "," & Payment.Status
        Myquery = Myquery & "," & Payment.PayCurrencyCode.VBtoSQL
        Myquery = Myquery & "," & Payment.PayAmount.VBtoSQL
        Myquery = Myquery & "," & Payment.CurrencyCode.VBtoSQL
        Myquery = Myquery & "," & Payment.Difference.VBtoSQL
        Myquery = Myquery & "," & Payment.Amount.VBtoSQL
        Myquery = Myquery & "," & Payment.AmountRest.VBtoSQL
        Myquery = Myquery & "," & Payment.ExternalRef.VBtoSQL
        Myquery = Myquery & "," & Payment.Comment.VBtoSQL
        Myquery = Myquery & "," & Payment.ContractCustomer_CompanyCode.VBtoSQL
        Myquery = Myquery & "," & Payment.ContractCustomer_Code.VBtoSQL
        Myquery = Myquery & "," & Payment.PaymentType_Code.VBtoSQL
        Myquery = Myquery & "," & Payment.InsertDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        Myquery = Myquery & ")"
        ' With GCommit False no transaction is begun or ended here and Valid stays True, so the
        ' insert runs inside whatever transaction the caller holds.
        If GCommit Then Valid = GGlobal.MDB.BeginTransaction()
        If Valid Then Valid = GGlobal.MDB.ExecuteQuery(Myquery)
        If Valid Then
            ' The code is split into a two-character prefix and a numeric rest, which must convert
            ' to a number; for example "PA41" gives Prefix "PA" and Nbr 41, which becomes 42 and
            ' is stored back as "PA42" after Trim strips the leading space Str adds to positive
            ' numbers.
            Nbr = Mid(Payment.Code.Value, 3)
            Prefix = Mid(Payment.Code.Value, 1, 2)
            Nbr = Nbr + 1
            If Payment.PType = GDeclaration.EPaymentType.EPTGuarantee Then
                GGlobal.GII.IConfig.ICreditCode.Value = Prefix & Trim(Str(Nbr))
            Else
                GGlobal.GII.IConfig.IPaymentCode.Value = Prefix & Trim(Str(Nbr))
            End If
            ' The counter is saved only after the insert succeeded; a failed save turns Valid
            ' False, and that is what EndTransaction then receives.
            Valid = GGlobal.GII.IConfig.Update(False)
        End If
        ' Wrapping Valid in extra parentheses passes a copy, so EndTransaction cannot change Valid
        ' even through a ByRef parameter; it receives the combined outcome of every step above.
        If GCommit Then GGlobal.MDB.EndTransaction((Valid))
        ' Only the class, method and key fields of the shared error object are filled in here.
        If Not Valid Then
            GGlobal.GII.Error_Renamed.Class = "GMPayment"
            GGlobal.GII.Error_Renamed.Method = "AddNewPayment"
            GGlobal.GII.Error_Renamed.Info = Payment.CompanyCode.Value & " " & Payment.Code.Value
        End If
        AddNewPayment = Valid
    End Function
    '-------------------------------------------------------------------------------
    Public Function UpdatePayment(ByRef Payment As GPayment, ByRef GCommit As Boolean) As Boolean
        ' Rewrites every column except the key (CompanyCode, Code) and InsertDate, so the original
        ' insert timestamp survives updates.
        Dim Myquery As String
        Dim Valid As Boolean = True
        Payment.RoundAmount()

        Myquery = "UPDATE Payment"
        Myquery = Myquery & " SET Comment = " & Payment.Comment.VBtoSQL
        Myquery = Myquery & ", ExternalRef=" & Payment.ExternalRef.VBtoSQL
        Myquery = Myquery & ", PType=" & Payment.PType
        Myquery = Myquery & ", PaymentDate=" & Payment.PaymentDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        Myquery = Myquery & ", Status=" & Payment.Status
        Myquery = Myquery & ", PayCurrencyCode=" & Payment.PayCurrencyCode.VBtoSQL
        Myquery = Myquery & ", PayAmount=" & Payment.PayAmount.VBtoSQL
        Myquery = Myquery & ", CurrencyCode=" & Payment.CurrencyCode.VBtoSQL
        Myquery = Myquery & ", Difference=" & Payment.Difference.VBtoSQL
        Myquery = Myquery & ", Amount=" & Payment.Amount.VBtoSQL
        Myquery = Myquery & ", AmountRest=" & Payment.AmountRest.VBtoSQL
        Myquery = Myquery & ", ContractCustomer_CompanyCode=" & Payment.ContractCustomer_CompanyCode.VBtoSQL
        Myquery = Myquery & ", ContractCustomer_Code=" & Payment.ContractCustomer_Code.VBtoSQL
        Myquery = Myquery & ", PaymentType_Code=" & Payment.PaymentType_Code.VBtoSQL
        ' The row is located by CompanyCode plus Code, so neither can be changed through this
        ' method.
        Myquery = Myquery & " WHERE CompanyCode " & Payment.CompanyCode.VBtoSQLEgal
        Myquery = Myquery & " AND Code " & Payment.Code.VBtoSQLEgal
        If GCommit Then Valid = GGlobal.MDB.BeginTransaction()
        If Valid Then Valid = GGlobal.MDB.ExecuteQuery(Myquery)
        If GCommit Then GGlobal.MDB.EndTransaction((Valid))
        If Not Valid Then
            GGlobal.GII.Error_Renamed.Class = "GMPayment"
            GGlobal.GII.Error_Renamed.Method = "UpdatePayment"
            GGlobal.GII.Error_Renamed.Info = Payment.CompanyCode.Value & " " & Payment.Code.Value
        End If
        UpdatePayment = Valid
    End Function
    '-------------------------------------------------------------------------------
    Public Function DeletePayment(ByRef Payment As GPayment, ByRef GCommit As Boolean) As Boolean
        ' Removes a payment in three ordered steps: give its linked amounts back to the invoices,
        ' delete the links, then delete the payment row.
        Dim Myquery As String
        Dim Valid As Boolean
        Myquery = ""
        Valid = True
        If GCommit Then Valid = GGlobal.MDB.BeginTransaction()
        If Valid Then
            ' Access needs the multi-table UPDATE form, while other engines use UPDATE ... FROM;
            ' both join Invoice to PaymentInvoice on company and invoice code.
            Select Case GGlobal.MDB.BaseType
                Case GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess
                    Myquery = "UPDATE Invoice,PaymentInvoice set Invoice.PaymentAmountRest=Invoice.PaymentAmountRest+PaymentInvoice.Amount "
                Case Else
                    Myquery = "UPDATE Invoice set Invoice.PaymentAmountRest=Invoice.PaymentAmountRest+PaymentInvoice.Amount FROM PaymentInvoice "
            End Select

            ' Each linked invoice gets its allocated share back; for example, an invoice with
            ' PaymentAmountRest 60 linked for 40 returns to 100.
            Myquery = Myquery & "  WHERE Invoice.CompanyCode = PaymentInvoice.CompanyCode "
            Myquery = Myquery & " AND Invoice.Code = PaymentInvoice.Invoice_Code "
            Myquery = Myquery & " AND PaymentInvoice.CompanyCode " & Payment.CompanyCode.VBtoSQLEgal
            Myquery = Myquery & " AND PaymentInvoice.Payment_Code " & Payment.Code.VBtoSQLEgal
        End If

        ' This must run before the links are deleted, because the amount to restore is read from
        ' PaymentInvoice.Amount.
        If Valid Then Valid = GGlobal.MDB.ExecuteQuery(Myquery)

        If Valid Then
            Myquery = "DELETE FROM PaymentInvoice "
            Myquery = Myquery & " WHERE CompanyCode " & Payment.CompanyCode.VBtoSQLEgal
            Myquery = Myquery & " AND Payment_Code " & Payment.Code.VBtoSQLEgal
        End If

        If Valid Then Valid = GGlobal.MDB.ExecuteQuery(Myquery)

        ' The payment row is removed last, once no PaymentInvoice row refers to it any more.
        If Valid Then
            Myquery = "DELETE FROM Payment"
            Myquery = Myquery & " WHERE CompanyCode " & Payment.CompanyCode.VBtoSQLEgal
            Myquery = Myquery & " AND Code " & Payment.Code.VBtoSQLEgal
        End If
        If Valid Then Valid = GGlobal.MDB.ExecuteQuery(Myquery)
        If GCommit Then GGlobal.MDB.EndTransaction((Valid))
        If Not Valid Then
            GGlobal.GII.Error_Renamed.Class = "GMPayment"
            GGlobal.GII.Error_Renamed.Method = "DeletePayment"
            GGlobal.GII.Error_Renamed.Info = Payment.CompanyCode.Value & " " & Payment.Code.Value
        End If
        DeletePayment = Valid
    End Function
    '-------------------------------------------------------------------------------
    Public Function FindPayment(ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString, ByRef Payment As GPayment) As Boolean
        ' Loads one payment by CompanyCode and Code into the caller's Payment object; any row
        ' count other than exactly one is treated as an error.
        Dim MValues As GBasic.GMDBResultSet
        Dim Myquery As String
        Dim Valid As Boolean = True
        Dim Nbr As Integer
        MValues = Nothing

        Myquery = "SELECT CompanyCode,Code,PType,PaymentDate,Status,PayCurrencyCode,PayAmount,CurrencyCode,Difference,Amount,AmountRest,ExternalRef,"
        Myquery = Myquery & " Comment,ContractCustomer_CompanyCode,ContractCustomer_Code,PaymentType_Code,InsertDate"
        Myquery = Myquery & " FROM Payment "
        Myquery = Myquery & " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal
        Myquery = Myquery & " AND Code " & Code.VBtoSQLEgal

        Valid = GGlobal.MDB.ExecuteQueryWithResult(Myquery, MValues, Nbr)
        If Valid Then
            ' Zero rows and duplicate rows are both reported with the EFindPayment code, and
            ' Payment is then left unchanged.
            If Nbr <> 1 Then
                GGlobal.GII.Error_Renamed.Init(GGlobal.MMessage, GDeclaration.EGIDomain.EGIDGMPayment, Error_Renamed.EFindPayment, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicketPayment", "FindPayment", CompanyCode.Value & " " & Code.Value)
                Valid = False
            Else
                ' Columns are copied only on the single-row path.
                InitPayment(MValues, Payment)
            End If
        End If
        MValues.Close()
        FindPayment = Valid
    End Function
    '-----------------------------------------------------------------------------------
    Private Sub InitPayment(ByRef MyResult As GBasic.GMDBResultSet, ByRef Payment As GPayment)
        ' Copies the current row onto an existing GPayment. String and code fields pass through
        ' SQLToVB, while numbers, dates and enum values are assigned straight from the column.
        Payment.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Payment.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Payment.PType = MyResult.rdoColumns("PType").Value
        Payment.Comment.SQLToVB(MyResult.rdoColumns("Comment").Value)
        Payment.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        Payment.PaymentDate.Value = MyResult.rdoColumns("PaymentDate").Value
        Payment.Status = MyResult.rdoColumns("Status").Value
        Payment.ContractCustomer_CompanyCode.SQLToVB(MyResult.rdoColumns("ContractCustomer_CompanyCode").Value)
        Payment.ContractCustomer_Code.SQLToVB(MyResult.rdoColumns("ContractCustomer_Code").Value)
        Payment.PayCurrencyCode.SQLToVB(MyResult.rdoColumns("PayCurrencyCode").Value)
        Payment.PayAmount.Value = MyResult.rdoColumns("PayAmount").Value
        Payment.CurrencyCode.SQLToVB(MyResult.rdoColumns("CurrencyCode").Value)
        Payment.Difference.Value = MyResult.rdoColumns("Difference").Value
        Payment.Amount.Value = MyResult.rdoColumns("Amount").Value
        Payment.AmountRest.Value = MyResult.rdoColumns("AmountRest").Value
        Payment.PaymentType_Code.SQLToVB(MyResult.rdoColumns("PaymentType_Code").Value)
        Payment.InsertDate.Value = MyResult.rdoColumns("InsertDate").Value
    End Sub
    '-----------------------------------------------------------------------------------
    Public Function LinkInvoice(ByRef Payment As GPayment, ByRef Invoice As GInvoice, ByRef Amount As GBasic.GBDouble, ByRef GCommit As Boolean) As Boolean
        ' Records that Amount of the payment is allocated to the invoice by inserting one
        ' PaymentInvoice row. Neither Invoice.PaymentAmountRest nor Payment.AmountRest is changed
        ' here, whereas the unlinking methods of this class add the link Amount back.
        Dim Myquery As String
        Dim Valid As Boolean
        Dim InvoiceAmountRest As New GBasic.GBString
        Valid = True

        ' If BeginTransaction fails, Valid is False and the insert below is skipped.
        If GCommit Then Valid = GGlobal.MDB.BeginTransaction()
        Myquery = "INSERT INTO PaymentInvoice(CompanyCode,Invoice_Code,Payment_Code,Amount)"
        Myquery = Myquery & " values (" & Payment.CompanyCode.VBtoSQL
        Myquery = Myquery & "," & Invoice.Code.VBtoSQL
        Myquery = Myquery & "," & Payment.Code.VBtoSQL
        Myquery = Myquery & "," & Amount.VBtoSQL
        Myquery = Myquery & ")"
        If Valid Then Valid = GGlobal.MDB.ExecuteQuery(Myquery)
        If GCommit Then GGlobal.MDB.EndTransaction((Valid))
        If Not Valid Then
            GGlobal.GII.Error_Renamed.Class = "GMPayment"
            GGlobal.GII.Error_Renamed.Method = "LinkInvoice"
            GGlobal.GII.Error_Renamed.Info = Payment.CompanyCode.Value & " " & Payment.Code.Value
        End If
        LinkInvoice = Valid
    End Function
    '-------------------------------------------------------------------------------
    Public Function DeleteAllLinkInvoice(ByRef Payment As GPayment, ByRef GCommit As Boolean) As Boolean
        ' Same restore-and-delete sequence as DeletePayment, but the Payment row itself is kept,
        ' so the payment ends up with no invoice links.
        Dim Myquery As String
        Dim Valid As Boolean
        Myquery = ""
        Dim InvoiceAmountRest As New GBasic.GBString
        Valid = True
        If GCommit Then Valid = GGlobal.MDB.BeginTransaction()
        If Valid Then
            Select Case GGlobal.MDB.BaseType
                Case GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess
                    Myquery = "UPDATE Invoice,PaymentInvoice SET Invoice.PaymentAmountRest=Invoice.PaymentAmountRest+PaymentInvoice.Amount "
                Case Else
                    Myquery = "UPDATE Invoice SET Invoice.PaymentAmountRest=Invoice.PaymentAmountRest+PaymentInvoice.Amount FROM PaymentInvoice"
            End Select
            Myquery = Myquery & " WHERE Invoice.CompanyCode = PaymentInvoice.CompanyCode "
            Myquery = Myquery & " AND Invoice.Code = PaymentInvoice.Invoice_Code "
            Myquery = Myquery & " AND  PaymentInvoice.CompanyCode " & Payment.CompanyCode.VBtoSQLEgal
            Myquery = Myquery & " AND  PaymentInvoice.Payment_Code " & Payment.Code.VBtoSQLEgal
        End If
        ' The invoices' PaymentAmountRest must be restored before the link rows it reads from are
        ' removed.
        If Valid Then Valid = GGlobal.MDB.ExecuteQuery(Myquery)

        If Valid Then
            Myquery = "DELETE FROM PaymentInvoice"
            Myquery = Myquery & " WHERE CompanyCode " & Payment.CompanyCode.VBtoSQLEgal
            Myquery = Myquery & " AND Payment_Code " & Payment.Code.VBtoSQLEgal

        End If
        If Valid Then Valid = GGlobal.MDB.ExecuteQuery(Myquery)
        If GCommit Then GGlobal.MDB.EndTransaction((Valid))
        If Not Valid Then
            GGlobal.GII.Error_Renamed.Class = "GMPayment"
            GGlobal.GII.Error_Renamed.Method = "DeleteAllLinkInvoice"
            GGlobal.GII.Error_Renamed.Info = Payment.CompanyCode.Value & " " & Payment.Code.Value
        End If
        DeleteAllLinkInvoice = Valid
    End Function
    '-------------------------------------------------------------------------------
    Public Function UnInvoicingPayment(ByRef Invoice As GInvoice, ByRef GCommit As Boolean) As Boolean
        ' Detaches every payment from one invoice. It refuses when a repayment is linked, or when
        ' the invoice amount is negative and any payment at all is linked; otherwise it restores
        ' each linked payment's AmountRest and deletes the links.
        Dim Nbr As Integer
        Dim Myquery As String = ""
        Dim PaymentNumber As GBasic.GBString = New GBasic.GBString
        Dim MValues As GBasic.GMDBResultSet = Nothing
        Dim Valid As Boolean
        Dim PaymentAmountRest As GBasic.GBDouble = New GBasic.GBDouble
        Dim PayAmount As GBasic.GBDouble = New GBasic.GBDouble
        Dim LinkAmount As GBasic.GBDouble = New GBasic.GBDouble
        Dim EndNumber As GBasic.GBDouble = New GBasic.GBDouble
        Dim CompanyCode As GBasic.GBString = New GBasic.GBString
        Dim Rest As GBasic.GBDouble = New GBasic.GBDouble
        Dim LinkInvoiceAmount As GBasic.GBString = New GBasic.GBString
        Valid = True
        If GCommit Then Valid = GGlobal.MDB.BeginTransaction()
        If Valid Then
            ' Counts repayment links to this invoice; once money has been paid back against the
            ' invoice, its links are not undone.
            Myquery = "SELECT count(*) as Nbr"
            Myquery = Myquery & " FROM Payment,PaymentInvoice"
            Myquery = Myquery & " WHERE Payment.CompanyCode=PaymentInvoice.CompanyCode "
            Myquery = Myquery & " AND Payment.Code=PaymentInvoice.Payment_Code "
            Myquery = Myquery & " AND Payment.PType=" & GDeclaration.EPaymentType.EPTRePayment
            Myquery = Myquery & " AND PaymentInvoice.CompanyCode " & Invoice.CompanyCode.VBtoSQLEgal
            Myquery = Myquery & " AND PaymentInvoice.Invoice_Code " & Invoice.Code.VBtoSQLEgal
        End If

        If Valid Then Valid = GGlobal.MDB.ExecuteQueryWithResult(Myquery, MValues, Nbr)
        ' count(*) always returns one row, so Nbr is the row count and the real count sits in the
        ' Nbr column; for example, two repayment links give a column value of 2, and the method
        ' stops with error code 1.
        If Nbr <> 0 Then
            If MValues.rdoColumns("Nbr").Value <> 0 Then
                GGlobal.GII.Error_Renamed.Init(GGlobal.MMessage, GDeclaration.EGIDomain.EGIDGMPayment, 1, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "UnInvoicingPayment", Invoice.CompanyCode.Value & " " & Invoice.Code.Value)
                Valid = False
            End If
        End If
        ' For a negative invoice amount, links of every payment type are counted, not only
        ' repayments.
        If Valid And Invoice.InvoiceAmount.Value < 0 Then
            If Valid Then
                Myquery = "SELECT count(*) as Nbr"
                Myquery = Myquery & " FROM Payment,PaymentInvoice"
                Myquery = Myquery & " WHERE Payment.CompanyCode=PaymentInvoice.CompanyCode "
                Myquery = Myquery & " AND Payment.Code=PaymentInvoice.Payment_Code "
                Myquery = Myquery & " AND PaymentInvoice.CompanyCode" & Invoice.CompanyCode.VBtoSQLEgal
                Myquery = Myquery & " AND PaymentInvoice.Invoice_Code" & Invoice.Code.VBtoSQLEgal
            End If
            If Valid Then Valid = GGlobal.MDB.ExecuteQueryWithResult(Myquery, MValues, Nbr)
            If Nbr <> 0 Then
                If MValues.rdoColumns("Nbr").Value <> 0 Then
                    GGlobal.GII.Error_Renamed.Init(GGlobal.MMessage, GDeclaration.EGIDomain.EGIDGMPayment, 1, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "UnInvoicingPayment", Invoice.CompanyCode.Value & " " & Invoice.Code.Value)
                    Valid = False
                End If
            End If
        End If

        ' Mirror of DeletePayment, but here the Payment side is credited; for example, a payment
        ' with AmountRest 0 linked for 40 goes back to AmountRest 40.
        If Valid Then
            Select Case GGlobal.MDB.BaseType
                Case GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess
                    Myquery = "UPDATE PaymentInvoice,Payment set Payment.AmountRest=Payment.AmountRest+PaymentInvoice.Amount "
                Case GBasic.GDeclaration.EDBDriverType.GDBOSQLServer
                    Myquery = "UPDATE Payment SET Payment.AmountRest = Payment.AmountRest + PaymentInvoice.Amount"
                    Myquery = Myquery & " FROM PaymentInvoice"
            End Select
            Myquery = Myquery & " WHERE Payment.CompanyCode=PaymentInvoice.CompanyCode "
            Myquery = Myquery & " AND Payment.Code=PaymentInvoice.Payment_Code "
            Myquery = Myquery & " AND PaymentInvoice.CompanyCode " & Invoice.CompanyCode.VBtoSQLEgal
            Myquery = Myquery & " AND PaymentInvoice.Invoice_Code " & Invoice.Code.VBtoSQLEgal
        End If
        ' Must run before the DELETE below, since the restored amounts are read from the
        ' PaymentInvoice rows.
        If Valid Then Valid = GGlobal.MDB.ExecuteQuery(Myquery)
        If Valid Then
            ' All links for the invoice are removed, whichever payments they belong to.
            Myquery = "DELETE FROM PaymentInvoice "
            Myquery = Myquery & " WHERE CompanyCode " & Invoice.CompanyCode.VBtoSQLEgal
            Myquery = Myquery & " AND Invoice_Code " & Invoice.Code.VBtoSQLEgal
        End If
        If Valid Then Valid = GGlobal.MDB.ExecuteQuery(Myquery)
        If GCommit Then GGlobal.MDB.EndTransaction((Valid))
        If Not Valid Then
            GGlobal.GII.Error_Renamed.Class = "GMPayment"
            GGlobal.GII.Error_Renamed.Method = "UnInvoicingPayment"
            GGlobal.GII.Error_Renamed.Info = Invoice.CompanyCode.Value & " " & Invoice.Code.Value
        End If
        UnInvoicingPayment = Valid
    End Function
End Class
