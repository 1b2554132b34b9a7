' Reads and writes MoreInfo definitions, the InfoLists and InfoListItems they can point to, and
' the MoreInfo links held in PriceGroupTicketMoreInfo and PaymentTypeMoreInfo, all through SQL
' text sent to GGlobal.MDB. Each query is built by string concatenation, with VBtoSQL and
' VBtoSQLEgal turning field values into SQL literals and comparisons. Rows come back through
' shared loaders (InitWithResult, InitInfoListItem, InitInfoList and the two link loaders), so
' every column list here must keep the names those loaders read. Write methods take a GCommit flag
' that decides whether they open and end their own transaction or join the caller's. The
' FindFirst/FindNext pairs keep an open result set in an instance field between calls, so each
' pair must be called in order on the same instance. A shared cache of system InfoLists is filled
' on first use.
Imports GBasic.GDeclaration
Imports GBasic


Friend Class GMMoreInfo
	
	''' <summary>
	''' Message domain passed to FindMessage in ContolLink; the error calls further down pass
	''' EGDDomain.EGDDGMMoreInfo directly, which is the same value.
	''' </summary>
	Private Const MyDomain As EGDDomain = EGDDomain.EGDDGMMoreInfo
	
	'Standard MDB used with TicketLinkMoreInfo
	Private TicketLinkMoreInfoResult As GMDBResultSet
	''' <summary>
	''' Cursor kept open from FindFirstPaymentLinkMoreInfo until FindNextPaymentLinkMoreInfo reaches
	''' EOF and closes it; a new FindFirst call replaces it, so only one payment-link walk can run
	''' per instance at a time.
	''' </summary>
	Private PaymentLinkMoreInfoResult As GMDBResultSet
	
	'Local resultset
	Private Result As GMDBResultSet
	''' <summary>
	''' Result is used by FindFirst/FindNext and FindResult by
	''' FindFirstInfoListItem/FindNextInfoListItem; each holds its rows between calls and is closed
	''' by the Next method once EOF is reached.
	''' </summary>
	Private FindResult As GMDBResultSet
	
	
	''' <summary>
	''' Message codes given to GDI.Error.Init together with the EGDDGMMoreInfo domain by the Find
	''' methods; the write methods do not use them and only fill Error.Class, Method and Info.
	''' </summary>
	Private Enum Error_Renamed
		EFindMoreInfo
		EFindInfoList
		EFindInfoListItem
		EFindFirstInfoListItem
        EMoreInfo
        EFindLinkMoreInfo
    End Enum

