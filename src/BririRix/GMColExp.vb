' Reads, writes and rewrites ColExp rows, the column definitions stored per company and line, with
' an optional link to a translation and to a num counter. The two FindFirst…/FindNext… pairs each
' keep their own result-set field open between calls, so a FindFirst has to run before its
' FindNext; the cursor closes itself after the last row, or through CloseAllResults. The three
' loaders build their SELECT from GetFieldList and copy each row through InitWithResult, and the
' four writers take a GCommit flag that makes them open and end their own transaction. The rest of
' the class changes a column's Val in place: FormatVal formats and fits it to SizeMin/SizeMax, and
' the Expand methods replace it with looked-up data, reporting failures through GGEXPI.Error.
Option Explicit On

Imports GBasic
Imports GData
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class GMColExp
	
    Private Result As GMDBResultSet
    ''' <summary>
    ''' Cursor shared by FindFirstColExpUsingNumCounter and FindNextColExpUsingNumCounter; between
    ''' calls it sits on the row last copied into the caller's ColExp.
    ''' </summary>
    Private ResultUsingNumCounter As GMDBResultSet
	''' <summary>
	''' Cursor shared by the translation pair of finders, separate from the num-counter cursor, so
	''' both iterations can run interleaved without disturbing each other.
	''' </summary>
	Private ResultUsingTranslation As GMDBResultSet
    Private Translation As GTranslation
	
	'********************************************************************
	' find all ColExp having same NumCounter
	'********************************************************************
	Public Function FindFirstColExpUsingNumCounter(ByVal NumCounter As GNumCounter, ByRef ColExp As GColExp) As Boolean
        Dim RetValue As Boolean
        Dim bOK As Boolean = True
        Dim lNbrOfEnreg As Integer
        Dim SQLQuery As String

        ' The field list from GetFieldList carries the CE alias used in FROM below, and it names
        ' every column InitWithResult reads. ORDER BY NumOrder hands the columns to the caller in
        ' their stored order.
        SQLQuery = "SELECT " & GetFieldList()
        SQLQuery = SQLQuery & " FROM ColExp as CE"
        ' The fragment returned by VBtoSQLEgal is appended straight after the column name with no
        ' operator between them, so it has to supply both the comparison and the literal.
        SQLQuery = SQLQuery & " WHERE CE.CompanyCode" & NumCounter.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND NumCounter_Code" & NumCounter.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " ORDER BY NumOrder"

        ' ExecuteQueryWithResult fills the ResultUsingNumCounter field and the row count. With
        ' zero rows the set is closed at once and False is returned, so False means either a
        ' failed query or no matching column, and in both cases nothing is copied into ColExp.
        bOK = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, ResultUsingNumCounter, lNbrOfEnreg)
        If bOK Then
            ' The Integer count is tested as a Boolean, so any non-zero count means rows were
            ' found; 0 takes the Else branch.
            If lNbrOfEnreg Then
                Call InitWithResult(ResultUsingNumCounter, ColExp)
            Else
                Call ResultUsingNumCounter.Close()
                bOK = False
            End If
        End If

        Return bOK
    End Function

	''' <summary>
	''' Advances the cursor opened by FindFirstColExpUsingNumCounter. Because FindFirst has already
	''' copied the first row, the first call here moves to the second row. It returns False and
	''' closes the set once the rows run out.
	''' </summary>
	Public Function FindNextColExpUsingNumCounter(ByRef ColExp As GColExp) As Boolean
        Return FindNextColExpInResult(ResultUsingNumCounter, ColExp)
    End Function

	'********************************************************************
	' find all cols from a translation
	'********************************************************************
	Public Function FindFirstColExpUsingTranslation(ByVal Translation As GTranslation, ByRef ColExp As GColExp) As Boolean
        Dim RetValue As Boolean
        Dim bOK As Boolean = True
        Dim lNbrOfEnreg As Integer
        Dim SQLQuery As String

        ' Same steps as the num-counter search, but the rows are filtered on Translation_Code and
        ' kept in ResultUsingTranslation. The Translation parameter hides the field of the same
        ' name inside this method.
        SQLQuery = "SELECT " & GetFieldList()
        SQLQuery = SQLQuery & " FROM ColExp as CE"
        SQLQuery = SQLQuery & " WHERE CE.CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Translation_Code" & Translation.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " ORDER BY NumOrder"

        ' A zero count closes this cursor and returns False, exactly as in the num-counter search.
        bOK = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, ResultUsingTranslation, lNbrOfEnreg)
        If bOK Then
            If lNbrOfEnreg Then
                Call InitWithResult(ResultUsingTranslation, ColExp)
            Else
                Call ResultUsingTranslation.Close()
                bOK = False
            End If
        End If

        Return bOK
    End Function

	''' <summary>
	''' Continues the translation cursor. It is meaningful only while that cursor is open, which
	''' means after a FindFirstColExpUsingTranslation that returned True and before any call that
	''' returned False.
	''' </summary>
	Public Function FindNextColExpUsingTranslation(ByRef ColExp As GColExp) As Boolean
        Return FindNextColExpInResult(ResultUsingTranslation, ColExp)
    End Function

	''' <summary>
	''' Shared step for both FindNext methods. It moves first and reads afterwards, because the row
	''' under the cursor has already been handed out by the previous call.
	''' </summary>
	Private Function FindNextColExpInResult(ByVal Result As GMDBResultSet, ByRef ColExp As GColExp) As Boolean
        Dim RetValue As Boolean
        Dim bOK As Boolean = True

        ' Moving before testing EOF is what skips the row already returned.
        Call Result.MoveNext()
        ' EOF right after the move means the previous call returned the last row. Closing the set
        ' here means a loop that runs to the end does not need CloseAllResults.
        If Result.EOF Then
            Call Result.Close()
            bOK = False
        End If

        If bOK Then
            Call InitWithResult(Result, ColExp)
        End If

        Return bOK
    End Function

    ''' <summary>
    ''' Column order here does not matter, because InitWithResult reads by name. A column added to
    ''' InitWithResult must also be added here, or the read of that name fails for every row.
    ''' </summary>
    Private Function GetFieldList() As String
        Dim sList As String

        sList = "CE.CompanyCode, CE.Line_Code, CE.RefInfo_Code, CE.Translation_Code"
        sList = sList & ", CE.Val, CE.Operation, CE.LateFunction, CE.EarlyFunction"
        sList = sList & ", CE.Sort, CE.Visible, CE.SizeMin, CE.SizeMax"
        sList = sList & ", CE.FormatCol, CE.Comment, CE.NumOrder, CE.AllowEmpty, CE.AllowZero"
        sList = sList & ", CE.NumCounter_Code,CE.BalancingGroup"
        GetFieldList = sList

    End Function

	''' <summary>
	''' Closes the shared result sets, for callers that stop iterating before reaching the end.
	''' </summary>
	Public Sub CloseAllResults()
        ' Resume Next lets each Close run even when an earlier one raises an error, for example on
        ' a field that was never assigned a result set.
        On Error Resume Next

        Call Result.Close()
        Call ResultUsingNumCounter.Close()
        Call ResultUsingTranslation.Close()

    End Sub

	'********************************************************************
	' remove all reference of column in Translation
	'********************************************************************
    Public Function UnlinkAllColExpFromTranslation(ByVal Translation As GTranslation, ByVal GCommit As Boolean) As Boolean
        ' Clears Translation_Code on every matching row instead of deleting the rows, so the
        ' columns stay on their lines and only lose the translation link.
        Dim bOK As Boolean = True
        Dim SQLQuery As String

        ' With GCommit True this method brackets the update in its own transaction. With False it
        ' runs inside whatever transaction the caller already has open.
        If GCommit Then
            bOK = GGlobal.MDB.BeginTransaction
        End If


        If bOK Then
            ' Setting NULL rather than an empty code makes the cleared rows drop out of
            ' FindFirstColExpUsingTranslation's equality filter.
            SQLQuery = "UPDATE ColExp SET Translation_Code=NULL"
            SQLQuery = SQLQuery & " WHERE CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Translation_Code" & Translation.Code.VBtoSQLEgal

            bOK = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        ' EndTransaction receives bOK, so the outcome of the update, or of BeginTransaction when
        ' that failed, is passed on when the transaction ends.
        If GCommit Then
            Call GGlobal.MDB.EndTransaction(bOK)
        End If

        UnlinkAllColExpFromTranslation = bOK
    End Function

    '********************************************************************
    ' remove all reference of column in NumCounter
    '********************************************************************
    Public Function UnlinkAllColExpFromNumCounter(ByVal NumCounter As GNumCounter, ByVal GCommit As Boolean) As Boolean
        ' Mirror of UnlinkAllColExpFromTranslation for NumCounter_Code. It follows the same
        ' GCommit transaction rule and leaves the rows in place.
        Dim bOK As Boolean = True
        Dim SQLQuery As String

        If GCommit Then
            bOK = GGlobal.MDB.BeginTransaction
        End If


        If bOK Then
            SQLQuery = "UPDATE ColExp SET NumCounter_Code=NULL"
            SQLQuery = SQLQuery & " WHERE CompanyCode" & NumCounter.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND NumCounter_Code" & NumCounter.Code.VBtoSQLEgal

            bOK = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then
            Call GGlobal.MDB.EndTransaction(bOK)
        End If

        UnlinkAllColExpFromNumCounter = bOK
    End Function

    '********************************************************************
    ' remove all cols from Line
    '********************************************************************
    Public Function DeleteAllColExpFromLine(ByVal Line As GLine, ByVal GCommit As Boolean) As Boolean
        ' Unlike the two unlink methods, this removes the ColExp rows of the line physically. It
        ' follows the same GCommit transaction bracketing.
        Dim RetValue As Boolean
        Dim bOK As Boolean = True
        Dim SQLQuery As String

        If GCommit Then
            bOK = GGlobal.MDB.BeginTransaction
        End If

        If bOK Then
            SQLQuery = "DELETE FROM ColExp WHERE CompanyCode" & Line.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Line_Code" & Line.Code.VBtoSQLEgal
            bOK = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then
            Call GGlobal.MDB.EndTransaction(bOK)
        End If

        DeleteAllColExpFromLine = bOK
    End Function

    '********************************************************************
    ' add col to line
    '********************************************************************
    Public Function AddNew(ByVal ColExp As GColExp, ByVal GCommit As Boolean) As Boolean

        ' Inserts one ColExp row built from the object's fields. GCommit decides, as in the other
        ' writers, whether the insert gets its own transaction.
        Dim bOK As Boolean = True
        Dim SQLQuery As String

        If GCommit Then
            bOK = GGlobal.MDB.BeginTransaction
        End If

        If bOK Then
            ' The nineteen names in this column list must stay in the same order as the nineteen
            ' values appended below. Moving one without the other stores values in the wrong
            ' columns.
            SQLQuery = "INSERT INTO ColExp (CompanyCode,Line_Code,RefInfo_Code,Translation_Code"
            SQLQuery = SQLQuery & ",Operation,LateFunction,EarlyFunction,Sort,Visible,Val,SizeMin,SizeMax"
            SQLQuery = SQLQuery & ",AllowEmpty,AllowZero,FormatCol,Comment,NumCounter_Code"
            SQLQuery = SQLQuery & ",BalancingGroup,NumOrder)"
            SQLQuery = SQLQuery & "VALUES (" & ColExp.CompanyCode.VBtoSQL
            SQLQuery = SQLQuery & "," & ColExp.Line_Code.VBtoSQL
            ' Numeric fields are appended through CStr with no quoting, so they rely on CStr
            ' producing a number the database accepts.
            SQLQuery = SQLQuery & "," & CStr(ColExp.RefInfo_Code)
            SQLQuery = SQLQuery & "," & ColExp.Translation_Code.VBtoSQL
            SQLQuery = SQLQuery & "," & CStr(ColExp.Operation)
            SQLQuery = SQLQuery & "," & CStr(ColExp.LateFunction)
            SQLQuery = SQLQuery & "," & CStr(ColExp.EarlyFunction)
            SQLQuery = SQLQuery & "," & CStr(ColExp.Sort)

            ' Boolean fields are rendered for the database's BaseType, so the literal written
            ' depends on the engine in use.
            SQLQuery = SQLQuery & "," & ColExp.Visible.VBtoSQL(GGlobal.MDB.BaseType)
            ' Val is the one text field written through GGlobal.VBToSQLWithPipe; the other text
            ' fields use their own VBtoSQL.
            SQLQuery = SQLQuery & "," & GGlobal.VBToSQLWithPipe(ColExp.Val)
            SQLQuery = SQLQuery & "," & CStr(ColExp.SizeMin)
            SQLQuery = SQLQuery & "," & CStr(ColExp.SizeMax)
            SQLQuery = SQLQuery & "," & ColExp.AllowEmpty.VBtoSQL(GGlobal.MDB.BaseType)
            SQLQuery = SQLQuery & "," & ColExp.AllowZero.VBtoSQL(GGlobal.MDB.BaseType)
            SQLQuery = SQLQuery & "," & ColExp.FormatCol.VBtoSQL
            SQLQuery = SQLQuery & "," & ColExp.Comment.VBtoSQL
            SQLQuery = SQLQuery & "," & ColExp.NumCounter_Code.VBtoSQL
            SQLQuery = SQLQuery & "," & ColExp.BalancingGroup.VBtoSQL(GGlobal.MDB.BaseType)
            SQLQuery = SQLQuery & "," & CStr(ColExp.NumOrder)
            SQLQuery = SQLQuery & ")"

            bOK = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then
            Call GGlobal.MDB.EndTransaction(bOK)
        End If

        AddNew = bOK
    End Function

    ''' <summary>
    ''' Loads every ColExp of the line into a fresh Line.ColExpList in NumOrder order, attaching a
    ''' loaded GRefInfo to each. Of the loaders in this class, only this one attaches RefInfo, which
    ''' FormatVal and several Expand methods read.
    ''' </summary>
    Public Function GetAllColExpFromLine(ByRef Line As GLine) As Boolean

        Dim oColExp As GColExp
        Dim Result As GMDBResultSet = Nothing
        Dim bOK As Boolean
        Dim SQLQuery As String
        Dim oRefInfo As GRefInfo

        bOK = True
        SQLQuery = "SELECT " & GetFieldList()
        SQLQuery = SQLQuery & " FROM ColExp as CE"
        SQLQuery = SQLQuery & " WHERE CE.CompanyCode" & Line.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CE.Line_Code" & Line.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " ORDER BY NumOrder"

        ' The NoNbr variant returns no row count, so emptiness is detected by the EOF test of the
        ' loop below; an empty line ends with an empty list.
        bOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, Result)
        If bOK Then
            ' The list is replaced only after a successful query. On failure the line keeps its
            ' previous list; on success any earlier list is dropped, even when the new one is
            ' empty.
            Line.ColExpList = New GCollectionGColExp
            Do While Not Result.EOF
                oColExp = New GColExp

                ' The GRefInfo is attached before InitWithResult, but it can only be looked up
                ' after it, because RefInfo_Code comes from the row.
                oRefInfo = New GRefInfo
                oColExp.RefInfo = oRefInfo

                Call InitWithResult(Result, oColExp)

                ' Find's return value is not checked, so a code with no reference info still adds
                ' the column to the list.
                oRefInfo.Find(oColExp.RefInfo_Code)

                Line.ColExpList.Add(oColExp)
                Call Result.MoveNext()

            Loop
            Call Result.Close()
        End If

        GetAllColExpFromLine = bOK
    End Function

    ''' <summary>
    ''' Copies one row, read by column name, into ColExp. Text-like fields go through SQLToVB, while
    ''' flags and sizes are converted with CType, so a NULL or out-of-range value in those columns
    ''' raises a conversion error here.
    ''' </summary>
    Private Sub InitWithResult(ByVal Result As GMDBResultSet, ByRef ColExp As GColExp)
        Call ColExp.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        Call ColExp.Line_Code.SQLToVB(Result.rdoColumns("Line_Code").Value)
        ColExp.RefInfo_Code = Result.rdoColumns("RefInfo_Code").Value
        Call ColExp.Translation_Code.SQLToVB(Result.rdoColumns("Translation_Code").Value)
        ColExp.Val.Value = SQLToVBWithoutTrim(Result.rdoColumns("Val").Value)
        ColExp.LateFunction = Result.rdoColumns("LateFunction").Value
        ColExp.EarlyFunction = Result.rdoColumns("EarlyFunction").Value
        ColExp.Operation = Result.rdoColumns("Operation").Value
        ColExp.Sort = Result.rdoColumns("Sort").Value
        ColExp.Visible.Value = CType(Result.rdoColumns("Visible").Value, Boolean)
        ' SizeMin and SizeMax are converted to Byte, so stored values must lie between 0 and 255;
        ' 0 switches off the corresponding check in FormatVal.
        ColExp.SizeMin = CType(Result.rdoColumns("SizeMin").Value, Byte)
        ColExp.SizeMax = CType(Result.rdoColumns("SizeMax").Value, Byte)
        Call ColExp.FormatCol.SQLToVB(Result.rdoColumns("FormatCol").Value)
        Call ColExp.Comment.SQLToVB(Result.rdoColumns("Comment").Value)
        ColExp.NumOrder = CType(Result.rdoColumns("NumOrder").Value, Short)
        ColExp.AllowEmpty.Value = CType(Result.rdoColumns("AllowEmpty").Value, Boolean)
        ColExp.AllowZero.Value = CType(Result.rdoColumns("AllowZero").Value, Boolean)
        Call ColExp.NumCounter_Code.SQLToVB(Result.rdoColumns("NumCounter_Code").Value)
        ColExp.BalancingGroup.Value = CType(Result.rdoColumns("BalancingGroup").Value, Boolean)
        ' DefaultValue keeps the value as read, while Val is overwritten later by FormatVal and
        ' the Expand methods.
        ColExp.DefaultValue = ColExp.Val.Value
    End Sub

    ''' <summary>
    ''' These values are the error numbers passed to Error.Init under GDeclaration.EGGEXPDomain.EGGEXPDGMColExp. Renumbering
    ''' changes what is reported.
    ''' </summary>
    Private Enum EGMColExp
        EFormatNotValid = 0
        ETextTruncated = 1
        ENumberTruncated = 2
        EDateTruncated = 3
        EExpandTsInvalid = 4
        EExpandAccsInvalid = 5
        EDataTruncated = 6
        EExpandTTypesInvalid = 7
        EEmptyZoneNotAllowed = 8
        ENbRefUnitNotCalculated = 9
        EInvalidDataCarrier = 10
    End Enum

    '********************************************************************
    ' format according to SizeMax et SizeMin
    '********************************************************************
    Public Function FormatVal(ByRef ColExp As GColExp) As Boolean
        ' Runs five steps in order and stops at the first failure: clears null dates, applies
        ' FormatCol, enforces SizeMax, pads to SizeMin, then rejects empty values when AllowEmpty
        ' is off. ColExp.RefInfo must be set, since several steps branch on its DataType. On a
        ' False return Val keeps whatever the last successful step left.
        Dim sFormatedVal As String = ""
        Dim RetValue As Boolean
        Dim bOK As Boolean = True
        Dim dateVal As GBDate

        dateVal = New GBDate

        ' A date whose GBDate form reports DateIsNull is blanked before formatting. Nothing here
        ' catches errors, so a value CDate cannot parse raises out of FormatVal.
        If ColExp.RefInfo.DataType = GDeclaration.EDataType.EDTDate And ColExp.Val.Value <> "" Then
            dateVal.Value = CDate(ColExp.Val.Value)
            If dateVal.DateIsNull Then
                ColExp.Val.Value = ""
            End If
        End If

        'format
        If ColExp.FormatCol.Value <> "" Then
            ' The culture-aware path is taken only when the running batch names a culture and the
            ' type is Num or Date. Amounts, text and the other types always go through VB6.Format,
            ' even when a culture is set.
            If CStr(GGlobal.MBatch.RunningBatch.CultureName.Value) <> "" And (ColExp.RefInfo.DataType = GDeclaration.EDataType.EDTNum Or ColExp.RefInfo.DataType = GDeclaration.EDataType.EDTDate) Then
                bOK = Me.FormatWithCulture(ColExp, ColExp.FormatCol.Value, sFormatedVal)
            Else
                bOK = Me.BasicFormat(ColExp.Val.Value, ColExp.FormatCol.Value, sFormatedVal)
            End If
            If bOK Then
                ColExp.Val.Value = sFormatedVal
            End If
        End If

        If bOK Then
            ' SizeMax 0 disables the check. Text is cut with an information-level message and the
            ' step still succeeds; for example, SizeMax 5 turns "ABCDEFG" into "ABCDE". Numbers,
            ' amounts, dates and other types are never cut: an error is reported and FormatVal
            ' fails.
            If ColExp.SizeMax > 0 And Len(ColExp.Val.Value) > ColExp.SizeMax Then
                Select Case ColExp.RefInfo.DataType
                    Case GDeclaration.EDataType.EDTText
                        GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMColExp, EGMColExp.ETextTruncated, EErrorLevel.EInfo, "GMColExp", "FormatVal", ColExp.Val.Value)
                        ColExp.Val.Value = Left(ColExp.Val.Value, ColExp.SizeMax)
                        Call ColExp.Trace(ErrMessage)
                        bOK = True

                    Case GDeclaration.EDataType.EDTAmount, GDeclaration.EDataType.EDTNum
                        GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMColExp, EGMColExp.ENumberTruncated, EErrorLevel.ELError, "GMColExp", "FormatVal", ColExp.Val.Value)
                        Call ColExp.Trace(ErrMessage)
                        bOK = False

                    Case GDeclaration.EDataType.EDTDate
                        GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMColExp, EGMColExp.EDateTruncated, EErrorLevel.ELError, "GMColExp", "FormatVal", ColExp.Val.Value)
                        Call ColExp.Trace(ErrMessage)
                        bOK = False

                    Case Else
                        GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMColExp, EGMColExp.EDataTruncated, EErrorLevel.ELError, "GMColExp", "FormatVal", ColExp.Val.Value)
                        Call ColExp.Trace(ErrMessage)
                        bOK = False
                End Select
            End If
        End If

        If bOK Then
            If ColExp.SizeMin > 0 And Len(ColExp.Val.Value) < ColExp.SizeMin Then
                ' Text, dates and columns whose LateFunction is ELFSign are padded on the right,
                ' so "AB" with SizeMin 6 becomes "AB" followed by four spaces. The Left call trims
                ' the padded string back to exactly SizeMin characters.
                If ColExp.RefInfo.DataType = GDeclaration.EDataType.EDTText Or ColExp.RefInfo.DataType = GDeclaration.EDataType.EDTDate Or ColExp.LateFunction = ELateFunction.ELFSign Then
                    ColExp.Val.Value = Left(ColExp.Val.Value & Space(ColExp.SizeMin), ColExp.SizeMin)
                Else
                    If ColExp.RefInfo.IsNumeric Then
                        ' Numeric types are padded on the left instead, so "42" with SizeMin 6
                        ' becomes four spaces then "42". A type that is neither text, date nor
                        ' numeric is left short.
                        ColExp.Val.Value = Right(Space(ColExp.SizeMin) & ColExp.Val.Value, ColExp.SizeMin)
                    End If
                End If
            End If
        End If

        If bOK Then
            ' This test sees the padded value, so with SizeMin above 0 an empty text has already
            ' become spaces and is not reported as empty here.
            If Not ColExp.AllowEmpty.Value And ColExp.Val.Value = "" Then
                ' The message names GMLine and Run as its source and adds the column's NumOrder
                ' and the label found by FindMessage for its RefInfo_Code.
                GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMColExp, EGMColExp.EEmptyZoneNotAllowed, EErrorLevel.ELError, "GMLine", "Run", " " & MMessage.FindMessage(32, 4) & " " & CStr(ColExp.NumOrder) & " [" & MMessage.FindMessage(0, CInt(ColExp.RefInfo_Code)) & "]")
                bOK = False
            End If
        End If

        FormatVal = bOK
    End Function


    '********************************************************************
    ' formatting just using Format basic fonction
    '********************************************************************
    Private Function BasicFormat(ByVal BasicVal As String, ByVal SFormat As String, ByRef FormatedVal As String) As Boolean
        ' Formats with the VB6 compatibility Format. Success returns before the label, so the
        ' handler runs only when Format raises an error, and it reports the rejected format string
        ' itself.
        On Error GoTo ErrorHandler
        FormatedVal = VB6.Format(BasicVal, SFormat)
        Return True

ErrorHandler:
        GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMColExp, EGMColExp.EFormatNotValid, EErrorLevel.ELError, "GMColExp", "BasicFormat", SFormat)
        BasicFormat = False

    End Function

    '********************************************************************
    'formatting for a specific culture
    '********************************************************************
    Private Function FormatWithCulture(ByVal Col As GColExp, ByVal SFormat As String, ByRef FormatedVal As String) As Boolean
        ' The culture comes from the running batch, and False for useUserOverride keeps the
        ' machine's user settings from changing its separators.
        Dim oUSCulture As New System.Globalization.CultureInfo(GGlobal.MBatch.RunningBatch.CultureName.Value, False)
        Dim dNumValue As System.Double
        Dim dateValue As System.DateTime

        Select Case Col.RefInfo.DataType
            Case GDeclaration.EDataType.EDTNum
                ' A value that does not parse as a number is returned unchanged and counted as a
                ' success, so a bad number does not stop the line. CDbl parses with the current
                ' thread culture, while output uses the batch culture. If the value parses to
                ' 1234.5, format "N2" under "de-DE" gives "1.234,50".
                If Not IsNumeric(Col.Val.Value) Then
                    FormatedVal = Col.Val.Value
                    Return True
                End If
                dNumValue = CDbl(Col.Val.Value)
                Try
                    FormatedVal = dNumValue.ToString(SFormat, oUSCulture)
                Catch objException As Exception
                    Return False
                End Try

            Case GDeclaration.EDataType.EDTDate
                If Not IsDate(Col.Val.Value) Then
                    FormatedVal = Col.Val.Value
                    Return True
                End If
                dateValue = CDate(Col.Val.Value)
                Try
                    FormatedVal = dateValue.ToString(SFormat, oUSCulture)
                Catch objException As Exception
                    Return False
                End Try

            ' FormatVal only sends Num and Date here, so these two branches fail only when the
            ' method is called from somewhere else.
            Case GDeclaration.EDataType.EDTBoolean
                Return False

            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Computes raw value minus formatted value, which is the part lost by FormatCol's rounding.
    ''' With '.' as the decimal separator, Val "10.456" and format "0.00" give a formatted "10.46"
    ''' and a Diff of about -0.004. A non-numeric Val makes CDbl raise, and the handler returns
    ''' False with Diff untouched.
    ''' </summary>
    Public Function GetBalancingDiff(ByVal ColExp As GColExp, ByRef Diff As GBString) As Boolean
        Dim bOK As Boolean
        Dim sFormatedVal As String = ""

        On Error GoTo ErrorHandler

        ' BasicFormat reports a bad format itself and returns False, in which case Diff is not
        ' written.
        bOK = BasicFormat(ColExp.Val.Value, ColExp.FormatCol.Value, sFormatedVal)
        If bOK Then
            Diff.Value = CStr(CDbl(ColExp.Val.Value) - CDbl(sFormatedVal))
        End If

        Return bOK

ErrorHandler:
        Return False

    End Function

    '********************************************************************
    'expand ticket column
    '********************************************************************
    Public Function ExpandTs(ByRef ColExp As GColExp, ByRef Ts As GCollectionGBString) As Boolean
        ' Uses Val as the key into the supplied collection and replaces Val with the item found.
        ' When the collection is Nothing or has no such key, Val stays as it was, an error is
        ' reported and traced on the column, and False is returned.
        Dim bOK As Boolean
        Dim Ticket As GBString

        Ticket = New GBString

        bOK = (Ts IsNot Nothing)
        If bOK Then
            Ticket = Ts.FindItem(ColExp.Val.Value)
            bOK = (Ticket IsNot Nothing)
        End If

        If bOK Then
            ColExp.Val.Value = Ticket.Value
        End If

        If Not bOK Then
            ' The reported method name is ExpandTicket, not ExpandTs, which is worth knowing when
            ' searching logs.
            GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMColExp, EGMColExp.EExpandTsInvalid, EErrorLevel.ELError, "GMColExp", "ExpandTicket", ColExp.Val.Value)
            Call ColExp.Trace(ErrMessage)
        End If

        ExpandTs = bOK
    End Function

    '********************************************************************
    'expand account column
    '********************************************************************
    Public Function ExpandAccs(ByRef ColExp As GColExp, ByRef Accs As GCollectionGBString) As Boolean
        ' Same lookup-and-replace as ExpandTs, against the account collection, reported with
        ' EExpandAccsInvalid.
        Dim bOK As Boolean
        Dim Acc As GBString

        Acc = New GBString

        bOK = (Accs IsNot Nothing)
        If bOK Then
            Acc = Accs.FindItem(ColExp.Val.Value)
            bOK = (Acc IsNot Nothing)
        End If

        If bOK Then
            ColExp.Val.Value = Acc.Value
        End If

        If Not bOK Then
            GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMColExp, EGMColExp.EExpandAccsInvalid, EErrorLevel.ELError, "GMColExp", "ExpandAccs", ColExp.Val.Value)
            Call ColExp.Trace(ErrMessage)
        End If

        ExpandAccs = bOK
    End Function

    '********************************************************************
    'expand ticket type column
    '********************************************************************
    Public Function ExpandTTypes(ByRef ColExp As GColExp, ByRef TTypes As GCollectionGBString) As Boolean
        ' Same lookup-and-replace as ExpandTs, against the ticket-type collection, reported with
        ' EExpandTTypesInvalid.
        Dim bOK As Boolean
        Dim TTypeLabel As GBString

        TTypeLabel = New GBString

        bOK = (TTypes IsNot Nothing)
        If bOK Then
            TTypeLabel = TTypes.FindItem(ColExp.Val.Value)
            bOK = (TTypeLabel IsNot Nothing)
        End If

        If bOK Then
            ColExp.Val.Value = TTypeLabel.Value
        End If

        If Not bOK Then
            GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMColExp, EGMColExp.EExpandTTypesInvalid, EErrorLevel.ELError, "GMColExp", "ExpandTTypes", ColExp.Val.Value)
            Call ColExp.Trace(ErrMessage)
        End If

        ExpandTTypes = bOK
    End Function

#Region "Ticket carriers"

    ''' <summary>
    ''' Val holds three ';' parts. The "0;" prefix turns it into the four-part form
    ''' DecodeTicketString expects, so "A;B;3" is decoded with number 0, the codes "A" and "B", and
    ''' version 3.
    ''' </summary>
    Public Function ExpandSDValidity(ByRef ColExp As GColExp) As Boolean

        Dim bOk As Boolean
        Dim UnvalidityReason As GBString
        Dim Ticket As GTicket = Nothing
        Dim iVersion As Short
        Dim iNumber As Integer

        UnvalidityReason = New GBString

        bOk = Me.DecodeTicketString("0;" & ColExp.Val.Value, Ticket, iVersion, iNumber)
        If bOk Then
            ' GetSDValidity is reached only when the ticket was found. Its answer comes back
            ' through UnvalidityReason.
            bOk = GGlobal.GetSDValidity(Ticket.Code.Value, iVersion, UnvalidityReason)
        End If
        ' Any failure, in decoding or in the lookup, leaves Val empty. The function still returns
        ' True on every path that reaches its end, so callers see failures only as an empty value.
        ColExp.Val.Value = CStr(IIf(bOk, UnvalidityReason.Value, ""))

        ExpandSDValidity = True
    End Function

    ''' <summary>
    ''' Same decode-then-lookup shape as ExpandSDValidity, but Val receives the customer type from
    ''' GetSDCustomerType, or an empty string on any failure, and True is returned.
    ''' </summary>
    Public Function ExpandSDCustomerType(ByRef ColExp As GColExp) As Boolean

        Dim bOk As Boolean
        Dim CustomerType As GBString
        Dim Ticket As GTicket = Nothing
        Dim iVersion As Short
        Dim iNumber As Integer

        CustomerType = New GBString

        bOk = Me.DecodeTicketString("0;" & ColExp.Val.Value, Ticket, iVersion, iNumber)
        If bOk Then
            bOk = GGlobal.GetSDCustomerType(Ticket.Code.Value, iVersion, CustomerType)
        End If
        ColExp.Val.Value = CStr(IIf(bOk, CustomerType.Value, ""))

        ExpandSDCustomerType = True

    End Function

    '********************************************************************
    ' expand number of ref unit
    '********************************************************************
    Public Function ExpandNbRefUnit(ByRef ColExp As GColExp) As Boolean
        ' Turns a four-part ticket string into a quantity of reference units: the version part
        ' times the count part times the ticket unit's NumberOfRefUnit. On failure Val becomes "0"
        ' and False is returned.
        Dim Ticket As GData.GTicket = Nothing
        Dim bOK As Boolean = True
        Dim lRefUnit As GBDouble = Nothing
        Dim lNbTickets As Integer
        Dim iCount As Integer

        On Error GoTo ErrorHandler

        ' The shared RefUnitList is built on first use. It is created before it is filled, so
        ' later calls find it non-Nothing and do not query again, whatever the first load
        ' returned.
        If GGlobal.RefUnitList Is Nothing Then
            GGlobal.RefUnitList = New GCollectionGBDouble
            bOK = MakeRefUnitList(GGlobal.GGEXPI.Company.Code)
        End If

        If bOK Then
            ' iCount, an Integer, receives the fourth part (the Short version), and lNbTickets
            ' receives the first part. With "3;U;A;2", iCount is 2 and lNbTickets is 3.
            bOK = Me.DecodeTicketString(ColExp.Val.Value, Ticket, iCount, lNbTickets)
        End If

        If bOK Then
            lRefUnit = GGlobal.RefUnitList.FindItem(Ticket.Unit_Code.Value)

            ' For ERI_NbTicketRefUnit only the sign of the count is kept: -5 becomes -1, 0 stays
            ' 0, and 7 becomes 1. Other codes use the full count.
            If ColExp.RefInfo_Code = ERefInfoCode.ERI_NbTicketRefUnit Then
                Select Case lNbTickets
                    Case Is < 0
                        lNbTickets = -1
                    Case 0
                    Case Is > 0
                        lNbTickets = 1
                End Select
            End If

            ' A unit code whose lookup yields Nothing fails here, after the count has been
            ' adjusted.
            bOK = Not (lRefUnit Is Nothing)
        End If

        If bOK Then
            ' Continuing "3;U;A;2" with 0.5 reference units for the ticket's unit, the result is 2
            ' × 3 × 0.5 = "3", or 2 × 1 × 0.5 = "1" under ERI_NbTicketRefUnit.
            ColExp.Val.Value = CStr(iCount * lNbTickets * lRefUnit.Value)
        Else
            GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMColExp, EGMColExp.ENbRefUnitNotCalculated, EErrorLevel.EInfo, "GMColExp", "ExpandNbRefUnit", ColExp.Val.Value)
            Call ColExp.Trace(ErrMessage)
            ' The ordinary failure is only information-level, and Val is forced to "0" so later
            ' steps still receive a number.
            ColExp.Val.Value = CStr(0)
        End If
        Return bOK
