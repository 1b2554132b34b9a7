''' <summary>
''' Stores one counter row per company code and cash-desk code in the SCashDesk table. It inserts
''' the row with the ticket counter reset to 1, rewrites both counters, or reads the row back into a
''' GSCashdesk. Each write builds its SQL by concatenation and, only when GCommit is True, wraps
''' that single statement in its own transaction; with GCommit False the statement runs inside
''' whatever transaction the caller has opened. On a write failure GD.Error gets the class, the
''' method and the key values, and reads succeed only when exactly one row matches.
''' </summary>
Friend Class GMSCashDesk

#Region "SCashDesk"

#Region "AddNew"
  Public Function AddNewSCashDesk(ByVal SCashDesk As GSCashdesk, ByVal GCommit As Boolean) As Boolean
    Dim sSql As String
    Dim bSuccess As Boolean

    bSuccess = True

    ' NumTicket is forced to 1 before the insert, so a new row always starts its ticket numbering
    ' at 1 whatever value the caller supplied.
    SCashDesk.NumTicket = 1

    sSql = "INSERT INTO SCashDesk (CompanyCode,CashDeskCode,NumTicket,NumInvoice)"
    sSql = sSql & " VALUES (" & SCashDesk.CompanyCode.VBtoSQL
    sSql = sSql & "," & SCashDesk.CashDeskCode.VBtoSQL
    sSql = sSql & "," & SCashDesk.NumTicket
    sSql = sSql & "," & SCashDesk.NumInvoice
    sSql = sSql & ")"

    ' If BeginTransaction fails, the query is skipped, and EndTransaction still receives False, so
    ' the failure is reported through bSuccess.
    If GCommit Then bSuccess = GGlobal.MDB.BeginTransaction()

    If bSuccess Then bSuccess = GGlobal.MDB.ExecuteQuery(sSql)

    If GCommit Then GGlobal.MDB.EndTransaction(bSuccess)

    If Not bSuccess Then
      GD.Error.Class = "GSCashDesk"
      GD.Error.Method = "AddNewSCashDesk"
      GD.Error.Info = SCashDesk.CompanyCode.Value & " " & SCashDesk.CashDeskCode.Value
    End If

    AddNewSCashDesk = bSuccess

  End Function

#End Region ' AddNew

#Region "Update"
  Public Function UpdateSCashDesk(ByVal SCashDesk As GSCashdesk, ByVal GCommit As Boolean) As Boolean
    Dim sSql As String
    Dim bSuccess As Boolean

    bSuccess = True

    sSql = "UPDATE SCashDesk SET"
    sSql = sSql & " NumTicket=" & SCashDesk.NumTicket
    sSql = sSql & ", NumInvoice=" & SCashDesk.NumInvoice
    ' No "=" is written after the column name, so the VBtoSQLEgal text supplies the comparison
    ' together with the quoted value.
    sSql = sSql & " WHERE CompanyCode" & SCashDesk.CompanyCode.VBtoSQLEgal
    sSql = sSql & " AND CashDeskCode" & SCashDesk.CashDeskCode.VBtoSQLEgal

    If GCommit Then bSuccess = GGlobal.MDB.BeginTransaction()
    If bSuccess Then bSuccess = GGlobal.MDB.ExecuteQuery(sSql)
    If GCommit Then GGlobal.MDB.EndTransaction(bSuccess)

    If Not bSuccess Then
      GD.Error.Class = "GMSCashDesk"
      GD.Error.Method = "UpdateSCashDesk"
      GD.Error.Info = SCashDesk.CompanyCode.Value & " " & SCashDesk.CashDeskCode.Value
    End If

    UpdateSCashDesk = bSuccess
  End Function
#End Region ' Update

#Region "Find Functions"
  Public Function FindSCashDesk(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskCode As GBasic.GBString, ByRef SCashDesk As GSCashdesk) As Boolean
    Dim bSuccess As Boolean
    Dim sSql As String
    Dim MyResult As DAO.Recordset
    Dim nCount As Integer

    bSuccess = True
    MyResult = Nothing

    sSql = "SELECT CompanyCode,CashDeskCode,NumTicket,NumInvoice"
    sSql = sSql & " FROM SCashDesk"
    sSql = sSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
    sSql = sSql & " AND CashDeskCode" & CashDeskCode.VBtoSQLEgal
    bSuccess = GGlobal.MDB.ExecuteQueryWithResult(sSql, MyResult, nCount)
    If bSuccess Then
      ' Zero rows and several rows both count as failure, and SCashDesk is then left untouched.
      If nCount = 1 Then
        Call InitSCashDesk(MyResult, SCashDesk)
      Else
        bSuccess = False
      End If
      ' The recordset is closed on every path where the query itself succeeded, including the
      ' row-count failure.
      MyResult.Close()
    End If

    FindSCashDesk = bSuccess
  End Function

  Private Sub InitSCashDesk(ByVal MyResult As DAO.Recordset, ByRef SCashDesk As GSCashdesk)
    With SCashDesk
      .CompanyCode.SQLToVB(MyResult.Fields("CompanyCode").Value)
      .CashDeskCode.SQLToVB(MyResult.Fields("CashDeskCode").Value)
      .NumTicket = CInt(MyResult.Fields("NumTicket").Value)
      ' A NULL NumInvoice leaves the field's previous value in place, while NumTicket is converted
      ' without a NULL check.
      If Not IsDBNull(MyResult.Fields("NumInvoice").Value) Then
        .NumInvoice = CInt(MyResult.Fields("NumInvoice").Value)
      End If
    End With
  End Sub
#End Region ' Find Functions

#End Region ' SCashDesk

End Class ' GMSCashDesk
