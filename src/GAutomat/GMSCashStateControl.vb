''' <summary>
''' Keeps rows of the SCashStateControl table, keyed by company code and internal reference, as a
''' copy of the global cash state GSL.SCashState. Before building their SQL, the add and update
''' paths overwrite the passed record with the global state's fields, so that global must hold the
''' intended values first; TurnOver is the only column they take from the caller. The lookup by
''' internal reference requires exactly one row, and FindNumFirstTicket derives the next ticket
''' number from the highest NumLastTicket already stored. Writes follow the same
''' optional-transaction pattern as the other data classes and set GD.Error on failure.
''' </summary>
Friend Class GMSCashStateControl

#Region "SCashStateControl"

#Region "AddNew"

  Public Function AddNewSCashStateControl(ByVal SCashStateControl As GSCashStateControl, ByVal GCommit As Boolean) As Boolean
    Dim sSql As String
    Dim bSuccess As Boolean

    bSuccess = True

    ' After this copy, every inserted column except TurnOver comes from GSL.SCashState, including
    ' the key columns CompanyCode and InternalRef.
    CopySCashStateToSCashStateControl(SCashStateControl)

    sSql = "Insert Into SCashStateControl (CompanyCode,InternalRef,UserCode,CashDeskCode,"
    sSql = sSql & "CashDeskModelCode,CreationDate,PositionNumber,AccountingDate,NumFirstTicket,"
    sSql = sSql & "NumLastTicket,Status,TurnOver)"
    sSql = sSql & " Values (" & SCashStateControl.CompanyCode.VBtoSQL
    sSql = sSql & "," & SCashStateControl.InternalRef.VBtoSQL
    sSql = sSql & "," & SCashStateControl.UserCode.VBtoSQL
    sSql = sSql & "," & SCashStateControl.CashDeskCode.VBtoSQL
    sSql = sSql & "," & SCashStateControl.CashDeskModelCode.VBtoSQL
    ' CreationDate is written with its time and AccountingDate as a date only, each formatted for
    ' the database type reported by MDB.BaseType.
    sSql = sSql & "," & SCashStateControl.CreationDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
    sSql = sSql & "," & SCashStateControl.PositionNumber
    sSql = sSql & "," & SCashStateControl.AccountingDate.DateVBtoSQL(GGlobal.MDB.BaseType)
    sSql = sSql & "," & SCashStateControl.NumFirstTicket
    sSql = sSql & "," & SCashStateControl.NumLastTicket
    ' Status is concatenated as a number; InitSCashStateControl reads it back with CInt and
    ' converts it to ECashStateStatus.
    sSql = sSql & "," & SCashStateControl.Status
    sSql = sSql & "," & SCashStateControl.TurnOver.VBtoSQL
    sSql = sSql & ")"

    If GCommit Then bSuccess = GGlobal.MDB.BeginTransaction()

    If bSuccess Then bSuccess = GGlobal.MDB.ExecuteQuery(sSql)

    If GCommit Then GGlobal.MDB.EndTransaction(bSuccess)

    If Not bSuccess Then
      GD.Error.Class = "GSCashStateControl"
      GD.Error.Method = "AddNewSCashStateControl"
      GD.Error.Info = SCashStateControl.InternalRef.Value & " " & SCashStateControl.CompanyCode.Value
    End If

    AddNewSCashStateControl = bSuccess

  End Function

  ''' <summary>
  ''' Copies the key, the user, cash desk and model, the position, both dates, the ticket range and
  ''' the status. TurnOver is left as the caller set it, which is why both writers still read it
  ''' from the passed record.
  ''' </summary>
  Private Sub CopySCashStateToSCashStateControl(ByRef SCashStateControl As GSCashStateControl)
    SCashStateControl.CompanyCode.Value = GSL.SCashState.CompanyCode.Value
    SCashStateControl.InternalRef.Value = GSL.SCashState.InternalRef.Value
    SCashStateControl.UserCode.Value = GSL.SCashState.UserCode.Value
    SCashStateControl.CashDeskCode.Value = GSL.SCashState.CashDeskCode.Value
    SCashStateControl.CashDeskModelCode.Value = GSL.SCashState.CashDeskModelCode.Value
    SCashStateControl.PositionNumber = GSL.SCashState.PositionNumber
    SCashStateControl.AccountingDate.Value = GSL.SCashState.AccountingDate.Value
    SCashStateControl.CreationDate.Value = GSL.SCashState.CreationDate.Value
    SCashStateControl.NumFirstTicket = GSL.SCashState.NumFirstTicket
    SCashStateControl.NumLastTicket = GSL.SCashState.NumLastTicket
    SCashStateControl.Status = GSL.SCashState.Status

  End Sub