#Region "More Info"

    ''' <summary>
    ''' Fills List with one line per MoreInfo that uses the InfoList. Each line is the text from
    ''' FindMessage, then " : ", then the MoreInfo code. Any list passed in is replaced, and an
    ''' empty List means no MoreInfo references the InfoList or the query failed.
    ''' </summary>
    Public Sub ContolLink(ByVal InfoList As GInfoList, ByRef List As GCollectionString)

        Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing

        List = New GCollectionString
        ' The message text is fetched once and then reused as the prefix of every line added
        ' below, e.g. prefix plus " : " plus a code such as MI01.
        Dim strMess As String = GGlobal.MMessage.FindMessage(MyDomain, 4)
        SQLQuery = "SELECT CompanyCode,Code"
        SQLQuery = SQLQuery & " FROM MoreInfo"
        ' VBtoSQLEgal supplies both the comparison and the literal, which is why no "=" follows
        ' the column name here or in the other WHERE clauses.
        SQLQuery = SQLQuery & " WHERE InfoListCode" & InfoList.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND InfoList_CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal()

        ' ExecuteQueryWithResultNoNbr hands back no row count, so the loop relies on EOF alone;
        ' zero matching rows leave List empty.
        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, rdoResult) Then
            While Not rdoResult.EOF
                List.Add(strMess & " : " & rdoResult.rdoColumns("Code").Value)
                rdoResult.MoveNext()
            End While
        End If
        ' Close runs whenever a result set came back, whether or not the query reported success.
        If rdoResult IsNot Nothing Then
            rdoResult.Close()
        End If

    End Sub
	
	''' <summary>
	''' Inserts one MoreInfo row with InsertDate and UpdateDate set to the same moment. Returns
	''' False when the transaction cannot be opened or the insert fails; in that case GDI.Error gets
	''' the class, method and the "company code" info.
	''' </summary>
	Public Function AddNewMoreInfo(ByVal MoreInfo As GMoreInfo, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
		Dim ReturnValue As Boolean
		Dim CurrentDate As New GBDate
		
		ReturnValue = True
		
		'Get the insert date and time
		CurrentDate.Value = Now

		' Normalization happens before any value is placed in the query, so the row follows the
		' same per-type rules that InitWithResult applies when rows are read back.
		NormalizeValues(MoreInfo)
		
		'Build the SQL query
		SQLQuery = " INSERT INTO MoreInfo (CompanyCode,Code,InfoListCode,InfoList_CompanyCode,Label,"
		SQLQuery = SQLQuery & "MinLength,MaxLength,Format,RegExp,Type,FreeEdit,MultiLine,ProcessType,InfoSys,Visible,"
		SQLQuery = SQLQuery & "PersonalData,MIDefaultValue,MinValue,MaxValue,InsertDate,UpdateDate,ExternalRef)"
        SQLQuery = SQLQuery & " VALUES (" & MoreInfo.CompanyCode.VBtoSQL()
        SQLQuery = SQLQuery & "," & MoreInfo.Code.VBtoSQL()
        SQLQuery = _
            SQLQuery & "," & MoreInfo.InfoListCode.VBtoSQL()
        SQLQuery = SQLQuery & "," & MoreInfo.InfoList_CompanyCode.VBtoSQL()
        SQLQuery = SQLQuery & "," & MoreInfo.Label.VBtoSQL()
		' MinLength and MaxLength are concatenated as plain numbers, without the VBtoSQL
		' conversion the text fields get.
		SQLQuery = SQLQuery & "," & MoreInfo.MinLength
		SQLQuery = SQLQuery & "," & MoreInfo.MaxLength
        SQLQuery = SQLQuery & "," & MoreInfo.Format.VBtoSQL()
        SQLQuery = SQLQuery & "," & MoreInfo.RegExp.VBtoSQL()
		' The Type and ProcessType enums are stored as their integer codes; InitWithResult assigns
		' the column values straight back to MIType and ProcessType.
		SQLQuery = SQLQuery & "," & CInt(MoreInfo.MIType)
        ' Boolean columns are converted with the database BaseType so that the literal matches the
        ' form the target database uses for booleans; InitWithResult reads them back with the same
        ' BaseType.
        SQLQuery = SQLQuery & "," & MoreInfo.FreeEdit.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & MoreInfo.MultiLine.VBtoSQL(GGlobal.MDB.BaseType)
		SQLQuery = SQLQuery & "," & CInt(MoreInfo.ProcessType)
		SQLQuery = SQLQuery & "," & MoreInfo.InfoSys.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & MoreInfo.Visible.VBtoSQL(GGlobal.MDB.BaseType)
		SQLQuery = SQLQuery & "," & MoreInfo.PersonalData.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & MoreInfo.DefaultValue.VBtoSQL()
        SQLQuery = SQLQuery & "," & MoreInfo.MinValue.VBtoSQL()
        SQLQuery = SQLQuery & "," & MoreInfo.MaxValue.VBtoSQL()
		' Both date columns receive the same CurrentDate, so a newly created row starts with equal
		' insert and update timestamps.
		SQLQuery = SQLQuery & "," & CurrentDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
		SQLQuery = SQLQuery & "," & CurrentDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & MoreInfo.ExternalRef.VBtoSQL()
        SQLQuery = SQLQuery & ")"
		
		' Create the MoreInfo
		If GCommit Then
			' With GCommit True the method owns its transaction; with False it runs inside
			' whatever transaction the caller holds, as DeleteInfoList does when it calls
			' UnlinkAllMoreInfoFromInfoList. A failed BeginTransaction sets ReturnValue False, so
			' the query is skipped.
			ReturnValue = GGlobal.MDB.BeginTransaction
		End If
        If ReturnValue Then
            ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
		End If
		If GCommit Then
			' EndTransaction is handed the outcome flag and is also reached when BeginTransaction
			' failed, so any transaction this method opened is always ended here.
			Call GGlobal.MDB.EndTransaction(ReturnValue)
		End If
        ' Info joins company and code with a space, e.g. company C1 and code MI01 give "C1 MI01".
        If Not ReturnValue Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "AddNewMoreInfo"
            GGlobal.GDI.Error.Info = MoreInfo.CompanyCode.Value & " " & MoreInfo.Code.Value
        End If
		AddNewMoreInfo = ReturnValue
		
	End Function
	
	''' <summary>
	''' Rewrites every stored field of an existing MoreInfo except its keys and InsertDate,
	''' selecting the row by CompanyCode and Code. Uses the same GCommit transaction pattern as
	''' AddNewMoreInfo.
	''' </summary>
	Public Function UpdateMoreInfo(ByVal MoreInfo As GMoreInfo, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
		Dim ReturnValue As Boolean
		Dim CurrentDate As New GBDate
		
		ReturnValue = True
		
		'Get the current date and time
		CurrentDate.Value = Now

		' Same normalization as on insert, so an update cannot store field combinations that the
		' type rules would clear.
		NormalizeValues(MoreInfo)
		
		'Build the SQL query
        SQLQuery = " UPDATE MoreInfo SET Label = " & MoreInfo.Label.VBtoSQL()
        SQLQuery = SQLQuery & ", InfoListCode = " & MoreInfo.InfoListCode.VBtoSQL()
        SQLQuery = SQLQuery & ", InfoList_CompanyCode= " & MoreInfo.InfoList_CompanyCode.VBtoSQL()
		SQLQuery = SQLQuery & ", MinLength = " & MoreInfo.MinLength
		SQLQuery = SQLQuery & ", MaxLength = " & MoreInfo.MaxLength
        SQLQuery = SQLQuery & ", Format = " & MoreInfo.Format.VBtoSQL()
        SQLQuery = SQLQuery & ", RegExp = " & MoreInfo.RegExp.VBtoSQL()
		SQLQuery = SQLQuery & ", Type = " & CInt(MoreInfo.MIType)
        SQLQuery = SQLQuery & ", FreeEdit = " & MoreInfo.FreeEdit.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & ", MultiLine = " & MoreInfo.MultiLine.VBtoSQL(GGlobal.MDB.BaseType)
		SQLQuery = SQLQuery & ", ProcessType = " & CInt(MoreInfo.ProcessType)
		SQLQuery = SQLQuery & ", InfoSys = " & MoreInfo.InfoSys.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & ", Visible = " & MoreInfo.Visible.VBtoSQL(GGlobal.MDB.BaseType)
		SQLQuery = SQLQuery & ", PersonalData = " & MoreInfo.PersonalData.VBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & ", MIDefaultValue = " & MoreInfo.DefaultValue.VBtoSQL()
        SQLQuery = SQLQuery & ", MinValue = " & MoreInfo.MinValue.VBtoSQL()
        SQLQuery = SQLQuery & ", MaxValue = " & MoreInfo.MaxValue.VBtoSQL()
		' Only UpdateDate is refreshed; InsertDate keeps the value written when the row was
		' created.
		SQLQuery = SQLQuery & ", UpdateDate = " & CurrentDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & ",ExternalRef=" & MoreInfo.ExternalRef.VBtoSQL
        ' CompanyCode and Code appear only in the WHERE clause, so this update cannot change a
        ' MoreInfo's key.
        SQLQuery = SQLQuery & " WHERE CompanyCode" & MoreInfo.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Code" & MoreInfo.Code.VBtoSQLEgal()
		
		' Update the MoreInfo
		If GCommit Then
			ReturnValue = GGlobal.MDB.BeginTransaction
		End If
        If ReturnValue Then
            ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
		End If
		If GCommit Then
			Call GGlobal.MDB.EndTransaction(ReturnValue)
		End If
        If Not ReturnValue Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "UpdateMoreInfo"
            GGlobal.GDI.Error.Info = MoreInfo.CompanyCode.Value & " " & MoreInfo.Code.Value
        End If
		UpdateMoreInfo = ReturnValue
		
	End Function
	
	''' <summary>
	''' Deletes a MoreInfo together with its localized labels. The labels are removed first; if that
	''' step fails, the MoreInfo row is kept and False is returned.
	''' </summary>
	Public Function DeleteMoreInfo(ByVal MoreInfo As GMoreInfo, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
        Dim ReturnValue As Boolean
		
		ReturnValue = True
		If GCommit Then
			ReturnValue = GGlobal.MDB.BeginTransaction
		End If
        If ReturnValue Then
            ' False is passed as the commit flag, so the label deletion runs inside this method's
            ' transaction, or inside the caller's when GCommit is False.
            ReturnValue = MLocalizedLabel.DeleteAll(MoreInfo.CompanyCode, MoreInfo.Code, 0, ELocalizationObjectType.EMoreInfo, False)
        End If
        If ReturnValue Then
            SQLQuery = " DELETE FROM MoreInfo "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & MoreInfo.CompanyCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND Code" & MoreInfo.Code.VBtoSQLEgal()
            ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
		If GCommit Then
			Call GGlobal.MDB.EndTransaction(ReturnValue)
		End If
        If Not ReturnValue Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "DeleteMoreInfo"
            GGlobal.GDI.Error.Info = MoreInfo.CompanyCode.Value & " " & MoreInfo.Code.Value
        End If
        DeleteMoreInfo = ReturnValue

    End Function
	
	''' <summary>
	''' Starts a walk over the items of one InfoList, ordered by Code, and loads the first one into
	''' InfoListItem. Later items come from FindNextInfoListItem, which reads the FindResult field
	''' this call fills.
	''' </summary>
	Public Function FindFirstInfoListItem(ByVal InfoList As GInfoList, ByRef InfoListItem As GInfoListItem) As Boolean
		Dim SQLQuery As String
		Dim RecordCount As Integer
		Dim ReturnValue As Boolean
		
		
		SQLQuery = " SELECT CompanyCode, InfoList_Code, Code, Label,ExternalRef"
		SQLQuery = SQLQuery & " FROM InfoListItem "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND InfoList_Code" & InfoList.Code.VBtoSQLEgal()
		SQLQuery = SQLQuery & " ORDER BY Code"

		' VB's And evaluates both sides, so the call always runs; RecordCount is read after it
		' returns, and an empty list makes the result False just like a failed query.
		ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, FindResult, RecordCount) And RecordCount > 0

		' On False the EFindFirstInfoListItem error is recorded and InfoListItem is left as passed
		' in.
		If ReturnValue Then
			InitInfoListItem(FindResult, InfoListItem)
		Else
			GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGMMoreInfo, Error_Renamed.EFindFirstInfoListItem, EErrorLevel.ELError, "GMMoreInfo", "FindFirstInfoListItem", InfoList.CompanyCode.Value & " " & InfoList.Code.Value)
		End If
		FindFirstInfoListItem = ReturnValue
		
	End Function
	
	''' <summary>
	''' Advances the FindResult cursor opened by FindFirstInfoListItem. At EOF it closes the cursor
	''' and returns False without touching InfoListItem, so it must only be called after a
	''' successful FindFirst and before a previous Next has returned False.
	''' </summary>
	Public Function FindNextInfoListItem(ByRef InfoListItem As GInfoListItem) As Boolean
		
		Dim ReturnValue As Boolean
		
		ReturnValue = True
        FindResult.MoveNext()

		If FindResult.EOF Then
			ReturnValue = False
            FindResult.Close()
        End If

		If ReturnValue Then InitInfoListItem(FindResult, InfoListItem)
		FindNextInfoListItem = ReturnValue
		
	End Function

    ''' <summary>
    ''' GetAllMoreInfoCodeForPersonalData
    ''' </summary>
    Friend Function GetAllMoreInfoCodeForPersonalData() As List(Of GCodeAndCompany)

        ' The True literal is built through GBBoolean.VBtoSQL with the database BaseType, the same
        ' path the inserts use for PersonalData, so the comparison matches what was stored.
        Dim RequestStr As String = "SELECT Code, CompanyCode FROM MoreInfo WHERE PersonalData=" & CStr(New GBBoolean(True).VBtoSQL(GGlobal.MDB.BaseType))
        Dim RecCount As Integer = 0
        Dim rdoResult As GBasic.GMDBResultSet = Nothing
        Dim returnList As New List(Of GCodeAndCompany)

        ' Returns Nothing when the query fails and an empty list when no MoreInfo is marked as
        ' personal data; callers must handle the two cases separately.
        If GGlobal.MDB.ExecuteQueryWithResult(RequestStr, rdoResult, RecCount) Then

            While Not rdoResult.EOF
                Dim moreInfoCode As New GBasic.GBString
                ' Each raw column value goes through GBString.SQLToVB before its Value is read, so
                ' the code and company passed to GCodeAndCompany are already converted.
                moreInfoCode.SQLToVB(rdoResult.rdoColumns("Code").Value)
                Dim moreInfoCodeCompany As New GBasic.GBString
                moreInfoCodeCompany.SQLToVB(rdoResult.rdoColumns("CompanyCode").Value)
                Dim moreInfoCodeAndcompany As New GCodeAndCompany(moreInfoCode.Value, moreInfoCodeCompany.Value)
                returnList.Add(moreInfoCodeAndcompany)
                rdoResult.MoveNext()
            End While
            rdoResult.Close()
            Return returnList

        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Overwrites the five item fields from the current row. The result set must contain columns
    ''' with exactly these names, as every InfoListItem SELECT in this class does.
    ''' </summary>
    Private Sub InitInfoListItem(ByVal FindResult As GMDBResultSet, ByRef InfoListItem As GInfoListItem)
		With InfoListItem
            .CompanyCode.SQLToVB(FindResult.rdoColumns("CompanyCode").Value)
            .InfoList_Code.SQLToVB(FindResult.rdoColumns("InfoList_Code").Value)
            .Code.SQLToVB(FindResult.rdoColumns("Code").Value)
            .Label.SQLToVB(FindResult.rdoColumns("Label").Value)
            .ExternalRef.SQLToVB(FindResult.rdoColumns("ExternalRef").Value)
        End With

	End Sub

    ''' <summary>
    ''' Lists the MoreInfo rows of the company, with supplier companies added according to
    ''' WithSuppliers through ConfigCodeToSQLEgal, ordered by Code, and loads the first row. The
    ''' cursor stays open in Result for FindNext.
    ''' </summary>
    Public Function FindFirst(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef MoreInfo As GMoreInfo) As Boolean
        Dim SQLQuery As String
        Dim RecordCount As Integer
        Dim ReturnValue As Boolean

        ReturnValue = True

        SQLQuery = " SELECT " & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo as MI"
        SQLQuery = SQLQuery & " WHERE MI.CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        SQLQuery = SQLQuery & " ORDER BY MI.Code"

        ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, Result, RecordCount)
        ' Zero rows close the result set and give False even when the query itself succeeded.
        If RecordCount = 0 Then
            If Not Result Is Nothing Then Result.Close()
            ReturnValue = False
        End If
        If ReturnValue Then
            InitWithResult(Result, MoreInfo)
        End If
        If Not ReturnValue Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "FindFirst"
            GGlobal.GDI.Error.Info = MoreInfo.CompanyCode.Value & " " & MoreInfo.Code.Value
        End If
        Return ReturnValue

    End Function
	
	''' <summary>
	''' Moves the Result cursor opened by FindFirst; at EOF the cursor is closed and False is
	''' returned with MoreInfo unchanged.
	''' </summary>
	Public Function FindNext(ByRef MoreInfo As GMoreInfo) As Boolean
		Dim ReturnValue As Boolean
		
		ReturnValue = True
		Result.MoveNext()
		
		If Result.EOF Then
			ReturnValue = False
            Result.Close()
		End If
		
		If ReturnValue Then InitWithResult(Result, MoreInfo)
		FindNext = ReturnValue
		
	End Function


    ''' <summary>
    ''' Fills every MoreInfo field from the current row, using the unqualified names of the columns
    ''' listed by GetMoreInfoFieldList, then normalizes the object. Values read from the database
    ''' are therefore normalized even when the stored row breaks the type rules.
    ''' </summary>
    Private Sub InitWithResult(ByVal MyResult As GMDBResultSet, ByRef MoreInfo As GMoreInfo)


        ' Retrieve the properties

        With MoreInfo
			
            .CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
            .Code.SQLToVB(MyResult.rdoColumns("Code").Value)
            .InfoListCode.SQLToVB(MyResult.rdoColumns("InfoListCode").Value)
            .InfoList_CompanyCode.SQLToVB(MyResult.rdoColumns("InfoList_CompanyCode").Value)
			.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
			' Numeric and enum fields are assigned directly from the column value and rely on VB's
			' implicit conversion, unlike the text, boolean and date fields, which go through
			' SQLToVB.
			.MinLength = MyResult.rdoColumns("MinLength").Value
			.MaxLength = MyResult.rdoColumns("MaxLength").Value
			.Format.SQLToVB(MyResult.rdoColumns("Format").Value)
			.RegExp.SQLToVB(MyResult.rdoColumns("RegExp").Value)
            .MIType = MyResult.rdoColumns("Type").Value
            ' Boolean columns are read with the database BaseType, mirroring the conversion used
            ' when writing them.
            .FreeEdit.SQLToVB(MyResult.rdoColumns("FreeEdit").Value, GGlobal.MDB.BaseType)
            .MultiLine.SQLToVB(MyResult.rdoColumns("MultiLine").Value, GGlobal.MDB.BaseType)
			.ProcessType = MyResult.rdoColumns("ProcessType").Value
			.InfoSys.SQLToVB(MyResult.rdoColumns("InfoSys").Value, GGlobal.MDB.BaseType)
			.Visible.SQLToVB(MyResult.rdoColumns("Visible").Value, GGlobal.MDB.BaseType)
			.PersonalData.SQLToVB(MyResult.rdoColumns("PersonalData").Value, GGlobal.MDB.BaseType)
            .DefaultValue.SQLToVB(MyResult.rdoColumns("MIDefaultValue").Value)
            .MinValue.SQLToVB(MyResult.rdoColumns("MinValue").Value)
            .MaxValue.SQLToVB(MyResult.rdoColumns("MaxValue").Value)
            .InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
            .UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
            .ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)

        End With

		'This sub purpose is to keep the values in memory or in the DB, coherent
		'on the subclass useful values.
        NormalizeValues(MoreInfo)
	End Sub
	''' <summary>
	''' Brings a MoreInfo's fields in line with its MIType, in place. Worked case: an Integer
	''' MoreInfo with MinLength 5, Format "99", MultiLine True, FreeEdit True and MinValue "1" ends
	''' with MinLength 0, MaxLength MAX_STORABLE_LENGTH, an empty Format and RegExp, MultiLine and
	''' FreeEdit False, no linked InfoList, and MinValue "1" kept.
	''' </summary>
	Private Sub NormalizeValues(ByVal MoreInfo As GMoreInfo)
		With MoreInfo
            ' Only Text and List keep their length limits, Format and RegExp; every other type is
            ' reset to 0..MAX_STORABLE_LENGTH with both pattern fields empty.
            Select Case .MIType
                Case EMoreInfoType.EMITText, EMoreInfoType.EMITList
                    'Nothing
                Case Else
                    'Init length
                    .MinLength = 0
                    .MaxLength = GMoreInfo.MAX_STORABLE_LENGTH

                    'Init format / regexp
                    .Format.Value = String.Empty
                    .RegExp.Value = String.Empty
            End Select

            ' MultiLine survives only on Text; every other type has it forced to False.
            Select Case .MIType
                Case EMoreInfoType.EMITText
                    'Single Choice Multiline
                Case Else
                    .MultiLine.Value = False
            End Select

            ' FreeEdit survives only on List.
            Select Case .MIType
                Case EMoreInfoType.EMITList
                    'Single Choice FreeEdit
                Case Else
                    .FreeEdit.Value = False
            End Select

            ' Only Show and List keep a linked InfoList; every other type has both link codes
            ' cleared.
            Select Case .MIType
                Case EMoreInfoType.EMITShow, EMoreInfoType.EMITList
                    'Linked InfoList
                Case Else
                    .InfoList_CompanyCode.Value = String.Empty
                    .InfoListCode.Value = String.Empty
            End Select

            ' MinValue and MaxValue are kept only for the DateTime, Date, Long, Ulong and Integer
            ' types and are emptied for all others.
            Select Case .MIType
                Case EMoreInfoType.EMITDateTime, EMoreInfoType.EMITDate, EMoreInfoType.EMITLong, EMoreInfoType.EMITUlong, EMoreInfoType.EMITInteger
                Case Else
                    .MinValue.Value = String.Empty
                    .MaxValue.Value = String.Empty
            End Select


            ' Show and Photo lose their default value here and their process type in the next
            ' block.
            Select Case .MIType
                Case EMoreInfoType.EMITShow, EMoreInfoType.EMITPhoto
                    .DefaultValue.Value = String.Empty
            End Select

            Select Case .MIType
                Case EMoreInfoType.EMITShow, EMoreInfoType.EMITPhoto
                .ProcessType = EMoreInfoProcess.EMIPNone
            End Select

            ' Format takes precedence over RegExp: with Format "99" and RegExp "^A" set together,
            ' RegExp is emptied; RegExp is kept only when Format is empty.
            If String.IsNullOrEmpty(.Format.Value) = False Then
                'If format, remove regexp
                .RegExp.Value = String.Empty
            ElseIf String.IsNullOrEmpty(.RegExp.Value) = False Then
                'If regexp, remove format
                .Format.Value = String.Empty
            End If

            ' Lengths are clamped into range, e.g. MinLength -2 becomes 0 and a MaxLength above
            ' MAX_STORABLE_LENGTH becomes the constant.
            If .MinLength < 0 Then
                .MinLength = 0
            End If

            If .MaxLength > GMoreInfo.MAX_STORABLE_LENGTH Then
                .MaxLength = GMoreInfo.MAX_STORABLE_LENGTH
            End If

            ' A List with FreeEdit False, MinLength 3 and MaxLength 10 is reset to 0 and
            ' MAX_STORABLE_LENGTH; with FreeEdit True it keeps 3 and 10. Text is excluded, so it
            ' keeps its limits even though FreeEdit was forced False above.
            If .FreeEdit.Value = False And .MIType <> EMoreInfoType.EMITText Then
                .MinLength = 0
                .MaxLength = GMoreInfo.MAX_STORABLE_LENGTH
            End If

            ' Only Text can still be MultiLine at this point; for such a MoreInfo, MinLength 5 and
            ' Format "A" become 0, MAX_STORABLE_LENGTH and empty, and RegExp is emptied too.
            If .MultiLine.Value = True Then
                .MinLength = 0
                .MaxLength = GMoreInfo.MAX_STORABLE_LENGTH
                .Format.Value = String.Empty
                .RegExp.Value = String.Empty
            End If

        End With

	End Sub
    ''' <summary>
    ''' Loads one MoreInfo by company and code. The method succeeds only when exactly one row is
    ''' found; zero or several rows record EFindMoreInfo and leave MoreInfo untouched. The result
    ''' set is closed on every path.
    ''' </summary>
    Public Function FindMoreInfo(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef MoreInfo As GMoreInfo) As Boolean
        Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing
        Dim RecordCount As Integer
        Dim ReturnValue As Boolean

        ReturnValue = True

        SQLQuery = " SELECT " & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo as MI"
        SQLQuery = SQLQuery & " WHERE MI.CompanyCode" & CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND MI.Code" & Code.VBtoSQLEgal()
        ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, rdoResult, RecordCount)

        If ReturnValue Then
            If RecordCount <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGMMoreInfo, GMMoreInfo.Error_Renamed.EFindMoreInfo, EErrorLevel.ELError, "GMMoreInfo", "FindMoreInfo", CompanyCode.Value & " " & Code.Value)
                ReturnValue = False
            Else
                InitWithResult(rdoResult, MoreInfo)
            End If
        End If

        If rdoResult IsNot Nothing Then
            rdoResult.Close()
        End If

        FindMoreInfo = ReturnValue
    End Function

    ''' <summary>
    ''' Matches ExternalRef exactly, across all companies. Returns Nothing when the query fails;
    ''' otherwise returns a collection, possibly empty, holding a new normalized GMoreInfo per row.
    ''' </summary>
    Public Function FindMoreInfoByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GMoreInfo)

        Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing
        Dim RecordCount As Integer
        Dim ReturnValue As GGenericCollection(Of GMoreInfo) = Nothing

        SQLQuery = " SELECT " & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo as MI"
        SQLQuery = SQLQuery & " WHERE MI.ExternalRef" & ExternalRef.VBtoSQLEgal()

        If GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, rdoResult, RecordCount) Then

            ReturnValue = New GGenericCollection(Of GMoreInfo)
            While Not rdoResult.EOF
                Dim MoreInfo As New GMoreInfo
                InitWithResult(rdoResult, MoreInfo)
                ReturnValue.Add(MoreInfo)
                rdoResult.MoveNext()
            End While
        End If
        If (rdoResult IsNot Nothing) Then
            rdoResult.Close()
        End If
        Return ReturnValue
    End Function

    Public Function FindMoreInfoByDTAKey(ByVal DTAKey As GBString) As GGenericCollection(Of GMoreInfo)

        Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing
        Dim RecordCount As Integer
        Dim ReturnValue As GGenericCollection(Of GMoreInfo) = Nothing

        ' A key without "[" is wrapped before the pattern is built, e.g. "K1" becomes "*[K1]"; a
        ' key that already contains "[" is used as given.
        If Not DTAKey.Value.Contains("[") Then
            DTAKey.Value = "*[" & DTAKey.Value & "]"
        End If

        SQLQuery = " SELECT " & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo as MI"
        ' TranslateLikeCriteria turns the key into a match criterion and CreateSQLLimitation
        ' builds the WHERE condition on MI.ExternalRef from it; the returned collection follows
        ' the same Nothing-or-collection rule as FindMoreInfoByExternalRef.
        SQLQuery = SQLQuery & " WHERE " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "MI.ExternalRef", DTAKey.TranslateLikeCriteria(False), False)

        If GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, rdoResult, RecordCount) Then

            ReturnValue = New GGenericCollection(Of GMoreInfo)
            While Not rdoResult.EOF
                Dim MoreInfo As New GMoreInfo
                InitWithResult(rdoResult, MoreInfo)
                ReturnValue.Add(MoreInfo)
                rdoResult.MoveNext()
            End While
        End If
        If (rdoResult IsNot Nothing) Then
            rdoResult.Close()
        End If
        Return ReturnValue
    End Function
	
	''' <summary>
	''' Inserts one InfoList row, storing Type as its integer code, with the same GCommit
	''' transaction handling and error fields as the other Add methods.
	''' </summary>
	Public Function AddNewInfoList(ByVal InfoList As GInfoList, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
		Dim ReturnValue As Boolean
		
		ReturnValue = True
		
		'Build the SQL Query
		SQLQuery = " INSERT INTO InfoList (CompanyCode,Code,Label,Type,ExternalRef)"
		SQLQuery = SQLQuery & " VALUES (" & InfoList.CompanyCode.VBtoSQL
		SQLQuery = SQLQuery & "," & InfoList.Code.VBtoSQL
		SQLQuery = SQLQuery & "," & InfoList.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & CInt(InfoList.Type)
        SQLQuery = SQLQuery & "," & InfoList.ExternalRef.VBtoSQL()
        SQLQuery = SQLQuery & ")"
		
		' Create the InfoList
		If GCommit Then
			ReturnValue = GGlobal.MDB.BeginTransaction
		End If
		If ReturnValue Then
			ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
		End If
		If GCommit Then
			Call GGlobal.MDB.EndTransaction(ReturnValue)
		End If
        If Not ReturnValue Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
			GGlobal.GDI.Error.Method = "AddNewInfoList"
            GGlobal.GDI.Error.Info = InfoList.CompanyCode.Value & " " & InfoList.Code.Value
        End If
		AddNewInfoList = ReturnValue
		
	End Function
	
	Public Function UpdateInfoList(ByVal InfoList As GInfoList, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
		Dim ReturnValue As Boolean
		
		ReturnValue = True
		' Build the SQL query
        SQLQuery = " UPDATE InfoList SET Label = " & InfoList.Label.VBtoSQL
        SQLQuery = SQLQuery & ",ExternalRef=" & InfoList.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & InfoList.Code.VBtoSQLEgal
		
		' Update the InfoList
		If GCommit Then
			ReturnValue = GGlobal.MDB.BeginTransaction
		End If
		If ReturnValue Then
			ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
		End If
		If GCommit Then
			Call GGlobal.MDB.EndTransaction(ReturnValue)
		End If
		If Not ReturnValue Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
			GGlobal.GDI.Error.Method = "UpdateInfoList"
            GGlobal.GDI.Error.Info = InfoList.CompanyCode.Value & " " & InfoList.Code.Value
        End If
		UpdateInfoList = ReturnValue
		
	End Function
	
	''' <summary>
	''' Removes an InfoList and everything hanging from it, in order: MoreInfo references are
	''' unlinked, then item labels, then items, then the list itself. Each step runs only if the
	''' previous one succeeded, and with GCommit True all of them share one transaction.
	''' </summary>
	Public Function DeleteInfoList(ByVal InfoList As GInfoList, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim ReturnValue As Boolean = True
        If (GCommit) Then
            ReturnValue = GGlobal.MDB.BeginTransaction
        End If
        If ReturnValue Then
            ' False is passed so the unlink joins this transaction instead of opening and ending
            ' its own.
            ReturnValue = UnlinkAllMoreInfoFromInfoList(InfoList, False)
        End If
        If ReturnValue Then
            SQLQuery = "DELETE FROM LocalizedLabel"
            SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal()
            ' The label codes matched are those built by TranslateLikeCriteria from the list code
            ' followed by a hyphen, e.g. list code COL gives a criterion on "COL-", restricted to
            ' EInfoListItem labels of the same company.
            SQLQuery = SQLQuery & " AND Code LIKE " & GBString.TranslateLikeCriteria(InfoList.Code.Value & "-", True)
            SQLQuery = SQLQuery & " AND Type=" & CStr(ELocalizationObjectType.EInfoListItem)
            ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If ReturnValue Then
            ' Items are deleted before the parent InfoList row, so the list row is removed last.
            SQLQuery = " DELETE FROM InfoListItem "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND InfoList_Code" & InfoList.Code.VBtoSQLEgal()
            ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If ReturnValue Then
            SQLQuery = " DELETE FROM InfoList "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND Code" & InfoList.Code.VBtoSQLEgal()
            ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If (GCommit) Then
            GGlobal.MDB.EndTransaction(ReturnValue)
        End If
        If Not ReturnValue Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "DeleteInfoList"
            GGlobal.GDI.Error.Info = InfoList.CompanyCode.Value & " " & InfoList.Code.Value
        End If
        DeleteInfoList = ReturnValue
        
    End Function

    ''' <summary>
    ''' Detaches every MoreInfo that points to the InfoList by setting both link columns to NULL;
    ''' the MoreInfo rows themselves are kept.
    ''' </summary>
    Public Function UnlinkAllMoreInfoFromInfoList(ByVal InfoList As GInfoList, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim ReturnValue As Boolean = True
        If (GCommit) Then
            ReturnValue = GGlobal.MDB.BeginTransaction
        End If
        SQLQuery = " UPDATE MoreInfo SET InfoListCode=NULL ,InfoList_CompanyCode=NULL"
        SQLQuery = SQLQuery & " WHERE InfoListCode" & InfoList.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND InfoList_CompanyCode" & InfoList.CompanyCode.VBtoSQLEgal()
        ' The UPDATE text is always built, but it runs only when no transaction was needed or
        ' BeginTransaction succeeded.
        If (ReturnValue) Then
            ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If
        If (GCommit) Then
            GGlobal.MDB.EndTransaction(ReturnValue)
        End If
        If Not ReturnValue Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "UnlinkAllMoreInfoFromInfoList"
            GGlobal.GDI.Error.Info = InfoList.CompanyCode.Value & " " & InfoList.Code.Value
        End If
        UnlinkAllMoreInfoFromInfoList = ReturnValue
    End Function

    ''' <summary>
    ''' Loads one InfoList by company and code, succeeding only when exactly one row matches; the
    ''' result set is closed on every path.
    ''' </summary>
    Public Function FindInfoList(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef InfoList As GInfoList) As Boolean
        Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing
        Dim RecordCount As Integer
        Dim ReturnValue As Boolean

        ReturnValue = True

        SQLQuery = " SELECT CompanyCode,Code,Label,Type,ExternalRef"
        SQLQuery = SQLQuery & " FROM InfoList "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal()

        ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, rdoResult, RecordCount)
        If ReturnValue Then
            If RecordCount <> 1 Then
                ' Error info here joins company and code without a separator, e.g. C1 and L1 give
                ' "C1L1".
                GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGMMoreInfo, GMMoreInfo.Error_Renamed.EFindInfoList, EErrorLevel.ELError, "GMMoreInfo", "FindInfoList", CompanyCode.Value & Code.Value)
                ReturnValue = False
            Else
                InitInfoList(rdoResult, InfoList)
            End If
        End If

        If rdoResult IsNot Nothing Then
            rdoResult.Close()
        End If
        FindInfoList = ReturnValue
    End Function

    ''' <summary>
    ''' Matches InfoList.ExternalRef exactly across all companies; returns Nothing when the query
    ''' fails, otherwise a collection that may be empty.
    ''' </summary>
    Public Function FindInfoListByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GInfoList)

        Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing
        Dim RecordCount As Integer
        Dim ReturnValue As GGenericCollection(Of GInfoList) = Nothing

        SQLQuery = " SELECT CompanyCode,Code,Label,Type,ExternalRef"
        SQLQuery = SQLQuery & " FROM InfoList "
        SQLQuery = SQLQuery & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal()

        If GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, rdoResult, RecordCount) Then

            ReturnValue = New GGenericCollection(Of GInfoList)
            While (rdoResult.EOF = False)
                Dim infolist As New GInfoList
                InitInfoList(rdoResult, infolist)
                ReturnValue.Add(infolist)
                rdoResult.MoveNext()
            End While
        End If
        If rdoResult IsNot Nothing Then
            rdoResult.Close()
        End If
        FindInfoListByExternalRef = ReturnValue
    End Function

    Private Sub InitInfoList(ByVal MyResult As GBasic.GMDBResultSet, ByRef InfoList As GInfoList)

        ' Retrieve the properties
        With InfoList
            .CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
            .Code.SQLToVB(MyResult.rdoColumns("Code").Value)
            .Label.SQLToVB(MyResult.rdoColumns("Label").Value)
            ' Type is assigned straight from the column, relying on implicit conversion to the
            ' enum; the other fields go through SQLToVB.
            .Type = MyResult.rdoColumns("Type").Value
            .ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        End With
	End Sub
	
    ''' <summary>
    ''' Appends the items of one InfoList, ordered by Code, to the caller's list without clearing it
    ''' first. The return value reflects only the success of the query, so True with no rows added
    ''' means the list has no items. Finally closes the result set even if an exception escapes.
    ''' </summary>
    Public Function FindInfoListItems(ByVal CompanyCode As GBString, ByVal infoListCode As GBString, ByRef InfoListItems As List(Of GInfoListItem)) As Boolean
        Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing
        Dim InfoListItem As New GInfoListItem
        Try
            SQLQuery = "SELECT CompanyCode, InfoList_Code, Code, Label,ExternalRef"
            SQLQuery = SQLQuery & " FROM InfoListItem "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND InfoList_Code" & infoListCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " ORDER BY Code"

            Dim returnvalue As Boolean = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, rdoResult)
            If (returnvalue) Then
                While Not rdoResult.EOF
                    InitInfoListItem(rdoResult, InfoListItem)
                    InfoListItems.Add(InfoListItem)
                    ' A fresh GInfoListItem is created after each Add so that every entry in the
                    ' list is a distinct object rather than one reused instance.
                    InfoListItem = Nothing
                    InfoListItem = New GInfoListItem
                    rdoResult.MoveNext()
                End While
            End If
            FindInfoListItems = returnvalue
        Finally
            If rdoResult IsNot Nothing Then
                rdoResult.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Shared by all instances: maps each non-default InfoList type to the code and company of its
    ''' list. It is filled on the first GetSystemInfoList call and is not rebuilt afterwards.
    ''' </summary>
    Private Shared SystemInfoListList As GCollectionGCodeAndCompany

    ''' <summary>
    ''' Rebuilds the shared cache from every InfoList whose Type is not EDefault, keyed by the Type
    ''' column.
    ''' </summary>
    Private Shared Function MakeSystemInfoListList() As Boolean
        Dim SQLQuery As String
        Dim ReturnValue As Boolean
        Dim rdoResult As GMDBResultSet = Nothing

        SystemInfoListList = New GCollectionGCodeAndCompany

        ReturnValue = True
        SQLQuery = "SELECT CompanyCode, Code, Type"
        SQLQuery = SQLQuery & " FROM InfoList"
        SQLQuery = SQLQuery & " WHERE Type<>" & EInfoListType.EDefault
        ' The empty collection is assigned before the query runs, so a failed query leaves an
        ' empty but non-Nothing cache, and GetSystemInfoList does not try to build it again.
        ReturnValue = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, rdoResult)
        If (ReturnValue) Then
            While Not rdoResult.EOF
                SystemInfoListList.Add(New GCodeAndCompany(rdoResult.rdoColumns("Code").Value, rdoResult.rdoColumns("CompanyCode").Value), rdoResult.rdoColumns("Type").Value)
                rdoResult.MoveNext()
            End While
        End If
        If rdoResult IsNot Nothing Then
            rdoResult.Close()
        End If
        MakeSystemInfoListList = ReturnValue

    End Function


    ''' <summary>
    ''' Builds the cache on first use, then looks the entry up by the Type value as a string, the
    ''' same value used as the key when the cache was filled.
    ''' </summary>
    Public Shared Function GetSystemInfoList(ByVal Type As GDeclaration.EInfoListType) As GCodeAndCompany
        If SystemInfoListList Is Nothing Then
            MakeSystemInfoListList()
        End If
        Return SystemInfoListList.FindItem(CStr(Type))
    End Function

    ''' <summary>
    ''' Inserts one InfoListItem row under its list, with the same GCommit transaction handling and
    ''' error fields as the other Add methods.
    ''' </summary>
    Public Function AddNewInfoListItem(ByVal InfoListItem As GInfoListItem, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
		Dim ReturnValue As Boolean
		
		ReturnValue = True
		
		'Build the SQL query
        SQLQuery = " INSERT INTO InfoListItem (CompanyCode,InfoList_Code,Code,Label,ExternalRef)"
        SQLQuery = SQLQuery & " VALUES (" & InfoListItem.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & InfoListItem.InfoList_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & InfoListItem.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & InfoListItem.Label.VBtoSQL
        SQLQuery = SQLQuery & "," & InfoListItem.ExternalRef.VBtoSQL()
        SQLQuery = SQLQuery & ")"
		
		' Create the InfoListItem
		If GCommit Then
			ReturnValue = GGlobal.MDB.BeginTransaction
		End If
		If ReturnValue Then
			ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
		End If
		If GCommit Then
			Call GGlobal.MDB.EndTransaction(ReturnValue)
		End If
		If Not ReturnValue Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "AddNewInfoListItem"
            GGlobal.GDI.Error.Info = InfoListItem.CompanyCode.Value & " " & InfoListItem.Code.Value
        End If
		AddNewInfoListItem = ReturnValue
		
	End Function
	
	Public Function UpdateInfoListItem(ByVal InfoListItem As GInfoListItem, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
		Dim ReturnValue As Boolean
		
		ReturnValue = True
		
		' Build the SQL query
        SQLQuery = " UPDATE InfoListItem SET Label = " & InfoListItem.Label.VBtoSQL
        ' Only Label and ExternalRef are updated; the three key columns select the row and cannot
        ' be changed here.
        SQLQuery = SQLQuery & " ,ExternalRef = " & InfoListItem.ExternalRef.VBtoSQL()
        SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoListItem.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND InfoList_Code" & InfoListItem.InfoList_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Code" & InfoListItem.Code.VBtoSQLEgal
		
		' Update the InfoListItem
		If GCommit Then
			ReturnValue = GGlobal.MDB.BeginTransaction
		End If
		If ReturnValue Then
			ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
		End If
		If GCommit Then
			Call GGlobal.MDB.EndTransaction(ReturnValue)
		End If
		If Not ReturnValue Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "UpdateInfoListItem"
            GGlobal.GDI.Error.Info = InfoListItem.CompanyCode.Value & " " & InfoListItem.Code.Value
        End If
		UpdateInfoListItem = ReturnValue
		
	End Function
	
	''' <summary>
	''' Deletes one InfoListItem. When it belongs to the system contract-customer-type list,
	''' ContractCustomer references to it are cleared first; then its localized labels and finally
	''' its row are deleted, each step depending on the previous one.
	''' </summary>
	Public Function DeleteInfoListItem(ByVal InfoListItem As GInfoListItem, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
        Dim ReturnValue As Boolean

        ReturnValue = True

        If (GCommit) Then
            ReturnValue = GGlobal.MDB.BeginTransaction
        End If

        ' Only InfoList_Code is compared with the system list's Code. Because VB's And evaluates
        ' both sides, GetSystemInfoList runs, and may fill the shared cache, even when ReturnValue
        ' is already False.
        If (ReturnValue And (InfoListItem.InfoList_Code.Value = GetSystemInfoList(EInfoListType.ESysContractCustomerType).Code)) Then
            SQLQuery = "UPDATE ContractCustomer SET CustomerType= NULL, CustomerType_CompanyCode=NULL"
            SQLQuery = SQLQuery & " WHERE CustomerType" & InfoListItem.Code.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND CustomerType_CompanyCode" & InfoListItem.CompanyCode.VBtoSQLEgal()
            ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If (ReturnValue) Then
            ' The label code comes from GInfoListItem.GetLocalizedCode; False keeps the deletion
            ' inside the current transaction.
            ReturnValue = MLocalizedLabel.DeleteAll(InfoListItem.CompanyCode, GInfoListItem.GetLocalizedCode(InfoListItem), 0, ELocalizationObjectType.EInfoListItem, False)
        End If

        If ReturnValue Then
            SQLQuery = " DELETE FROM InfoListItem "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & InfoListItem.CompanyCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND InfoList_Code" & InfoListItem.InfoList_Code.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND Code" & InfoListItem.Code.VBtoSQLEgal()
            ReturnValue = GGlobal.MDB.ExecuteQuery(SQLQuery)
        End If

        If (GCommit) Then
            GGlobal.MDB.EndTransaction(ReturnValue)
        End If

        If Not ReturnValue Then
            GGlobal.GDI.Error.Class = "GMMoreInfo"
            GGlobal.GDI.Error.Method = "DeleteInfoListItem"
            GGlobal.GDI.Error.Info = InfoListItem.CompanyCode.Value & " " & InfoListItem.Code.Value
        End If
        DeleteInfoListItem = ReturnValue

    End Function
	
	''' <summary>
	''' Loads one item by company, list code and item code, succeeding only on exactly one row;
	''' error info joins the three values without separators.
	''' </summary>
	Public Function FindInfoListItem(ByVal CompanyCode As GBString, ByVal InfoListCode As GBString, ByVal Code As GBString, ByRef InfoListItem As GInfoListItem) As Boolean
		Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing
        Dim RecordCount As Integer
		Dim ReturnValue As Boolean
		
		ReturnValue = True
		
		SQLQuery = " SELECT CompanyCode,InfoList_Code,Code,Label,ExternalRef"
		SQLQuery = SQLQuery & " FROM InfoListItem "
		SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
		SQLQuery = SQLQuery & " AND InfoList_Code" & InfoListCode.VBtoSQLEgal
		SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal
		
		ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, rdoResult, RecordCount)
        If ReturnValue Then
            If RecordCount <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGMMoreInfo, GMMoreInfo.Error_Renamed.EFindInfoListItem, EErrorLevel.ELError, "GMMoreInfo", "FindInfoListItem", CompanyCode.Value & InfoListCode.Value & Code.Value)
                ReturnValue = False
            Else
                InitInfoListItem(rdoResult, InfoListItem)
            End If
        End If

        If rdoResult IsNot Nothing Then
            rdoResult.Close()
        End If

        FindInfoListItem = ReturnValue
    End Function


    ''' <summary>
    ''' Appends every MoreInfo of one company, ordered by Code and normalized through
    ''' InitWithResult, to the caller's list; a new object is created for each row. The result is
    ''' True on query success even when nothing was added.
    ''' </summary>
    Public Function FindAllMoreInfo(ByVal CompanyCode As GBString, ByRef MoreInfos As List(Of GMoreInfo)) As Boolean
        Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing
        Dim MoreInfo As New GMoreInfo
        Try
            SQLQuery = "SELECT " & GetMoreInfoFieldList()
            SQLQuery = SQLQuery & " FROM MoreInfo as MI"
            SQLQuery = SQLQuery & " WHERE MI.CompanyCode" & CompanyCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " ORDER BY MI.Code"

            Dim returnvalue As Boolean = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, rdoResult)
            If (returnvalue) Then
                While Not rdoResult.EOF
                    InitWithResult(rdoResult, MoreInfo)
                    MoreInfos.Add(MoreInfo)
                    MoreInfo = Nothing
                    MoreInfo = New GMoreInfo
                    rdoResult.MoveNext()
                End While
            End If
            FindAllMoreInfo = returnvalue
        Finally
            If rdoResult IsNot Nothing Then
                rdoResult.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Items from every InfoList of the company are ordered by item Code only, so items of
    ''' different lists come out interleaved.
    ''' </summary>
    Public Function FindAllInfoListItem(ByVal CompanyCode As GBString, ByRef InfoListItems As List(Of GInfoListItem)) As Boolean
        Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing
        Dim InfoListItem As New GInfoListItem
        Try
            SQLQuery = " SELECT CompanyCode, InfoList_Code, Code, Label,ExternalRef"
            SQLQuery = SQLQuery & " FROM InfoListItem "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " ORDER BY Code"

            Dim returnvalue As Boolean = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, rdoResult)
            If (returnvalue) Then

                While Not rdoResult.EOF
                    InitInfoListItem(rdoResult, InfoListItem)
                    InfoListItems.Add(InfoListItem)
                    InfoListItem = Nothing
                    InfoListItem = New GInfoListItem
                    rdoResult.MoveNext()
                End While
            End If
            FindAllInfoListItem = returnvalue
        Finally
            If rdoResult IsNot Nothing Then
                rdoResult.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when the query fails and a possibly empty list otherwise; the result set is
    ''' closed in Finally.
    ''' </summary>
    Public Function GetItemsOfInfoList(ByVal CompanyCode As GBString, ByVal InfoListCode As GBString) As List(Of GInfoListItem)
        Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing
        Dim returnvalue As List(Of GInfoListItem) = Nothing
        Try
            SQLQuery = " SELECT CompanyCode, InfoList_Code, Code, Label,ExternalRef FROM InfoListItem "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND InfoList_Code" & InfoListCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " ORDER BY Code"

            If GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, rdoResult) Then
                returnvalue = New List(Of GInfoListItem)
                While Not rdoResult.EOF
                    Dim InfoListItem As New GInfoListItem
                    InitInfoListItem(rdoResult, InfoListItem)
                    returnvalue.Add(InfoListItem)
                    rdoResult.MoveNext()
                End While
            End If
            GetItemsOfInfoList = returnvalue
        Finally
            If rdoResult IsNot Nothing Then
                rdoResult.Close()
            End If
        End Try
    End Function
    
#End Region

#Region "GetFieldList"
    ''' <summary>
    ''' Column list for the MoreInfo table, aliased MI; any query that uses it must name the table
    ''' "MI", and the column names must stay those read by InitWithResult.
    ''' </summary>
    Private Function GetMoreInfoFieldList() As String
        GetMoreInfoFieldList = "MI.CompanyCode" _
                & ",MI.Code" _
                & ",MI.InfoListCode" _
                & ",MI.InfoList_CompanyCode" _
                & ",MI.Label" _
                & ",MI.MinLength" _
                & ",MI.MaxLength" _
                & ",MI.Format" _
                & ",MI.RegExp" _
                & ",MI.Type" _
                & ",MI.FreeEdit" _
                & ",MI.MultiLine" _
                & ",MI.ProcessType" _
                & ",MI.InfoSys" _
                & ",MI.Visible" _
                & ",MI.PersonalData" _
                & ",MI.MIDefaultValue" _
                & ",MI.MinValue" _
                & ",MI.MaxValue" _
                & ",MI.InsertDate" _
                & ",MI.UpdateDate" _
                & ",MI.ExternalRef"
    End Function

    ''' <summary>
    ''' Link columns aliased PGTMI; Use is bracketed because USE is an SQL keyword.
    ''' InitTicketLinkMoreInfoWithResult reads Store, Obligatory, StartDate, EndDate, Use, MIOrder
    ''' and ApplyForAll from it.
    ''' </summary>
    Private Function GetPriceGroupTicketMoreInfoFieldList() As String
        GetPriceGroupTicketMoreInfoFieldList = "PGTMI.CompanyCode" _
                & ",PGTMI.MoreInfo_Code" _
                & ",PGTMI.MoreInfo_CompanyCode" _
                & ",PGTMI.PriceGroup_Code" _
                & ",PGTMI.PriceGroup_CompanyCode" _
                & ",PGTMI.Ticket_Code" _
                & ",PGTMI.Ticket_CompanyCode" _
                & ",PGTMI.Ticket_MinUnit" _
                & ",PGTMI.Store" _
                & ",PGTMI.Obligatory" _
                & ",PGTMI.StartDate" _
                & ",PGTMI.EndDate" _
                & ",PGTMI.[Use]" _
                & ",PGTMI.MIOrder" _
                & ",PGTMI.ApplyForAll"

    End Function
