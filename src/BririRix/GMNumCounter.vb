' Stores numbering counters in the NumCounter table, keyed by Code together with CompanyCode, and
' advances and reads their current value. AddNew, Update and Delete share one pattern: with
' GCommit set they open a transaction, run their SQL only if that succeeded, then end the
' transaction with the outcome flag. With GCommit cleared they neither begin nor end a
' transaction, so they can run inside a caller's larger unit of work. Find loads one row through
' GetFieldList and InitWithResult. Delete and IsDeleteValid both work through the column
' expressions that use a counter, and GetCurrentValue relies on the counter's own IsExceeded
' check.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Friend Class GMNumCounter
	
    ''' <summary>
    ''' Column and value lists are built in the same order, so a field added to one must be added at
    ''' the same position in the other; the result is False if beginning the transaction or the
    ''' insert fails.
    ''' </summary>
    Public Function AddNew(ByVal NumCounter As GNumCounter, ByVal GCommit As Boolean) As Boolean
        Dim tmpQuery As String
        Dim NoError As Boolean
        NoError = True
        If GCommit Then
            NoError = MDB.BeginTransaction
        End If
        If NoError Then
            tmpQuery = "INSERT INTO NumCounter (CompanyCode,Code,Label,CurrentValue"
            tmpQuery = tmpQuery & ",EndValue,StepValue,Comment)"
            tmpQuery = tmpQuery & "VALUES(" & NumCounter.CompanyCode.VBtoSQL
            tmpQuery = tmpQuery & "," & NumCounter.Code.VBtoSQL
            tmpQuery = tmpQuery & "," & NumCounter.Label.VBtoSQL
            tmpQuery = tmpQuery & "," & NumCounter.CurrentValue.VBtoSQL
            tmpQuery = tmpQuery & "," & NumCounter.EndValue.VBtoSQL
            tmpQuery = tmpQuery & "," & NumCounter.StepValue.VBtoSQL
            tmpQuery = tmpQuery & "," & NumCounter.Comment.VBtoSQL
            tmpQuery = tmpQuery & ")"
            NoError = MDB.ExecuteQuery(tmpQuery)
        End If
        ' The outcome flag is passed on, so a failed begin or statement reaches EndTransaction as
        ' False.
        If GCommit Then
            MDB.EndTransaction(NoError)
        End If
        AddNew = NoError
    End Function

    Public Function Delete(ByVal NumCounter As GNumCounter, ByVal GCommit As Boolean) As Boolean
        Dim tmpQuery As String
        Dim NoError As Boolean
        NoError = True
        If GCommit Then
            NoError = MDB.BeginTransaction
        End If
        'Supression dans les objets rattache
        If NoError Then
            ' Links from column expressions are removed before the row itself; if unlinking fails
            ' the DELETE is skipped and the failure reaches EndTransaction.
            NoError = MColExp.UnlinkAllColExpFromNumCounter(NumCounter, False)
        End If
        If NoError Then
            ' VBtoSQLEgal supplies the comparison that follows the column name, so no "=" is
            ' written here.
            tmpQuery = "DELETE FROM NumCounter WHERE Code" & NumCounter.Code.VBtoSQLEgal
            tmpQuery = tmpQuery & " AND CompanyCode" & NumCounter.CompanyCode.VBtoSQLEgal
            NoError = MDB.ExecuteQuery(tmpQuery)
        End If
        If GCommit Then
            MDB.EndTransaction(NoError)
        End If
        Delete = NoError
    End Function

    ''' <summary>
    ''' Code and CompanyCode appear only in the WHERE clause, so this method cannot rename a counter
    ''' or move it to another company.
    ''' </summary>
    Public Function Update(ByVal NumCounter As GNumCounter, ByVal GCommit As Boolean) As Boolean
        Dim tmpQuery As String
        Dim NoError As Boolean
        NoError = True
        If GCommit Then
            NoError = MDB.BeginTransaction
        End If
        If NoError Then
            tmpQuery = "UPDATE NumCounter SET Label=" & NumCounter.Label.VBtoSQL
            tmpQuery = tmpQuery & ",CurrentValue=" & NumCounter.CurrentValue.VBtoSQL
            tmpQuery = tmpQuery & ",EndValue=" & NumCounter.EndValue.VBtoSQL
            tmpQuery = tmpQuery & ",StepValue=" & NumCounter.StepValue.VBtoSQL
            tmpQuery = tmpQuery & ",Comment=" & NumCounter.Comment.VBtoSQL
            tmpQuery = tmpQuery & " WHERE Code" & NumCounter.Code.VBtoSQLEgal
            tmpQuery = tmpQuery & " AND CompanyCode" & NumCounter.CompanyCode.VBtoSQLEgal
            NoError = MDB.ExecuteQuery(tmpQuery)
        End If
        If GCommit Then
            Call MDB.EndTransaction(NoError)
        End If
        Update = NoError
    End Function

    ''' <summary>
    ''' NumCounter is filled only on success; the result set is closed on both paths.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef NumCounter As GNumCounter) As Boolean
        Dim Row As Integer
        Dim SQLRequest As String
        Dim NoError As Boolean
        Dim result As GBasic.GMDBResultSet = Nothing

        SQLRequest = "SELECT " & GetFieldList
        SQLRequest = SQLRequest & " FROM NumCounter WHERE Code" & Code.VBtoSQLEgal
        SQLRequest = SQLRequest & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
        NoError = MDB.ExecuteQueryWithResult(SQLRequest, result, Row)
        ' Success needs exactly one row: a key that matches no row, or two rows, gives False and
        ' records message 44/0 with the requested Code.
        NoError = NoError And Row = 1
        If (NoError) Then
            Call InitWithResult(result, NumCounter)
        Else
            GGEXPI.Error.Init(MMessage, 44, 0, 0, "GMNumCounter", "Find", Code.Value, "", 0, "")
        End If
        If Not result Is Nothing Then result.Close()
        Find = NoError
    End Function

    Private Function GetFieldList() As String
        GetFieldList = "CompanyCode,Code,Label,CurrentValue,EndValue,StepValue,Comment"
    End Function

    ''' <summary>
    ''' Text fields go through SQLToVB while the three numeric fields take the column value
    ''' directly.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef NumCounter As GNumCounter)
        NumCounter.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        NumCounter.Code.SQLToVB(result.rdoColumns("Code").Value)
        NumCounter.Label.SQLToVB(result.rdoColumns("Label").Value)
        NumCounter.CurrentValue.Value = result.rdoColumns("CurrentValue").Value
        NumCounter.EndValue.Value = result.rdoColumns("EndValue").Value
        NumCounter.StepValue.Value = result.rdoColumns("StepValue").Value
        NumCounter.Comment.SQLToVB(result.rdoColumns("Comment").Value)
    End Sub

    ''' <summary>
    ''' Returns True without any dialog when no column expression uses the counter. Otherwise it
    ''' builds one line per use with the line code and a two-digit order (order 7 shows as "07") and
    ''' returns True only when the user closes the delete list with OK.
    ''' </summary>
    Public Function IsDeleteValid(ByVal NumCounter As GNumCounter) As Boolean
        Dim ColExp As GColExp
        Dim Found As Boolean
        Dim DeleteList As GUI.GDeleteList
        Dim CollOfMeasures As New Collection
        Dim Appli As Boolean

        DeleteList = New GUI.GDeleteList
        ColExp = New GColExp
        Appli = True
        Found = MColExp.FindFirstColExpUsingNumCounter(NumCounter, ColExp)
        While Found
            Call CollOfMeasures.Add(MMessage.FindMessage(32, 3) & " " & ColExp.Line_Code.Value & " - " & MMessage.FindMessage(32, 4) & " " & VB6.Format(ColExp.NumOrder, "00"))
            Found = MColExp.FindNextColExpUsingNumCounter(ColExp)
        End While
        If CollOfMeasures.Count() > 0 Then
            DeleteList.EnableDelete = True
            DeleteList.ObjectCode = NumCounter.Code.Value
            'Display the dialog box
            Appli = UpgradeSupport.GUIGUIGlobal_definst.GU.ShowDeleteList(DeleteList, CollOfMeasures) = System.Windows.Forms.DialogResult.OK
        End If
        IsDeleteValid = Appli
    End Function

    ''' <summary>
    ''' No end check is made here, so the value may pass EndValue; any runtime error in the addition
    ''' jumps to the handler, which records message 44/2 and returns False.
    ''' </summary>
    Public Function SetNextValue(ByRef NumCounter As GNumCounter) As Boolean
        On Error GoTo Err_TimeHdl
        With NumCounter
            .CurrentValue.Value = .CurrentValue.Value + .StepValue.Value
        End With
        SetNextValue = True
        Exit Function
Err_TimeHdl:
        GGEXPI.Error.Init(MMessage, 44, 2, 0, "GMNumCounter", "Calculate", NumCounter.Code.Value, "", 0, "")
        SetNextValue = False
    End Function

    ''' <summary>
    ''' An exceeded counter records message 44/1 with "code=value". Outside Automatic mode the
    ''' counter is shown so the user can change it, then checked again. CurrentValue is written only
    ''' on success and otherwise keeps the caller's value.
    ''' </summary>
    Public Function GetCurrentValue(ByVal NumCounter As GNumCounter, ByRef CurrentValue As String) As Boolean
        With NumCounter
            GetCurrentValue = Not .IsExceeded
            If (Not GetCurrentValue) Then
                GGEXPI.Error.Init(MMessage, 44, 1, 0, "GMNumCounter", "GetCurrentValue", .Code.Value & "=" & .CurrentValue.Value, "", 0, "")
                If (Not Automatic) Then
                    Call .Show(True)
                    GetCurrentValue = Not .IsExceeded
                End If
            End If
            If (GetCurrentValue) Then
                CurrentValue = .CurrentValue.Value
            End If
        End With
    End Function

    ''' <summary>
    ''' The direction follows the sign of StepValue: step 1, current 11, end 10 gives True; step -1,
    ''' current 4, end 5 gives True. Reaching EndValue exactly, or a step of 0, is never exceeded.
    ''' </summary>
    Public Function IsCurrentValueExceeded(ByVal CurrentValue As Double, ByVal EndValue As Double, ByVal StepValue As Double) As Boolean
        IsCurrentValueExceeded = (StepValue < 0 And CurrentValue < EndValue) Or (StepValue > 0 And CurrentValue > EndValue)
    End Function

    Private Enum EGMNumCounter
        ENumCounterNotFound = 0 'Numérateur introuvable
        ENumCounterExceeded     'Numérateur arrivé en fin
        ENumCounterOverFlow     'Numérateur en dépassement
    End Enum

End Class