#End Region ' AddNew

#Region "Find Functions"

  Public Function FindSCashStateControlFromInternalRef(ByVal CompanyCode As GBasic.GBString, ByVal InternalRef As GBasic.GBString, _
                                                ByRef SCashStateControl As GSCashStateControl) As Boolean
    Dim bSuccess As Boolean
    Dim sSql As String
    Dim MyResult As DAO.Recordset
    Dim nCount As Integer

    bSuccess = True
    MyResult = Nothing

    sSql = "SELECT CompanyCode,InternalRef,UserCode,CashDeskCode,CashDeskModelCode,"
    sSql = sSql & "PositionNumber,CreationDate,AccountingDate,NumFirstTicket,NumLastTicket,Status,TurnOver"
    sSql = sSql & " FROM SCashStateControl "
    sSql = sSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
    sSql = sSql & " AND InternalRef" & InternalRef.VBtoSQLEgal
    bSuccess = GGlobal.MDB.ExecuteQueryWithResult(sSql, MyResult, nCount)
    If bSuccess Then
      ' A missing row and a duplicated key both return False without filling SCashStateControl.
      If nCount <> 1 Then
        bSuccess = False
      Else
        Call InitSCashStateControl(MyResult, SCashStateControl)
      End If
      MyResult.Close()
    End If

    FindSCashStateControlFromInternalRef = bSuccess
  End Function

  ''' <summary>
  ''' Finds the ticket number that continues after the highest NumLastTicket stored for this
  ''' company, user, cash desk and model. For example, a stored maximum of 57 gives 58. With no
  ''' matching rows it sets 1 but returns False, so a False result means either that (value 1) or a
  ''' failed query (NumFirstTicket left as passed).
  ''' </summary>
  Public Function FindNumFirstTicket(ByVal CompanyCode As GBasic.GBString, ByVal UserCode As GBasic.GBString, _
                            ByVal CashDeskModelCode As GBasic.GBString, ByVal CashDeskCode As GBasic.GBString, _
                            ByRef NumFirstTicket As Integer) As Boolean
    Dim bSuccess As Boolean
    Dim sSql As String
    Dim MyResult As DAO.Recordset
    Dim nCount As Integer

    bSuccess = True
    MyResult = Nothing

    ' An aggregate always yields one row, so nCount is not checked and emptiness shows up as a
    ' NULL maximum.
    sSql = "SELECT MAX(NumLastTicket) AS MaxNumLastTicket"
    sSql = sSql & " FROM SCashStateControl "
    sSql = sSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
    sSql = sSql & " AND UserCode" & UserCode.VBtoSQLEgal
    sSql = sSql & " AND CashDeskCode" & CashDeskCode.VBtoSQLEgal
    sSql = sSql & " AND CashDeskModelCode" & CashDeskModelCode.VBtoSQLEgal
    bSuccess = GGlobal.MDB.ExecuteQueryWithResult(sSql, MyResult, nCount)
    If bSuccess Then
      If IsDBNull(MyResult.Fields("MaxNumLastTicket").Value) Then
        NumFirstTicket = 1
        bSuccess = False
      Else
        NumFirstTicket = CInt(MyResult.Fields("MaxNumLastTicket").Value) + 1
      End If
      MyResult.Close()
    End If
    FindNumFirstTicket = bSuccess
  End Function

  ''' <summary>
  ''' Maps one recordset row to the record by column name; only the Status column needs an extra
  ''' conversion from integer to the enum.
  ''' </summary>
  Private Sub InitSCashStateControl(ByVal MyResult As DAO.Recordset, ByRef SCashStateControl As GSCashStateControl)
    With SCashStateControl
      .CompanyCode.SQLToVB(MyResult.Fields("CompanyCode").Value)
      .InternalRef.SQLToVB(MyResult.Fields("InternalRef").Value)
      .UserCode.SQLToVB(MyResult.Fields("UserCode").Value)
      .CashDeskCode.SQLToVB(MyResult.Fields("CashDeskCode").Value)
      .CashDeskModelCode.SQLToVB(MyResult.Fields("CashDeskModelCode").Value)
      .PositionNumber = CInt(MyResult.Fields("PositionNumber").Value)
      .AccountingDate.Value = CDate(MyResult.Fields("AccountingDate").Value)
      .CreationDate.Value = CDate(MyResult.Fields("CreationDate").Value)
      .NumFirstTicket = CInt(MyResult.Fields("NumFirstTicket").Value)
      .NumLastTicket = CInt(MyResult.Fields("NumLastTicket").Value)
      .TurnOver.Value = CDbl(MyResult.Fields("TurnOver").Value)
      .Status = CType(CInt(MyResult.Fields("Status").Value), GSale.GDeclaration.ECashStateStatus)

    End With
  End Sub