' Reached only through a runtime error, since the normal path returns above. The error is reported
' with Err's description and number.
ErrorHandler:
        GGlobal.GGEXPI.Error.InitWithString("Error during ref unit calculation", EErrorLevel.ELError, "GMColExp", "ExpandNbRefUnit", ColExp.Val.Value, Err.Description, Err.Number)
        Return False

    End Function

    '********************************************************************
    'compute the luhn key
    '********************************************************************
    Public Function ExpandLuhnKey(ByVal ColExp As GColExp) As Boolean
        ' Val must be exactly two numeric parts separated by '-', such as "123-45", and Val is
        ' replaced by LuhnCheck's result on those two parts.
        Dim sString As String
        Dim tString As String()
        Dim CarriersArray As Char() = New Char(0) {"-"c}
        Dim bOK As Boolean

        sString = ColExp.Val.Value
        tString = sString.Split(CarriersArray)

        ' Any other shape, such as "123", "1-2-3" or a negative part that adds another '-',
        ' reports EInvalidDataCarrier and leaves Val unchanged.
        If tString.Length <> 2 OrElse Not IsNumeric(tString(0)) OrElse Not IsNumeric(tString(1)) Then
            GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMColExp, EGMColExp.EInvalidDataCarrier, EErrorLevel.ELError, "GMColExp", "ExpandLuhnKey", ColExp.Val.Value)
            Return False
        End If

        ColExp.Val.Value = CStr(LuhnCheck(tString(0), tString(1)))

        Return True
    End Function

    '********************************************************************
    ' unit : code
    ' value: contenance value
    '********************************************************************
    Private Function MakeRefUnitList(ByVal company As GBString) As Boolean
        ' Fills GGlobal.RefUnitList, which the caller must already have created, with one
        ' NumberOfRefUnit value per unit code of the company.
        Dim Result As GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim bOK As Boolean
        Dim dRefUnit As GBDouble

        dRefUnit = New GBDouble

        bOK = True

        ' Only units whose RefUnit equals ERefUnit.Relationship are loaded. A ticket unit of
        ' another kind is not found later, and ExpandNbRefUnit fails for it.
        SQLQuery = "SELECT Code, NumberOfRefUnit FROM Unit"
        SQLQuery = SQLQuery & " WHERE CompanyCode " & company.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND RefUnit=" & CStr(GData.GDeclaration.ERefUnit.Relationship)
        ' This query runs through the GD connection, not through GGlobal.MDB like the rest of the
        ' class.
        bOK = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, Result)

        If bOK Then
            Do While Not Result.EOF
                dRefUnit = New GBDouble
                Call dRefUnit.SQLToVB(Result.rdoColumns("NumberOfRefUnit").Value)
                ' The key is the trimmed Code, so ExpandNbRefUnit's lookup by Ticket.Unit_Code
                ' must match that trimmed form.
                GGlobal.RefUnitList.Add(dRefUnit, Trim$(Result.rdoColumns("Code").Value))
                Call Result.MoveNext()
            Loop
            Call Result.Close()
        End If

        MakeRefUnitList = bOK
    End Function

