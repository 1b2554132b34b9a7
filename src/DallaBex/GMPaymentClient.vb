' Writes and reads client payment operations and their linked extra-info rows by building SQL text
' and running it through GGlobal.GGCI. Every write method follows one pattern. It builds the
' statement from the object's fields and opens a transaction only when GCommit is True. It runs
' the query only if that succeeded, hands the outcome to EndTransaction, and on failure records
' the class, method and key values on GGCI.Error. Reading links works as a cursor:
' FindFirstLinkClientPaymentMoreInfo opens a result set kept in a field,
' FindNextLinkClientPaymentMoreInfo advances it, and InitPaymentMoreInfo copies the current row
' into the caller's strings.
Imports GBasic
Imports GData
Imports System.Runtime.InteropServices

<ProgId("GMPaymentClient_NET.GMPaymentClient")> Public Class GMPaymentClient
    ''' <summary>
    ''' Open result set shared by FindFirstLinkClientPaymentMoreInfo and
    ''' FindNextLinkClientPaymentMoreInfo. It is only meaningful between a FindFirst that returned
    ''' True and the FindNext that returns False, by which point it has been closed. There is one
    ''' per instance, so starting a new FindFirst replaces the cursor that FindNext walks.
    ''' </summary>
    Private LinkClientPaymentMoreInfoResult As GMDBResultSet
    ''' <summary>
    ''' Inserts one ClientPaymentOperation row and returns True when the insert ran. With GCommit
    ''' False no transaction is opened or closed here, so the insert joins whatever transaction the
    ''' caller already holds and the caller decides its fate.
    ''' </summary>
    Public Function AddNewClientPaymentOperation(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal GCommit As Boolean) As Boolean
        '********************************************************
        'Objet: Ajout d'un ClientPaymentOperation
        'Param : E : objet ClientPaymentOperation … ajouter
        '********************************************************

        'D‚clarations
        Dim GResult As Boolean
        Dim GRequest As String
        '- - - - - - - - - - - - - - -   
        GResult = True
        ' The column list and the VALUES list below must stay in the same order, because each
        ' value line feeds the column at the same position; adding a column means adding it in
        ' both places.
        GRequest = " INSERT INTO ClientPaymentOperation (CompanyCode,CashState_InternalRef,"
        GRequest = GRequest & "InternalRef,AccountingDate,TransactionCode,OperationType,OperationDate,"
        GRequest = GRequest & "PaymentTypeCode,MainCurrencyCode,Amount,Difference,CurrencyCode,"
        GRequest = GRequest & "CurrencyAmount,ContractCustomerCompanyCode,ContractCustomerCode,Voucher,"
        GRequest = GRequest & "ClientCompanyCode,ClientCode)"
        GRequest = GRequest & " VALUES (" & ClientPaymentOperation.Companycode.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.CashState_InternalRef.VBtoSQL
        ' InternalRef, TransactionCode and OperationType are concatenated as they are, without
        ' VBtoSQL, so they land in the statement as bare literals; the other fields go through
        ' their own VBtoSQL or DateTimeVBtoSQL rendering.
        GRequest = GRequest & "," & ClientPaymentOperation.InternalRef
        ' Dates are rendered for the database type reported by GGCI.BaseType, so the same object
        ' can yield different date literals on different back ends.
        GRequest = GRequest & "," & ClientPaymentOperation.AccountingDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        GRequest = GRequest & "," & ClientPaymentOperation.TransactionCode
        GRequest = GRequest & "," & ClientPaymentOperation.OperationType
        GRequest = GRequest & "," & ClientPaymentOperation.OperationDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        GRequest = GRequest & "," & ClientPaymentOperation.PaymentTypeCode.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.MainCurrencyCode.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.Amount.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.Difference.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.CurrencyCode.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.CurrencyAmount.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.ContractCustomerCompanyCode.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.ContractCustomerCode.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.Voucher.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.ClientCompanyCode.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.ClientCode.VBtoSQL
        GRequest = GRequest & ")"
        ' Only when GCommit is True does this method own a transaction; if BeginTransaction fails,
        ' GResult is False and the query below is skipped.
        If GCommit Then
            GResult = GGlobal.GGCI.BeginTransaction()
        End If
        If GResult Then
            GResult = GGlobal.GGCI.ExecuteQuery(GRequest)
        End If
        ' EndTransaction receives the outcome, so a failed query closes the transaction with a
        ' False result; it is called even when BeginTransaction itself returned False.
        If GCommit Then
            Call GGlobal.GGCI.EndTransaction(GResult)
        End If
        ' On failure the error record is tagged with the class, the method and the three key parts
        ' separated by spaces: company "A", cash state ref "3" and internal ref 7 give Info "A 3
        ' 7". On success GGCI.Error is left untouched.
        If GResult = False Then
            GGlobal.GGCI.Error.Class = "GMPaymentClient"
            GGlobal.GGCI.Error.Method = "AddNewClientPaymentOperation"
            GGlobal.GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & " " & ClientPaymentOperation.InternalRef
        End If
        AddNewClientPaymentOperation = GResult
    End Function
    ''' <summary>
    ''' Deletes the single operation matched by its three-part key. Rows in ClientPaymentMoreInfo
    ''' that point to it are not touched here; DeleteAllLinkClientPaymentMoreInfo removes those.
    ''' </summary>
    Public Function DeleteClientPaymentOperation(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal GCommit As Boolean) As Boolean
        '********************************************************
        'Objet: Suppression d'un ClientPaymentOperation
        'Param : E : objet ClientPaymentOperation … supprimer
        '********************************************************

        'D‚clarations
        Dim GResult As Boolean
        Dim GRequest As String
        '- - - - - - - - - - - - - - -   
        GResult = True
        GRequest = "DELETE FROM ClientPaymentOperation "
        ' VBtoSQLEgal is appended straight after the column name, so it supplies the comparison as
        ' well as the value; only InternalRef gets an explicit '='.
        GRequest = GRequest & " WHERE CompanyCode" & ClientPaymentOperation.Companycode.VBtoSQLEgal
        GRequest = GRequest & " AND CashState_InternalRef" & ClientPaymentOperation.CashState_InternalRef.VBtoSQLEgal
        GRequest = GRequest & " AND InternalRef=" & ClientPaymentOperation.InternalRef

        If GCommit Then
            GResult = GGlobal.GGCI.BeginTransaction()
        End If
        If GResult Then
            GResult = GGlobal.GGCI.ExecuteQuery(GRequest)
        End If
        If GCommit Then
            Call GGlobal.GGCI.EndTransaction(GResult)
        End If
        If GResult = False Then
            GGlobal.GGCI.Error.Class = "GMPaymentClient"
            GGlobal.GGCI.Error.Method = "DeleteClientPaymentOperation"
            GGlobal.GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & " " & ClientPaymentOperation.InternalRef
        End If
        DeleteClientPaymentOperation = GResult
    End Function
    ''' <summary>
    ''' Rewrites every non-key column of the operation matched by CompanyCode, CashState_InternalRef
    ''' and InternalRef.
    ''' </summary>
    Public Function UpdateClientPaymentOperation(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal GCommit As Boolean) As Boolean
        '********************************************************
        'Objet: M à J d'un ClientPaymentOperation
        'Param : E : objet ClientPaymentOperation de type Pseudo constant
        '********************************************************

        'D‚clarations
        Dim GResult As Boolean
        Dim GRequest As String
        '- - - - - - - - - - - - - - -   
        GResult = True
        'Construction de la requˆte de MàJ du ClientPaymentOperation
        GRequest = " UPDATE ClientPaymentOperation SET"
        ' Key columns are absent from SET and appear only in WHERE, so this method cannot move an
        ' operation to another key; that takes DeleteClientPaymentOperation followed by
        ' AddNewClientPaymentOperation. If no row matches the key, the statement changes nothing.
        GRequest = GRequest & " AccountingDate = " & ClientPaymentOperation.AccountingDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        GRequest = GRequest & ", TransactionCode = " & ClientPaymentOperation.TransactionCode
        GRequest = GRequest & ", OperationType = " & ClientPaymentOperation.OperationType
        GRequest = GRequest & ", OperationDate = " & ClientPaymentOperation.OperationDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        GRequest = GRequest & ", PaymentTypeCode = " & ClientPaymentOperation.PaymentTypeCode.VBtoSQL
        GRequest = GRequest & ", MainCurrencyCode = " & ClientPaymentOperation.MainCurrencyCode.VBtoSQL
        GRequest = GRequest & ", Amount = " & ClientPaymentOperation.Amount.VBtoSQL
        GRequest = GRequest & ", Difference = " & ClientPaymentOperation.Difference.VBtoSQL
        GRequest = GRequest & ", CurrencyCode = " & ClientPaymentOperation.CurrencyCode.VBtoSQL
        GRequest = GRequest & ", CurrencyAmount = " & ClientPaymentOperation.CurrencyAmount.VBtoSQL
        GRequest = GRequest & ", ContractCustomerCompanyCode = " & ClientPaymentOperation.ContractCustomerCompanyCode.VBtoSQL
        GRequest = GRequest & ", ContractCustomerCode = " & ClientPaymentOperation.ContractCustomerCode.VBtoSQL
        GRequest = GRequest & ", Voucher = " & ClientPaymentOperation.Voucher.VBtoSQL
        GRequest = GRequest & ", ClientCompanyCode = " & ClientPaymentOperation.ClientCompanyCode.VBtoSQL
        GRequest = GRequest & ", ClientCode = " & ClientPaymentOperation.ClientCode.VBtoSQL
        GRequest = GRequest & " WHERE CompanyCode" & ClientPaymentOperation.Companycode.VBtoSQLEgal
        GRequest = GRequest & " AND CashState_InternalRef" & ClientPaymentOperation.CashState_InternalRef.VBtoSQLEgal
        GRequest = GRequest & " AND InternalRef=" & ClientPaymentOperation.InternalRef

        If GCommit Then
            GResult = GGlobal.GGCI.BeginTransaction()
        End If
        If GResult Then
            GResult = GGlobal.GGCI.ExecuteQuery(GRequest)
        End If
        If GCommit Then
            Call GGlobal.GGCI.EndTransaction(GResult)
        End If
        If GResult = False Then
            GGlobal.GGCI.Error.Class = "GMPaymentClient"
            GGlobal.GGCI.Error.Method = "UpdateClientPaymentOperation"
            GGlobal.GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & " " & ClientPaymentOperation.InternalRef
        End If
        UpdateClientPaymentOperation = GResult
    End Function
    ''' <summary>
    ''' Removes every operation whose CompanyCode and ClientCode match the given client, whatever
    ''' its cash state; the match uses the operation's CompanyCode column, not ClientCompanyCode.
    ''' </summary>
    Public Function DeleteAllClientPaymentOperationOfClient(ByVal Client As GClient, ByVal GCommit As Boolean) As Boolean
        '********************************************************
        'Objet: Suppression de toutes les operations de paiement d'un client
        'Param : E : objet client
        '********************************************************

        'D‚clarations
        Dim GResult As Boolean
        Dim GRequest As String
        '- - - - - - - - - - - - - - -   
        GResult = True
        GRequest = "DELETE FROM ClientPaymentOperation"
        GRequest = GRequest & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        GRequest = GRequest & " AND ClientCode" & Client.Code.VBtoSQLEgal

        If GCommit Then
            GResult = GGlobal.GGCI.BeginTransaction()
        End If
        If GResult Then
            GResult = GGlobal.GGCI.ExecuteQuery(GRequest)
        End If
        If GCommit Then
            Call GGlobal.GGCI.EndTransaction(GResult)
        End If
        If GResult = False Then
            GGlobal.GGCI.Error.Class = "GMPaymentClient"
            GGlobal.GGCI.Error.Method = "DeleteAllClientPaymentOperationOfClient"
            ' Unlike the other methods, the key is logged as company and client code joined by a
            ' hyphen.
            GGlobal.GGCI.Error.Info = Client.CompanyCode.Value & "-" & Client.Code.Value
        End If
        DeleteAllClientPaymentOperationOfClient = GResult
    End Function
    ''' <summary>
    ''' Adds one ClientPaymentMoreInfo row tying an extra-info entry (MoreInfoCompanyCode,
    ''' MoreInfoCode) and its text to an operation. The row carries both the operation's InternalRef
    ''' and the separate InternalRef argument, each written as a bare number.
    ''' </summary>
    Public Function LinkClientPaymentMoreInfo(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal MoreInfoCompanyCode As GBasic.GBString, ByVal MoreInfoCode As GBasic.GBString, ByVal InternalRef As Double, ByVal Info As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        '********************************************************
        'Objet: Lien des autorisations associ‚es … une op‚ration
        'Param : E : objet ClientPaymentOperation 
        ' E : MoreInfoCode - code de l'info autorisations ou justificatif
        ' E : InternalRef - reference interne : associe un info
        '               … une autorisation identique
        '********************************************************

        'D‚clarations
        Dim GResult As Boolean
        Dim GRequest As String
        '- - - - - - - - - - - - - - -   
        GResult = True
        GRequest = "INSERT INTO ClientPaymentMoreInfo("
        ' The operation's CashState_InternalRef is stored in the column named
        ' ClientPaymentOperation_CashStateRef, so the link table's column names differ from the
        ' operation table's.
        GRequest = GRequest & "ClientPaymentOperation_CompanyCode,ClientPaymentOperation_CashStateRef,"
        GRequest = GRequest & "ClientPaymentOperation_InternalRef,InternalRef,MoreInfoCompanyCode,"
        GRequest = GRequest & "MoreInfoCode,Info)"
        GRequest = GRequest & " VALUES (" & ClientPaymentOperation.Companycode.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.CashState_InternalRef.VBtoSQL
        GRequest = GRequest & "," & ClientPaymentOperation.InternalRef
        GRequest = GRequest & "," & InternalRef
        GRequest = GRequest & "," & MoreInfoCompanyCode.VBtoSQL
        GRequest = GRequest & "," & MoreInfoCode.VBtoSQL
        GRequest = GRequest & "," & Info.VBtoSQL
        GRequest = GRequest & ")"
        If GCommit Then
            GResult = GGlobal.GGCI.BeginTransaction()
        End If
        If GResult Then
            GResult = GGlobal.GGCI.ExecuteQuery(GRequest)
        End If
        If GCommit Then
            Call GGlobal.GGCI.EndTransaction(GResult)
        End If
        If GResult = False Then
            GGlobal.GGCI.Error.Class = "GMPaymentClient"
            GGlobal.GGCI.Error.Method = "LinkClientPaymentMoreInfo"
            GGlobal.GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & " " & ClientPaymentOperation.InternalRef
        End If
        LinkClientPaymentMoreInfo = GResult
    End Function
    ''' <summary>
    ''' Removes the links of one operation to one extra-info code; every row matching the operation
    ''' key and both MoreInfo codes goes, whatever its own InternalRef.
    ''' </summary>
    Public Function UnLinkClientPaymentMoreInfo(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal MoreInfoCompanyCode As GBasic.GBString, ByVal MoreInfoCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        '********************************************************
        'Objet: Suppression d'un lien des autorisations 
        'Param : E : objet ClientPaymentMoreInfo
        '********************************************************

        'D‚clarations
        Dim GResult As Boolean
        Dim GRequest As String
        '- - - - - - - - - - - - - -    
        GResult = True
        'Construction de la requˆte de suppression de ClientPaymentMoreInfo
        GRequest = "DELETE FROM ClientPaymentMoreInfo"
        ' The operation key parts are compared with an explicit '=' and VBtoSQL here, while the
        ' MoreInfo codes use VBtoSQLEgal, which carries its own comparison.
        GRequest = GRequest & " WHERE ClientPaymentOperation_CompanyCode=" & ClientPaymentOperation.Companycode.VBtoSQL
        GRequest = GRequest & " AND ClientPaymentOperation_CashStateRef=" & ClientPaymentOperation.CashState_InternalRef.VBtoSQL
        GRequest = GRequest & " AND ClientPaymentOperation_InternalRef=" & ClientPaymentOperation.InternalRef
        GRequest = GRequest & " AND MoreInfoCompanyCode" & MoreInfoCompanyCode.VBtoSQLEgal
        GRequest = GRequest & " AND MoreInfoCode" & MoreInfoCode.VBtoSQLEgal
        If GCommit Then
            GResult = GGlobal.GGCI.BeginTransaction()
        End If
        If GResult Then
            GResult = GGlobal.GGCI.ExecuteQuery(GRequest)
        End If
        If GCommit Then
            Call GGlobal.GGCI.EndTransaction(GResult)
        End If
        If GResult = False Then
            GGlobal.GGCI.Error.Class = "GMPaymentClient"
            GGlobal.GGCI.Error.Method = "UnLinkClientPaymentMoreInfo"
            GGlobal.GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & " " & ClientPaymentOperation.InternalRef
        End If
        UnLinkClientPaymentMoreInfo = GResult
    End Function
    ''' <summary>
    ''' Removes all extra-info links of one operation, matching only the operation's three key
    ''' parts.
    ''' </summary>
    Public Function DeleteAllLinkClientPaymentMoreInfo(ByVal ClientPaymentOperation As GClientPaymentOperation, ByVal GCommit As Boolean) As Boolean
        '********************************************************
        'Objet: Suppression de lien vers les infos supplementaires (les autorisations)
        'Param : E : objet ClientPaymentOperation
        'Date de cr‚ation:15/02/2001
        '********************************************************

        'D‚clarations
        Dim GResult As Boolean
        Dim GRequest As String
        '- - - - - - - - - - - - - - -   
        GResult = True
        GRequest = "DELETE FROM ClientPaymentMoreInfo"
        GRequest = GRequest & " WHERE ClientPaymentOperation_CompanyCode" & ClientPaymentOperation.Companycode.VBtoSQLEgal
        GRequest = GRequest & " AND ClientPaymentOperation_CashStateRef" & ClientPaymentOperation.CashState_InternalRef.VBtoSQLEgal
        GRequest = GRequest & " AND ClientPaymentOperation_InternalRef=" & ClientPaymentOperation.InternalRef

        If GCommit Then
            GResult = GGlobal.GGCI.BeginTransaction()
        End If
        If GResult Then
            GResult = GGlobal.GGCI.ExecuteQuery(GRequest)
        End If
        If GCommit Then
            Call GGlobal.GGCI.EndTransaction(GResult)
        End If
        If GResult = False Then
            GGlobal.GGCI.Error.Class = "GMPaymentClient"
            GGlobal.GGCI.Error.Method = "DeleteAllLinkClientPaymentMoreInfo"
            GGlobal.GGCI.Error.Info = ClientPaymentOperation.Companycode.Value & " " & ClientPaymentOperation.CashState_InternalRef.Value & " " & ClientPaymentOperation.InternalRef
        End If
        DeleteAllLinkClientPaymentMoreInfo = GResult
    End Function
    ''' <summary>
    ''' Starts a walk over the links of one operation and copies the first row's
    ''' MoreInfoCompanyCode, MoreInfoCode and Info into the ByRef arguments. When nothing matches it
    ''' returns False, with the cursor closed and the arguments untouched. Otherwise it returns the
    ''' query result and leaves the cursor open on the first row for
    ''' FindNextLinkClientPaymentMoreInfo.
    ''' </summary>
    Public Function FindFirstLinkClientPaymentMoreInfo(ByVal ClientPaymentOperation As GClientPaymentOperation, ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString) As Boolean
        '********************************************************
        'Objet: Recherche de la premiere ClientPaymentMoreInfo
        'Param : E : objet ClientPaymentOperation
        '       R : clé de la premiere ClientPaymentMoreInfo trouvée
        'Date de cr‚ation:15/02/2001
        '********************************************************

        'D‚clarations
        Dim GResult As Boolean
        Dim GRequest As String
        Dim GCount As Integer

        '- - - - - - - - - - - - - -   
        GResult = True

        ' The selected column names must match the names InitPaymentMoreInfo reads from the
        ' current row.
        GRequest = "SELECT MoreInfoCompanyCode,MoreInfoCode,Info"
        GRequest = GRequest & " FROM ClientPaymentMoreInfo "
        GRequest = GRequest & " WHERE ClientPaymentOperation_CompanyCode" & ClientPaymentOperation.Companycode.VBtoSQLEgal
        GRequest = GRequest & " AND ClientPaymentOperation_CashStateRef" & ClientPaymentOperation.CashState_InternalRef.VBtoSQLEgal
        GRequest = GRequest & " AND ClientPaymentOperation_InternalRef=" & ClientPaymentOperation.InternalRef

        'Execution de la requete
        GResult = GGlobal.GGCI.ExecuteQueryWithResult(GRequest, LinkClientPaymentMoreInfoResult, GCount)
        ' A zero count overrides the query result, so an empty match and a failed query both
        ' return False; the result set is closed only if one was returned.
        If GCount = 0 Then
            If Not LinkClientPaymentMoreInfoResult Is Nothing Then LinkClientPaymentMoreInfoResult.Close()
            GResult = False
        Else
            Call InitPaymentMoreInfo(MoreInfoCompanyCode, MoreInfoCode, Info)
        End If
        FindFirstLinkClientPaymentMoreInfo = GResult
    End Function
    ''' <summary>
    ''' Advances the cursor opened by FindFirstLinkClientPaymentMoreInfo and copies the next row
    ''' into the arguments. Call it only after FindFirst returned True and until a call returns
    ''' False, because it uses the stored result set without checking it. The usual loop calls
    ''' FindFirst once, then FindNext until it returns False.
    ''' </summary>
    Public Function FindNextLinkClientPaymentMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString) As Boolean
        '********************************************************
        'Objet: Recherche de la ClientPaymentMoreInfo suivante
        'Param : R : cl‚ de la premiere ClientPaymentOperation trouv‚e
        'Date de cr‚ation: 15/02/2001
        '********************************************************

        'D‚clarations
        Dim GResult As Boolean

        '- - - - - - - - - - - - - -   
        GResult = True

        LinkClientPaymentMoreInfoResult.MoveNext()
        ' Reaching the end closes the result set and returns False with the arguments left as they
        ' were, which ends the caller's loop.
        If LinkClientPaymentMoreInfoResult.EOF Then
            LinkClientPaymentMoreInfoResult.Close()
            GResult = False
        End If
        If GResult Then
            'Initialisation des cl‚s
            Call InitPaymentMoreInfo(MoreInfoCompanyCode, MoreInfoCode, Info)
        End If
        FindNextLinkClientPaymentMoreInfo = GResult
    End Function
    ''' <summary>
    ''' Reads the current row of the stored result set by column name and converts each value into
    ''' the caller's GBString objects through SQLToVB; those objects must already exist, since
    ''' methods are called on them.
    ''' </summary>
    Private Sub InitPaymentMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString)
        Call MoreInfoCompanyCode.SQLToVB(LinkClientPaymentMoreInfoResult.rdoColumns("MoreInfoCompanyCode").Value)
        Call MoreInfoCode.SQLToVB(LinkClientPaymentMoreInfoResult.rdoColumns("MoreInfoCode").Value)
        Call Info.SQLToVB(LinkClientPaymentMoreInfoResult.rdoColumns("Info").Value)
    End Sub
End Class