#End Region ' Find Functions

#Region "Update"

  ''' <summary>
  ''' The key in the WHERE clause comes from GSL.SCashState after the copy, so the row updated is
  ''' the global state's row whatever key the caller set. CreationDate is not part of the SET list
  ''' and keeps its inserted value.
  ''' </summary>
  Public Function UpdateSCashStateControl(ByVal SCashStateControl As GSCashStateControl, ByVal GCommit As Boolean) As Boolean
    Dim sSql As String
    Dim bSuccess As Boolean

    bSuccess = True

    CopySCashStateToSCashStateControl(SCashStateControl)

    ' CompanyCode and InternalRef are not updated because they form the key that selects the row.
    sSql = "UPDATE SCashStateControl SET UserCode=" & SCashStateControl.UserCode.VBtoSQL
    sSql = sSql & ", CashDeskCode=" & SCashStateControl.CashDeskCode.VBtoSQL
    sSql = sSql & ", CashDeskModelCode=" & SCashStateControl.CashDeskModelCode.VBtoSQL
    sSql = sSql & ", PositionNumber=" & SCashStateControl.PositionNumber
    sSql = sSql & ", AccountingDate=" & SCashStateControl.AccountingDate.DateVBtoSQL(GGlobal.MDB.BaseType)
    sSql = sSql & ", NumFirstTicket=" & SCashStateControl.NumFirstTicket
    sSql = sSql & ", NumLastTicket=" & SCashStateControl.NumLastTicket
    sSql = sSql & ", Status=" & SCashStateControl.Status
    sSql = sSql & ", TurnOver=" & SCashStateControl.TurnOver.VBtoSQL
    sSql = sSql & " WHERE CompanyCode" & SCashStateControl.CompanyCode.VBtoSQLEgal
    sSql = sSql & " AND InternalRef" & SCashStateControl.InternalRef.VBtoSQLEgal

    If GCommit Then bSuccess = GGlobal.MDB.BeginTransaction()
    If bSuccess Then bSuccess = GGlobal.MDB.ExecuteQuery(sSql)
    If GCommit Then GGlobal.MDB.EndTransaction(bSuccess)

    If Not bSuccess Then
      GD.Error.Class = "GMSOperation"
      GD.Error.Method = "UpdateSCashStateControl"
      GD.Error.Info = SCashStateControl.InternalRef.Value
    End If

    UpdateSCashStateControl = bSuccess
  End Function

#End Region 'Update
#End Region ' SCashStateControl

End Class ' GMSCashStateControl
