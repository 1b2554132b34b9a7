' Removes a client and everything recorded against it by issuing one DELETE per table in a fixed
' child-before-parent order, finishing with the client row itself. Detail tables that carry no
' client column are reached through an IN subquery on their parent table, so each of those
' statements must run while the parent rows still exist. Each statement is executed either through
' a GQuery object on the configured DSN or directly on the shared GGCI connection, depending on
' its ByQuery setting. A single Ok flag runs through all the steps. After the first failure, later
' statements are not executed and the photo file is kept. The error details on GGCI are then
' filled in before Ok is returned.
Partial Public Class GMClient

    ''' <summary>
    ''' Client supplies CompanyCode and Code, which together select the rows to remove. GCommit
    ''' matters only on the direct-connection path, where it wraps each DELETE in its own
    ''' BeginTransaction/EndTransaction pair. The result is True only when every statement that was
    ''' executed reported success.
    ''' </summary>
    Public Function DeleteClient(ByVal Client As GClient, ByVal GCommit As Boolean) As Boolean
        ' Used only near the end, to remove the client's photo from disk.
        Dim PhotoFile As New GBasic.GBasicFile
        ' One GQuery instance serves every statement; its DSN and Query values are reassigned
        ' before each AddNew call.
        Dim GRQuery As New GGQuery.GQuery
        ' Success flag shared by all steps. Once it is False, each later If Ok guard skips its
        ' statement.
        Dim Ok As Boolean
        Dim Query As String

        ' VB is case-insensitive, so ok and Ok are the same variable; starting at True lets the
        ' first statement run.
        ok = True
        'Suppression de la table SMICurrentOrder
        Query = "DELETE FROM SMICurrentOrder"
        ' The text from VBtoSQLEgal is appended directly after the column name with no operator in
        ' between, so it must supply the comparison as well as the value. Every WHERE clause below
        ' is built the same way.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' SMICurrentOrder rows are matched through the order codes of this client's CurrentOrder
        ' rows, which is why CurrentOrder itself is emptied only later. Deleting it first would
        ' make this subquery return nothing and leave these rows behind.
        Query = Query & " AND Order_Code IN (SELECT Order_Code FROM CurrentOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' The closing parenthesis ends the IN subquery. Both the outer table and the subquery are
        ' filtered on the same company code.
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        ' ByQuery chooses the execution path: a GQuery object on the configured DSN, or the shared
        ' GGCI connection directly. The same two-way block follows every statement in this method.
        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            ' On this path AddNew(True) executes the DELETE and its result becomes the new Ok;
            ' GCommit is not consulted here.
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            ' With GCommit True, the statement gets its own transaction, opened here and closed by
            ' EndTransaction(Ok) with the flag as it stands. Only the execute call is guarded by
            ' Ok; the two transaction calls run either way.
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table SMICancelOrder
        Query = "DELETE FROM SMICancelOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' Same shape for cancelled orders: detail rows first, matched through this client's
        ' CancelOrder codes.
        Query = Query & " AND Order_Code IN (SELECT Order_Code FROM CancelOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table SMIEditOrder
        Query = "DELETE FROM SMIEditOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' Edit orders follow the same rule, so EditOrder must still hold the client's rows at this
        ' point.
        Query = Query & " AND Order_Code IN (SELECT Order_Code FROM EditOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table SMIArchiveOrder
        Query = "DELETE FROM SMIArchiveOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' Archived orders likewise. All four order states are covered before any order table is
        ' touched.
        Query = Query & " AND Order_Code IN (SELECT Order_Code FROM ArchiveOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table SOCurrentOrder
        Query = "DELETE FROM SOCurrentOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' The SO detail tables use the same four parent tables as the SMI ones, so they too must
        ' run before the order tables below are emptied.
        Query = Query & " AND Order_Code IN (SELECT Order_Code FROM CurrentOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table SOCancelOrder
        Query = "DELETE FROM SOCancelOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' Cancelled-order details for the SO family, again resolved through CancelOrder.
        Query = Query & " AND Order_Code IN (SELECT Order_Code FROM CancelOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table SOEditOrder
        Query = "DELETE FROM SOEditOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Order_Code IN (SELECT Order_Code FROM EditOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table SOArchiveOrder
        Query = "DELETE FROM SOArchiveOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' Last of the SO detail tables; after this, no detail row still depends on the order
        ' tables.
        Query = Query & " AND Order_Code IN (SELECT Order_Code FROM ArchiveOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table CurrentOrder
        Query = "DELETE FROM CurrentOrder"
        ' Order tables carry the client code directly, so no subquery is needed. By now the SMI
        ' and SO rows tied to these orders have been removed.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table CancelOrder
        Query = "DELETE FROM CancelOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table EditOrder
        Query = "DELETE FROM EditOrder"
        ' Edit orders are cleared the same way as current and cancelled orders.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table ArchiveOrder
        Query = "DELETE FROM ArchiveOrder"
        ' ArchiveOrder is the last order table. Archived orders of the client go as well, not only
        ' active ones.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table PMICurrent
        Query = "DELETE FROM PMICurrent"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' Payment detail rows are matched on the parent's Code column rather than an Order_Code
        ' column, so the subquery selects Code from the payment order table.
        Query = Query & " AND Payment_Code IN (SELECT Code FROM CurrentPaymentOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table PMICancel
        Query = "DELETE FROM PMICancel"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' Cancelled-payment details, resolved through CancelPaymentOrder.
        Query = Query & " AND Payment_Code IN (SELECT Code FROM CancelPaymentOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table PMIEncash
        Query = "DELETE FROM PMIEncash"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' Worked case: for company 01 and client C042, the subquery collects the Code of every
        ' EncashPaymentOrder row with company 01 and client C042. PMIEncash rows of company 01
        ' whose Payment_Code is in that set are then removed.
        Query = Query & " AND Payment_Code IN (SELECT Code FROM EncashPaymentOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table PMIArchive
        Query = "DELETE FROM PMIArchive"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' Archived payment details, which must run before ArchivePaymentOrder is emptied further
        ' down.
        Query = Query & " AND Payment_Code IN (SELECT Code FROM ArchivePaymentOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table CurrentPaymentOrder
        Query = "DELETE FROM CurrentPaymentOrder"
        ' Payment order tables come after their four PMI tables, for the same reason the order
        ' tables come after the SMI and SO tables.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table CancelPaymentOrder
        Query = "DELETE FROM CancelPaymentOrder"
        ' Cancelled payment orders of the client.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table EncashPaymentOrder
        Query = "DELETE FROM EncashPaymentOrder"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        ' Encashed payment orders of the client.
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table ArchivePaymentOrder
        Query = "DELETE FROM ArchivePaymentOrder"
        ' Archived payment orders of the client, the last of the payment tables.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table ClientPaymentMoreInfo
        Query = "DELETE FROM ClientPaymentMoreInfo"
        ' MoreInfo rows are found by joining ClientPaymentOperation with ClientPaymentMoreInfo on
        ' company, cash state and internal reference, keeping operations that belong to this
        ' client. The outer DELETE then compares only the internal reference against the resulting
        ' set.
        Query = Query & " WHERE ClientPaymentOperation_InternalRef IN (SELECT P.InternalRef FROM ClientPaymentOperation AS P,"
        Query = Query & " ClientPaymentMoreInfo AS MI"
        Query = Query & " WHERE P.CompanyCode=MI.ClientPaymentOperation_CompanyCode"
        Query = Query & " AND P.CashState_InternalRef=MI.ClientPaymentOperation_CashStateRef"
        Query = Query & " AND P.InternalRef=MI.ClientPaymentOperation_InternalRef"
        ' Here the client filter uses the operation's ClientCompanyCode and ClientCode columns,
        ' not CompanyCode and Client_Code as in the order tables.
        Query = Query & " AND P.ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND P.ClientCode" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table ClientSaleMoreInfo
        Query = "DELETE FROM ClientSaleMoreInfo"
        ' Same construction for sales operations. It must come before the ClientSaleOperation
        ' delete below, which would otherwise remove the rows this subquery joins against.
        Query = Query & " WHERE ClientSaleOperation_InternalRef IN (SELECT S.InternalRef FROM ClientSaleOperation AS S,"
        Query = Query & " ClientSaleMoreInfo AS MI"
        Query = Query & " WHERE S.CompanyCode=MI.ClientSaleOperation_CompanyCode"
        Query = Query & " AND S.CashState_InternalRef=MI.ClientSaleOperation_CashStateRef"
        Query = Query & " AND S.InternalRef=ClientSaleOperation_InternalRef"
        Query = Query & " AND S.ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND S.ClientCode" & Client.Code.VBtoSQLEgal & ")"

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table ClientPaymentOperation
        Query = "DELETE FROM ClientPaymentOperation"
        ' Operations are filtered with both CompanyCode and ClientCompanyCode equal to the
        ' client's company code. An operation for this client recorded under a different
        ' CompanyCode is therefore left in place.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND ClientCode" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If


        'Suppression de la table ClientSaleOperation 
        Query = "DELETE FROM ClientSaleOperation "
        ' Same two-column company filter for sale operations.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND ClientCode" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table ClientBadgeHisto
        Query = "DELETE FROM BadgeHisto"
        ' The table deleted is BadgeHisto, keyed by CompanyCode and Client_Code.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la table ClientMileHisto
        Query = "DELETE FROM MileHisto"
        ' MileHisto names its client column ClientCode, without the underscore used by BadgeHisto
        ' above.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND ClientCode" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If


        'Suppression Table Member
        Query = "DELETE FROM [Member]"
        ' The square brackets quote Member as an identifier in the SQL text.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        'Suppression de la photo
        If Ok Then
            PhotoFile.Path = GGlobal.GGCI.PathPhoto & "\" & Client.Code.Value & ".jpg"
            ' IsAccessible(False) gates the delete, so a file that is not reachable is skipped.
            ' The outcome of Delete is not assigned to Ok.
            If PhotoFile.IsAccessible(False) Then
                Call PhotoFile.Delete()
            End If
        End If

        'Suppression de la table Client
        Query = "DELETE FROM Client"
        ' The Client row itself goes last, after every table above that refers to it by client
        ' code has been cleared.
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Client.Code.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            GRQuery.DSN.Value = GGlobal.GGCI.DSN
            GRQuery.Query.Value = Query
            If Ok Then
                Ok = GRQuery.AddNew(True)
            End If
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If Ok Then Ok = GGlobal.GGCI.ExecuteQuery(Query)
            If GCommit Then GGlobal.GGCI.EndTransaction(Ok)
        End If

        ' On failure, the shared error object records this class, this method and the client key
        ' as the company code, a space, then the client code. For example, company 01 and client
        ' C042 give "01 C042".
        If Not Ok Then
            GGlobal.GGCI.Error.Class = "GMClient"
            GGlobal.GGCI.Error.Method = "DeleteClient"
            GGlobal.GGCI.Error.Info = Client.CompanyCode.Value & " " & Client.Code.Value
        End If


        ' The result is False as soon as any step failed. Statements before that step have already
        ' been executed by then, and the ones after it were skipped.
        DeleteClient = Ok
    End Function

End Class