#End Region

#Region "TicketLinkMoreInfo"
    ''' <summary>
    ''' Loads one ticket link, selected by price group key, ticket code, company and usage, and
    ''' MoreInfo key, into MoreInfo and the ByRef link fields. Exactly one row must match; otherwise
    ''' EFindLinkMoreInfo is recorded and the outputs are left unchanged.
    ''' </summary>
    Public Function FindTicketLinkMoreInfo(
    ByVal PriceGroupKey As GBasic.GCodeAndCompany,
    ByVal TicketKey As GTicketCodeUsage,
    ByVal MoreInfoKey As GBasic.GCodeAndCompany,
    ByRef MoreInfo As GMoreInfo,
    ByRef Store As GBBoolean,
    ByRef Obligatory As GBBoolean,
    ByRef StartDate As GBDate,
    ByRef EndDate As GBDate,
    ByRef Use As Short,
    ByRef Order As Short,
    ByRef ApplyForAll As GBBoolean) As Boolean

        Dim SQLQuery As String
        Dim RecCount As Integer
        Dim rdoResult As GMDBResultSet = Nothing
        Dim ReturnValue As Boolean

        ReturnValue = True

        SQLQuery = "SELECT " & GetMoreInfoFieldList() & "," & GetPriceGroupTicketMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo as MI, PriceGroupTicketMoreInfo as PGTMI"
        SQLQuery = SQLQuery & " WHERE PGTMI.PriceGroup_CompanyCode" & GBString.VBtoSQLEgal(PriceGroupKey.CompanyCode)
        SQLQuery = SQLQuery & " AND PGTMI.PriceGroup_Code" & GBString.VBtoSQLEgal(PriceGroupKey.Code)
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_CompanyCode" & GBString.VBtoSQLEgal(TicketKey.CompanyCode)
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_Code" & GBString.VBtoSQLEgal(TicketKey.Code)
        ' Usage is concatenated as a number, so Ticket_MinUnit is compared without quoting.
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_MinUnit=" & TicketKey.Usage
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_CompanyCode" & GBString.VBtoSQLEgal(MoreInfoKey.CompanyCode)
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_Code" & GBString.VBtoSQLEgal(MoreInfoKey.Code)
        ' These two conditions join each link row to its MoreInfo definition through the MoreInfo
        ' company and code.
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_CompanyCode=MI.CompanyCode"
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_Code=MI.Code"
        SQLQuery = SQLQuery & " ORDER BY PGTMI.MIOrder, PGTMI.CompanyCode, PGTMI.MoreInfo_Code"

        ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, rdoResult, RecCount)

        If ReturnValue Then
            If RecCount <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGMMoreInfo, GMMoreInfo.Error_Renamed.EFindLinkMoreInfo, EErrorLevel.ELError, "GMMoreInfo", "FindTicketLinkMoreInfo", MoreInfoKey.CompanyCode & MoreInfoKey.Code)
                ReturnValue = False
            Else
                InitTicketLinkMoreInfoWithResult(MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll, rdoResult)
            End If
        End If

        If rdoResult IsNot Nothing Then
            rdoResult.Close()
        End If

        FindTicketLinkMoreInfo = ReturnValue
    End Function

    ''' <summary>
    ''' Opens the walk over every MoreInfo linked to a price group and ticket usage, ordered by
    ''' MIOrder, then link company, then MoreInfo code, and loads the first row. The cursor stays in
    ''' TicketLinkMoreInfoResult for FindNextTicketLinkMoreInfo.
    ''' </summary>
    Public Function FindFirstTicketLinkMoreInfo(
    ByVal PGCompanyCode As GBString,
    ByVal PGCode As GBString,
    ByVal TicketKey As GTicketCodeUsage,
    ByRef MoreInfo As GMoreInfo,
    ByRef Store As GBBoolean,
    ByRef Obligatory As GBBoolean,
    ByRef StartDate As GBDate,
    ByRef EndDate As GBDate,
    ByRef Use As Short,
    ByRef Order As Short,
    ByRef ApplyForAll As GBBoolean) As Boolean

        Dim SQLQuery As String
        Dim RecCount As Integer
        Dim ReturnValue As Boolean

        ReturnValue = True

        SQLQuery = "SELECT " & GetPriceGroupTicketMoreInfoFieldList() & "," & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM MoreInfo MI, PriceGroupTicketMoreInfo PGTMI"
        SQLQuery = SQLQuery & " WHERE PGTMI.PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND PGTMI.PriceGroup_Code" & PGCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_CompanyCode" & GBString.VBtoSQLEgal(TicketKey.CompanyCode)
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_Code" & GBString.VBtoSQLEgal(TicketKey.Code)
        SQLQuery = SQLQuery & " AND PGTMI.Ticket_MinUnit=" & TicketKey.Usage
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_CompanyCode=MI.CompanyCode"
        SQLQuery = SQLQuery & " AND PGTMI.MoreInfo_Code=MI.Code"
        SQLQuery = SQLQuery & " ORDER BY PGTMI.MIOrder, PGTMI.CompanyCode, PGTMI.MoreInfo_Code"

        ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, TicketLinkMoreInfoResult, RecCount)

        ' Zero rows close the cursor and return False; otherwise the first row is loaded,
        ' ReturnValue keeps the query result, and the cursor stays open.
        If RecCount = 0 Then
            If TicketLinkMoreInfoResult IsNot Nothing Then
                TicketLinkMoreInfoResult.Close()
            End If
            ReturnValue = False
        Else
            InitTicketLinkMoreInfoWithResult(MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll, TicketLinkMoreInfoResult)
        End If

        FindFirstTicketLinkMoreInfo = ReturnValue

    End Function

    ''' <summary>
    ''' Moves the TicketLinkMoreInfoResult cursor; at EOF it closes it and returns False with the
    ''' outputs unchanged. It must follow a FindFirstTicketLinkMoreInfo call that returned True.
    ''' </summary>
    Public Function FindNextTicketLinkMoreInfo(
    ByVal Ticket As GTicket,
    ByRef MoreInfo As GMoreInfo,
    ByRef Store As GBBoolean,
    ByRef Obligatory As GBBoolean,
    ByRef StartDate As GBDate,
    ByRef EndDate As GBDate,
    ByRef Use As Short,
    ByRef Order As Short,
    ByRef ApplyForAll As GBBoolean) As Boolean

        Dim ReturnValue As Boolean

        ReturnValue = True
        TicketLinkMoreInfoResult.MoveNext()

        If TicketLinkMoreInfoResult.EOF Then
            TicketLinkMoreInfoResult.Close()
            ReturnValue = False
        End If

        If ReturnValue Then InitTicketLinkMoreInfoWithResult(MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll, TicketLinkMoreInfoResult)
        FindNextTicketLinkMoreInfo = ReturnValue

    End Function

    ''' <summary>
    ''' Fills MoreInfo through InitWithResult, which includes normalization, then copies the link
    ''' columns from the same row into the ByRef outputs.
    ''' </summary>
    Private Sub InitTicketLinkMoreInfoWithResult(ByRef MoreInfo As GMoreInfo,
                                                 ByRef Store As GBBoolean,
                                                 ByRef Obligatory As GBBoolean,
                                                 ByRef StartDate As GBDate,
                                                 ByRef EndDate As GBDate,
                                                 ByRef Use As Short,
                                                 ByRef Order As Short,
                                                 ByRef ApplyForAll As GBBoolean,
                                                 ByVal LinkMoreInfoResult As GMDBResultSet)

        InitWithResult(LinkMoreInfoResult, MoreInfo)
        Store.SQLToVB(LinkMoreInfoResult.rdoColumns("Store").Value, GGlobal.MDB.BaseType)
        Obligatory.SQLToVB(LinkMoreInfoResult.rdoColumns("Obligatory").Value, GGlobal.MDB.BaseType)
        StartDate.SQLToVB(LinkMoreInfoResult.rdoColumns("StartDate").Value)
        EndDate.SQLToVB(LinkMoreInfoResult.rdoColumns("EndDate").Value)
        ' Use and MIOrder are assigned directly into Short outputs through implicit conversion;
        ' the booleans and dates go through SQLToVB.
        Use = LinkMoreInfoResult.rdoColumns("Use").Value
        Order = LinkMoreInfoResult.rdoColumns("MIOrder").Value
        ApplyForAll.SQLToVB(LinkMoreInfoResult.rdoColumns("ApplyForAll").Value, GGlobal.MDB.BaseType)


    End Sub