#End Region

    '********************************************************************
    ' expand currency
    '********************************************************************
    Public Function ExpandCurrency(ByRef ColExp As GColExp) As Boolean
        ' Looks up the currency whose code is Val. Only the CodeAlpha and Label reference codes
        ' rewrite Val; any other code keeps Val and still returns the lookup's result.
        Dim Ticket As New GCurrency
        Dim RetValue As Boolean

        RetValue = GDataGDGlobal_definst.GD.FindCurrency(ColExp.CompanyCode, ColExp.Val, Ticket)
        If RetValue Then
            Select Case ColExp.RefInfo_Code
                Case GDeclaration.ERefInfoCode.ERI_Currency_CodeAlpha
                    ColExp.Val.Value = Ticket.CodeAlpha.Value
                Case GDeclaration.ERefInfoCode.ERI_Currency_Label
                    ColExp.Val.Value = Ticket.Label.Value
            End Select
        End If

        ExpandCurrency = RetValue
    End Function

    '********************************************************************
    ' expand payment type infos
    '********************************************************************
    Public Function ExpandPaymentType(ByRef ColExp As GColExp) As Boolean
        ' Same pattern as ExpandCurrency for payment types: a successful lookup rewrites Val only
        ' for ERI_PaymentType_Label.
        Dim RetValue As Boolean
        Dim PaymentType As New GPaymentType

        RetValue = GDataGDGlobal_definst.GD.FindPaymentType(ColExp.CompanyCode, ColExp.Val, PaymentType)
        If RetValue Then
            Select Case ColExp.RefInfo_Code
                Case GDeclaration.ERefInfoCode.ERI_PaymentType_Label
                    ColExp.Val.Value = PaymentType.Label.Value
            End Select
        End If

        ExpandPaymentType = RetValue
    End Function

    '********************************************************************
    ' expand category : actually contract type
    ' input : unit;version;activity
    '********************************************************************
    Public Function ExpandCategory(ByRef ColExp As GColExp) As Boolean

        ' Val must split on ';' into exactly three parts. The first two go to GDataProxy.GetTicket
        ' and the third is parsed as the Short version, so "M;X;3" looks up a ticket with version
        ' 3.
        Dim bOK As Boolean = True
        Dim tString As String()
        Dim oTicket As GTicket = Nothing
        Dim iVersion As Short
        Dim CarriersArray As Char() = New Char(0) {";"}

        tString = ColExp.Val.Value.Split(CarriersArray)
        
        ' AndAlso keeps the parse from running when the part count is wrong. A non-numeric third
        ' part fails here, before any lookup.
        bOK = tString.Length = 3 AndAlso Short.TryParse(tString(2), iVersion)
        If bOK Then
            oTicket = GDataProxy.GetTicket(New GBString(tString(0)), New GBString(tString(1)), iVersion)
            bOK = oTicket IsNot Nothing
        End If

        If bOK Then
            Select Case ColExp.RefInfo_Code
                Case ERefInfoCode.ERIDuration
                    ' Duration is the unit code followed by the version as two digits, so unit "M"
                    ' and version 3 give "M03".
                    ColExp.Val.Value = oTicket.Unit_Code.Value & iVersion.ToString("00")
                Case ERefInfoCode.ERIProductType
                    ColExp.Val.Value = oTicket.ProductType_Code.Value
                Case ERefInfoCode.ERICustomerType
                    ColExp.Val.Value = oTicket.CustomerType_Code.Value
                Case ERefInfoCode.ERIUnit
                    ColExp.Val.Value = oTicket.Unit_Code.Value
                Case Else
                    ' A RefInfo_Code outside these four fails too, and like the other failures it
                    ' leaves Val unchanged and reports "ExpandCategory failed".
                    bOK = False
            End Select
        End If

        If Not bOK Then
            GGlobal.GGEXPI.Error.InitWithString("ExpandCategory failed", EErrorLevel.ELError, "GMColExp", "ExpandCategory", ColExp.Val.Value)
        End If

        Return bOK

    End Function

    '********************************************************************
    ' expand contract customer infos
    '********************************************************************
    Public Function ExpandCC(ByRef ColExp As GColExp) As Boolean

        ' Looks up the contract customer whose code is Val, under the GGEXPI company rather than
        ' ColExp.CompanyCode, then copies the one field picked by RefInfo_Code into Val. A code
        ' not listed keeps Val and returns True.
        Dim ContractCustomer As New GContractCustomer
        Dim Account As New GData.GAccount
        Dim RetValue As Boolean

        RetValue = GDataGDGlobal_definst.GD.FindContractCustomer(GGlobal.GGEXPI.Company.Code, ColExp.Val, ContractCustomer)
        If RetValue Then
            Select Case ColExp.RefInfo_Code
                Case GDeclaration.ERefInfoCode.ERI_CC_IBAN_Num _
                    , GDeclaration.ERefInfoCode.ERI_CC_IBAN_Label _
                    , GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankName _
                    , GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankBIC _
                    , GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress1 _
                    , GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress2 _
                    , GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankPostCode _
                    , GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankTown _
                    , GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankCountry

                    ' The bank and IBAN fields come from the customer's account, so they need a
                    ' non-empty AccountCode and a successful FindAccount.
                    RetValue = ContractCustomer.AccountCode.Value <> ""
                    If RetValue Then
                        RetValue = GDataGDGlobal_definst.GD.FindAccount(GGlobal.GGEXPI.Company.Code, ContractCustomer.AccountCode, Account)
                    End If

                    If RetValue Then
                        Select Case ColExp.RefInfo_Code
                            Case GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankName
                                ColExp.Val.Value = Account.BankName.Value
                            Case GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankBIC
                                ColExp.Val.Value = Account.BankBIC.Value
                            Case GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress1
                                ColExp.Val.Value = Account.BankAddress1.Value
                            Case GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress2
                                ColExp.Val.Value = Account.BankAddress2.Value
                            Case GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankPostCode
                                ColExp.Val.Value = Account.BankPostCode.Value
                            Case GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankTown
                                ColExp.Val.Value = Account.BankTown.Value
                            Case GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankCountry
                                ColExp.Val.Value = Account.BankCountry.Value
                            Case GDeclaration.ERefInfoCode.ERI_CC_IBAN_Num
                                Account.Num.Replace(" ", "")
                                ColExp.Val.Value = Account.Num.Value
                            Case GDeclaration.ERefInfoCode.ERI_CC_IBAN_Label
                                ColExp.Val.Value = Account.Label.Value
                        End Select
                    Else
                        ' When the account is missing, Val is cleared and the False result is what
                        ' the function returns.
                        ColExp.Val.Value = ""
                    End If

                Case GDeclaration.ERefInfoCode.ERI_CC_Contract_Type
                    ColExp.Val.Value = CStr(ContractCustomer.ContractType)
                Case GDeclaration.ERefInfoCode.ERI_CC_LegalStatus
                    ColExp.Val.Value = ContractCustomer.LegalStatus.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_ActivityCode
                    ColExp.Val.Value = ContractCustomer.ActivityCode.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_BillingPeriod
                    ColExp.Val.Value = ContractCustomer.BillingPeriod.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_DateOfPaymentType
                    ColExp.Val.Value = ContractCustomer.DateOfPaymentType.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_DefaultPayment
                    ColExp.Val.Value = ContractCustomer.DefaultPayment.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_UpdateDate
                    ' Dates are turned into text through CStr, so their format follows the current
                    ' culture.
                    ColExp.Val.Value = CStr(ContractCustomer.UpdateDate.Value)
                Case GDeclaration.ERefInfoCode.ERI_CC_Name
                    ColExp.Val.Value = ContractCustomer.Name.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_Address1
                    ColExp.Val.Value = ContractCustomer.Address1.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_Address2
                    ColExp.Val.Value = ContractCustomer.Address2.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_Address3
                    ColExp.Val.Value = ContractCustomer.Address3.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_PostCode
                    ColExp.Val.Value = ContractCustomer.PostCode.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_Country
                    ColExp.Val.Value = ContractCustomer.Country.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_Town
                    ColExp.Val.Value = ContractCustomer.Town.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_TelephonNumber
                    ColExp.Val.Value = ContractCustomer.TelephonNumber.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_FaxNumber
                    ColExp.Val.Value = ContractCustomer.FaxNumber.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_Mail
                    ColExp.Val.Value = ContractCustomer.Mail.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_Comment
                    ColExp.Val.Value = ContractCustomer.Comment.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_Contract_Code
                    ColExp.Val.Value = ContractCustomer.Contract_Code.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_Nationality
                    ColExp.Val.Value = ContractCustomer.Nationality.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_DateOfPayment
                    ColExp.Val.Value = ContractCustomer.DateOfPayment.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_BAddress1
                    ColExp.Val.Value = ContractCustomer.BAddress1.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_BAddress2
                    ColExp.Val.Value = ContractCustomer.BAddress2.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_BAddress3
                    ColExp.Val.Value = ContractCustomer.BAddress3.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_BPostCode
                    ColExp.Val.Value = ContractCustomer.BPostCode.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_BTown
                    ColExp.Val.Value = ContractCustomer.BTown.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_BCountry
                    ColExp.Val.Value = ContractCustomer.BCountry.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_ContactName
                    ColExp.Val.Value = ContractCustomer.ContactName.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_ContactSurname
                    ColExp.Val.Value = ContractCustomer.ContactSurName.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_InsertDate
                    ColExp.Val.Value = CStr(ContractCustomer.InsertDate.Value)
                Case GDeclaration.ERefInfoCode.ERI_CC_TaxID
                    ColExp.Val.Value = ContractCustomer.TaxID.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_ExternRef
                    ColExp.Val.Value = ContractCustomer.ExternRef.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_ContactJob
                    ColExp.Val.Value = ContractCustomer.ContactJob.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_BContactName
                    ColExp.Val.Value = ContractCustomer.BContactName.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_BTelephonNumber
                    ColExp.Val.Value = ContractCustomer.BTelephonNumber.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_BFaxNumber
                    ColExp.Val.Value = ContractCustomer.BFaxNumber.Value
                Case GDeclaration.ERefInfoCode.ERI_CC_BMail
                    ColExp.Val.Value = ContractCustomer.BMail.Value
            End Select
        End If

        ExpandCC = RetValue
    End Function

    '********************************************************************
    ' load values in nodbval
    '********************************************************************
    Public Sub SetNoDBVal(ByRef ColExp As GColExp)

        ' Fills Val for reference codes whose value comes from the running program, batch, export
        ' or configuration rather than from a data row. Codes not listed leave Val untouched.
        Select Case ColExp.RefInfo_Code
            Case ERefInfoCode.ERI_VersionG7
                ColExp.Val.Value = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart & "." & _
                                    FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart & "." & _
                                    FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FilePrivatePart

            Case ERefInfoCode.ERIStartDate
                ' A batch with no start or end date uses the current time instead, and CStr
                ' formats it in the current culture.
                If GGlobal.MBatch.StartDate Is Nothing Then
                    ColExp.Val.Value = CStr(Now)
                Else
                    ColExp.Val.Value = CStr(GGlobal.MBatch.StartDate.Value)
                End If

            Case ERefInfoCode.ERIEndDate
                If GGlobal.MBatch.EndDate Is Nothing Then
                    ColExp.Val.Value = CStr(Now)
                Else
                    ColExp.Val.Value = CStr(GGlobal.MBatch.EndDate.Value)
                End If

            Case ERefInfoCode.ERIStartRunDate
                ColExp.Val.Value = CStr(GGlobal.MBatch.StartRunDate.Value)

            Case ERefInfoCode.ERI_Season_Code
                ColExp.Val.Value = GBasicGBGlobal_definst.GB.ActiveSeasonCode
            Case ERefInfoCode.ERI_Season_Label
                ColExp.Val.Value = GBasicGBGlobal_definst.GB.ActiveSeasonLabel

            Case ERefInfoCode.ERI_Season_StartDate
                ColExp.Val.Value = CStr(GDataGDGlobal_definst.GD.GDConfig.StartDate.Value)
            Case ERefInfoCode.ERI_Season_EndDate
                ColExp.Val.Value = CStr(GDataGDGlobal_definst.GD.GDConfig.EndDate.Value)

            Case ERefInfoCode.ERI_RunningBatch_Code
                ColExp.Val.Value = GGlobal.MBatch.RunningBatch.Code.Value
            Case ERefInfoCode.ERI_RunningBatch_Label
                ColExp.Val.Value = GGlobal.MBatch.RunningBatch.Label.Value

            Case ERefInfoCode.ERI_RunningBatch_UserCode
                ColExp.Val.Value = GGlobal.GGEXPI.Cashier.Code.Value

            Case ERefInfoCode.ERI_RunningExport_Code
                ColExp.Val.Value = GGlobal.MExport.RunningExport.Code.Value
            Case ERefInfoCode.ERI_RunningExport_Label
                ColExp.Val.Value = GGlobal.MExport.RunningExport.Label.Value
            Case ERefInfoCode.ERI_RunningExportNumOrder
                ColExp.Val.Value = CStr(GGlobal.MExport.RunningExport.NumOrder)

            Case ERefInfoCode.ERI_RunningTableExp_Code
                ColExp.Val.Value = GGlobal.MTableExp.RunningTableExp.Code.Value
            Case ERefInfoCode.ERI_RunningTableExp_Label
                ColExp.Val.Value = GGlobal.MTableExp.RunningTableExp.Label.Value
            Case ERefInfoCode.ERI_RunningTableExpNumOrder
                ColExp.Val.Value = CStr(GGlobal.MTableExp.RunningTableExp.NumOrder)

            Case ERefInfoCode.ERI_MainCurrency_Code
                ColExp.Val.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
            Case ERefInfoCode.ERI_MainCurrency_CodeAlpha
                ColExp.Val.Value = GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.Value
            Case ERefInfoCode.ERI_MainCurrency_Label
                ColExp.Val.Value = GDataGDGlobal_definst.GD.MainCurrency.Label.Value

        End Select

    End Sub

    '********************************************************************
    ' find cols to balance
    '********************************************************************
    Public Function IsBalancingColExp(ByRef ColExp As GColExp) As Boolean
        ' Only an ERI_ID_AmountHT column that has a FormatCol counts as balancing, which is the
        ' case where GetBalancingDiff has rounding to measure.
        Dim retValue As Boolean

        Select Case ColExp.RefInfo_Code
            Case ERefInfoCode.ERI_ID_AmountHT
                retValue = ColExp.FormatCol.Value <> ""
            Case Else
                retValue = False
        End Select
        Return retValue
    End Function

    ''' <summary>
    ''' Counts the line's columns whose BalancingGroup flag is set. nbr is cleared before the query,
    ''' so a failed query leaves it at 0.
    ''' </summary>
    Public Function CountBalancingColExpFromLine(ByRef Line As GLine, ByRef nbr As Integer) As Boolean
        
        Dim SQLQuery As String
        Dim Result As GMDBResultSet = Nothing
        Dim bOK As Boolean

        nbr = 0

        SQLQuery = "SELECT Count(*) as nbr FROM ColExp"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Line.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Line_Code" & Line.Code.VBtoSQLEgal
        ' The flag is compared with a literal True here, while AddNew writes the flag through
        ' VBtoSQL for the database's BaseType.
        SQLQuery = SQLQuery & " AND BalancingGroup = True"

        bOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, Result)
        If bOK Then
            nbr = Result.rdoColumns("nbr").Value
            Call Result.Close()
        End If

        CountBalancingColExpFromLine = bOK

    End Function

    '********************************************************************
    ' utilities
    '********************************************************************
    Private Function DecodeTicketString(ByVal val As String, ByRef ticket As GTicket, ByRef myshort As Short, ByRef myinteger As Integer) As Boolean

        ' Splits val into four ';' parts: an Integer count, two codes for GDataProxy.GetTicket,
        ' and a Short version. "2;U;A;1" gives myinteger 2, version 1 and codes "U" and "A".
        Dim bOk As Boolean = True
        Dim tString As String()
        Dim CarriersArray As Char() = New Char(0) {";"}

        tString = val.Split(CarriersArray)
        ' AndAlso short-circuits, so a bad version stops before the count is parsed. TryParse
        ' writes 0 into a ByRef argument it fails on.
        bOk = tString.Length = 4 AndAlso Short.TryParse(tString(3), myshort) AndAlso Integer.TryParse(tString(0), myinteger)

        If bOk Then
            ' A well-formed string can still fail here when no ticket matches the two codes and
            ' the version, in which case ticket comes back Nothing.
            ticket = GDataProxy.GetTicket(New GBString(tString(1)), New GBString(tString(2)), myshort)
            bOk = ticket IsNot Nothing
        End If

        Return bOk

    End Function

End Class
