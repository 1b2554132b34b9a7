''' <summary>
''' A cash state: one shift of a user at a cash desk (of a model), its position among the shifts
''' of that user, desk and model, its accounting date, its ticket numbers and its status.
''' </summary>
Public Class GSCashState

    Private ReadOnly GSL As GGSale

    Public CompanyCode As New GBString
    ''' <summary>
    ''' referency interne pour poste de vente
    ''' </summary>
    Public InternalRef As New GBString
    Public UserCode As New GBString
    Public CashDeskCode As New GBString
    Public CashDeskModelCode As New GBString
    Public PositionNumber As Integer
    Public AccountingDate As New GBDate
    Public CreationDate As New GBDate(Now)
    Public NumFirstTicket As Integer
    Public NumLastTicket As Integer
    Public Status As GDeclaration.ECashStateStatus

    Friend Sub New(ByVal Owner As GGSale)
        GSL = Owner
    End Sub

    Public Function Update(Optional ByVal GCommit As Boolean = True) As Boolean
        Return GSL.UpdateSCashState(Me, GCommit)
    End Function

    ''' <summary>
    ''' The name of the cash state, company-user-model-desk: the current one under GPath\DB\company,
    ''' the others under the folder of their accounting date, with their position appended; e.g.
    ''' GPath\DB\C1\C1-U2-M3-D4.mdb and GPath\DB\C1\20240131\C1-U2-M3-D4-7.mdb.
    ''' </summary>
    Public Function GetFileName() As String
        Dim Folder As String = (New GBGlobal).GB.GPath & "\DB\" & CompanyCode.Value & "\"
        If Status <> GDeclaration.ECashStateStatus.ECSSCurrent Then Folder &= CDate(AccountingDate.Value).ToString("yyyyMMdd") & "\"
        Return Folder & GetFileNameWithOutPath()
    End Function

    Public Function GetFileNameWithOutPath() As String
        Dim FileName As String = CompanyCode.Value & "-" & UserCode.Value & "-" & CashDeskModelCode.Value & "-" & CashDeskCode.Value
        If Status <> GDeclaration.ECashStateStatus.ECSSCurrent Then FileName &= "-" & CStr(PositionNumber)
        Return FileName & ".mdb"
    End Function

    ''' <summary>
    ''' The first operation of a transaction of this cash state (Mode Ticket: of its sold tickets);
    ''' GSL.FindNextSOperationFromTransaction gives the others.
    ''' </summary>
    Public Function FindFirstSOperationFromTransactionEx(ByVal TransactionCode As Integer, ByVal Mode As GDeclaration.FindFirstSOperationFromTransactionModeEnum, ByRef SOperation As GSOperation) As Boolean
        Dim rs As GMDBResultSet = Nothing
        GSL.SetTransactionResult(Nothing)
        If Not GSL.OpenTransaction(TransactionCode, Mode, False, rs) OrElse rs.EOF Then Return False
        GGSale.InitSOperation(rs, SOperation)
        GSL.SetTransactionResult(rs)
        Return True
    End Function

    Public Function FindAllSOperationsFromTransactionEx(ByVal TransactionCode As Integer, ByVal Mode As GDeclaration.FindFirstSOperationFromTransactionModeEnum, ByRef SOperations As List(Of GSOperation)) As Boolean
        Return ReadAll(TransactionCode, Mode, False, SOperations)
    End Function

    Public Function FindAllPaymentOperationsFromTransaction(ByVal TransactionCode As Integer, ByRef SOperations As List(Of GSOperation)) As Boolean
        Return ReadAll(TransactionCode, GDeclaration.FindFirstSOperationFromTransactionModeEnum.All, True, SOperations)
    End Function

    Public Function FindFirstPaymentOperationFromTransaction(ByVal TransactionCode As Integer, ByRef SOperation As GSOperation) As Boolean
        Dim All As New List(Of GSOperation)
        If Not ReadAll(TransactionCode, GDeclaration.FindFirstSOperationFromTransactionModeEnum.All, True, All) OrElse All.Count = 0 Then Return False
        SOperation = All(0)
        Return True
    End Function

    Private Function ReadAll(ByVal TransactionCode As Integer, ByVal Mode As GDeclaration.FindFirstSOperationFromTransactionModeEnum, ByVal PaymentsOnly As Boolean, ByRef SOperations As List(Of GSOperation)) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GSL.OpenTransaction(TransactionCode, Mode, PaymentsOnly, rs) Then Return False
        If SOperations Is Nothing Then SOperations = New List(Of GSOperation)
        Do While Not rs.EOF
            Dim O As New GSOperation
            GGSale.InitSOperation(rs, O)
            SOperations.Add(O)
            rs.MoveNext()
        Loop
        Return True
    End Function

End Class