#End Region

#Region "PaymentLinkMoreInfo"

    ''' <summary>
    ''' Loads the link between one payment type and one MoreInfo, with its Obligatory flag and
    ''' MIOrder. The method succeeds only when exactly one row matches; otherwise EFindLinkMoreInfo
    ''' is recorded, and the result set is closed on every path.
    ''' </summary>
    Public Function FindPaymentLinkMoreInfo(ByVal PaymentType As GPaymentType,
    ByVal MoreInfoCompanyCode As GBString,
    ByVal MoreInfoCode As GBString,
    ByRef MoreInfo As GMoreInfo,
    ByRef Obligatory As Boolean,
    ByRef MIOrder As Short) As Boolean

        Dim SQLQuery As String
        Dim rdoResult As GMDBResultSet = Nothing
        Dim RecCount As Integer
        Dim ReturnValue As Boolean

        SQLQuery = "SELECT PTMI.Obligatory, PTMI.MIOrder," & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM PaymentTypeMoreInfo AS PTMI, MoreInfo AS MI"
        SQLQuery = SQLQuery & " WHERE PaymentType_CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND PaymentType_Code" & PaymentType.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND MI.CompanyCode" & MoreInfoCompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND MI.Code" & MoreInfoCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PTMI.MoreInfo_CompanyCode=MI.CompanyCode"
        SQLQuery = SQLQuery & " AND PTMI.MoreInfo_Code=MI.Code"
        SQLQuery = SQLQuery & " ORDER BY PTMI.MIOrder"

        ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, rdoResult, RecCount)

        If ReturnValue Then
            If RecCount <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGMMoreInfo, GMMoreInfo.Error_Renamed.EFindLinkMoreInfo, EErrorLevel.ELError, "GMMoreInfo", "FindPaymentLinkMoreInfo", MoreInfoCompanyCode.Value & MoreInfoCode.Value)
                ReturnValue = False
            Else
                InitPaymentLinkMoreInfoWithResult(rdoResult, MoreInfo, Obligatory, MIOrder)
            End If
        End If

        If rdoResult IsNot Nothing Then
            rdoResult.Close()
        End If

        FindPaymentLinkMoreInfo = ReturnValue
    End Function

    ''' <summary>
    ''' Opens the walk over all MoreInfo linked to a payment type, ordered by MIOrder, and loads the
    ''' first row. The cursor stays in PaymentLinkMoreInfoResult; zero rows close it and return
    ''' False.
    ''' </summary>
    Public Function FindFirstPaymentLinkMoreInfo(ByVal PaymentType As GPaymentType,
    ByRef MoreInfo As GMoreInfo,
    ByRef Obligatory As Boolean,
    ByRef MIOrder As Short) As Boolean

        Dim SQLQuery As String
        Dim RecCount As Integer
        Dim ReturnValue As Boolean

        SQLQuery = "SELECT PTMI.Obligatory, PTMI.MIOrder," & GetMoreInfoFieldList()
        SQLQuery = SQLQuery & " FROM PaymentTypeMoreInfo AS PTMI, MoreInfo AS MI"
        SQLQuery = SQLQuery & " WHERE PaymentType_CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND PaymentType_Code" & PaymentType.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND PTMI.MoreInfo_CompanyCode=MI.CompanyCode"
        SQLQuery = SQLQuery & " AND PTMI.MoreInfo_Code=MI.Code"
        SQLQuery = SQLQuery & " ORDER BY PTMI.MIOrder"

        ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SQLQuery, PaymentLinkMoreInfoResult, RecCount)

        If RecCount = 0 Then
            If Not PaymentLinkMoreInfoResult Is Nothing Then PaymentLinkMoreInfoResult.Close()
            ReturnValue = False
        Else
            InitPaymentLinkMoreInfoWithResult(PaymentLinkMoreInfoResult, MoreInfo, Obligatory, MIOrder)
        End If

        FindFirstPaymentLinkMoreInfo = ReturnValue

    End Function

    ''' <summary>
    ''' Moves the PaymentLinkMoreInfoResult cursor; at EOF it closes it and returns False, otherwise
    ''' it loads the next row into the outputs.
    ''' </summary>
    Public Function FindNextPaymentLinkMoreInfo(
    ByRef MoreInfo As GMoreInfo,
    ByRef Obligatory As Boolean,
    ByRef MIOrder As Short) As Boolean

        Dim ReturnValue As Boolean

        ReturnValue = True
        PaymentLinkMoreInfoResult.MoveNext()

        If PaymentLinkMoreInfoResult.EOF Then
            PaymentLinkMoreInfoResult.Close()
            ReturnValue = False
        Else
            InitPaymentLinkMoreInfoWithResult(PaymentLinkMoreInfoResult, MoreInfo, Obligatory, MIOrder)
        End If

        FindNextPaymentLinkMoreInfo = ReturnValue

    End Function

    ''' <summary>
    ''' Fills MoreInfo from the joined row, then converts Obligatory through a GBBoolean with the
    ''' database BaseType before handing back a plain Boolean, and reads MIOrder directly as a
    ''' Short.
    ''' </summary>
    Private Sub InitPaymentLinkMoreInfoWithResult(ByVal Result As GMDBResultSet,
    ByRef MoreInfo As GMoreInfo,
    ByRef Obligatory As Boolean,
    ByRef MIOrder As Short)

        Dim BObligatory As New GBBoolean

        InitWithResult(Result, MoreInfo)
        BObligatory.SQLToVB(Result.rdoColumns("Obligatory").Value, GGlobal.MDB.BaseType)
        Obligatory = BObligatory.Value
        MIOrder = Result.rdoColumns("MIOrder").Value

    End Sub


#End Region
	
End Class
