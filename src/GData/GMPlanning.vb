' Reads and writes the Calendar, PeriodType and Period tables by building SQL text from the
' business objects' fields, running it through MDB and reporting success as a Boolean. The rows
' form a hierarchy: each period type belongs to a calendar (company code, type, code) and each
' period to a period type, so the cascading deletes remove periods first, then period types, then
' the calendar. Every write method takes GCommit: when True it opens and ends its own transaction,
' and when False it runs inside whatever transaction the caller holds. Two result-set fields keep
' cursors open between calls, so FindFirstPeriodType must precede FindNextPeriodType and
' FindFirstPeriod must precede FindNextPeriod. Most failures are recorded in GDI.Error, either by
' setting its Class, Method and Info or by calling Init with a code from the private enumeration.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData.GDeclaration
Imports GData.GGlobal

''' <summary>
''' Data-access manager for planning objects. Its only state is the two cursors below, so two walks
''' through period types, or two walks through periods, can't run at once on one instance: each
''' opening call closes the previous cursor.
''' </summary>
Friend Class GMPlanning
    '=========================================================
    ' Class:    GMPlanning        (Manager)
    ' Date:     18/10/99
    '---------------------------------------------------------
    ' Contains the Data Access for all Planning properties.
    '=========================================================
    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGMPlanning
    ''' <summary>
    ''' Error codes handed to GDI.Error.Init together with MyDomain, telling which lookup failed.
    ''' </summary>
    Private Enum Error_Renamed
        EFindCalendar = 0
        EFindPeriodType
        EFindPeriod
        EFindFirstPeriodType
        EFindFirstPeriod
    End Enum

    ''' <summary>
    ''' Open cursor over PeriodType rows. FindFirstPeriodType, FindPeriodTypeList and
    ''' FindBestPeriodType each close the previous one and replace it. FindNextPeriodType only
    ''' advances it, so it continues whichever of those three ran last.
    ''' </summary>
    Private MyPeriodTypeResult As GMDBResultSet
    ''' <summary>
    ''' Open cursor over the periods of one period type, ordered by StartDate; FindFirstPeriod
    ''' replaces it and FindNextPeriod advances it.
    ''' </summary>
    Private MyPeriodResult As GMDBResultSet

    '****************************************
    '*** Calendar Functions
    '****************************************
    Public Function AddNewCalendar(ByVal Calendar As GCalendar, ByVal GCommit As Boolean) As Boolean
        '---------------------------------------
        ' Add a new calendar
        '---------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean
        Dim MyDate As New GBDate

        MyBoolean = True
        ' One timestamp is taken and written to both InsertDate and UpdateDate, so a new calendar
        ' shows identical values in both columns.
        MyDate.Value = Now

        ' The column list must stay in the same order as the values appended below. CType is
        ' written as its numeric enumeration value through CStr, while the text fields go through
        ' VBtoSQL.
        MySQL = " Insert Into Calendar (CompanyCode,Code,Label,Type,PeriodType_Code,InsertDate,UpdateDate,ExternalRef)"
        MySQL &= " values (" & Calendar.CompanyCode.VBtoSQL
        MySQL &= "," & Calendar.Code.VBtoSQL
        MySQL &= "," & Calendar.Label.VBtoSQL
        MySQL &= "," & CStr(Calendar.CType)
        MySQL &= "," & Calendar.PeriodType_Code.VBtoSQL
        MySQL &= "," & MyDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQL &= "," & MyDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQL &= "," & Calendar.ExternalRef.VBtoSQL
        MySQL &= ")"

        ' With GCommit True, a failure to open the transaction leaves MyBoolean False, which skips
        ' both inserts and goes straight to EndTransaction and error reporting.
        If GCommit Then MyBoolean = MDB.BeginTransaction()

        If MyBoolean Then
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        'Activity and Sale have a special period type
        If MyBoolean And (Calendar.CType = ECalendarType.ECATActivity Or Calendar.CType = ECalendarType.ECATSale) Then
            ' Activity and Sale calendars also get one period type whose code and label are both
            ' GDI.ReservedPeriodType, inserted inside the same transaction as the calendar row
            ' when GCommit is True.
            MySQL = " Insert Into PeriodType (CompanyCode,Calendar_Code,Calendar_Type,Code,Label)"
            MySQL &= " values (" & Calendar.CompanyCode.VBtoSQL
            MySQL &= "," & Calendar.Code.VBtoSQL
            MySQL &= "," & CStr(Calendar.CType)
            MySQL &= "," & GDI.ReservedPeriodType.VBtoSQL
            MySQL &= "," & GDI.ReservedPeriodType.VBtoSQL
            MySQL &= ")"
            ' This overwrites MyBoolean, so the method's result reflects the second insert as well
            ' as the first.
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        ' EndTransaction receives the combined outcome of both inserts; with GCommit False, the
        ' caller's own transaction handling decides the outcome.
        If GCommit Then MDB.EndTransaction(MyBoolean)
        ' No error code is set here, unlike the Find methods that call Init; only the location and
        ' the calendar key values are recorded.
        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "AddNewCalendar"
            GDI.Error.Info = Calendar.CompanyCode.Value + " " + Calendar.Code.Value + " " + CStr(Calendar.CType)
        End If
        AddNewCalendar = MyBoolean
    End Function

    Public Function UpdateCalendar(ByVal Calendar As GCalendar, ByVal GCommit As Boolean) As Boolean
        '---------------------------------------
        ' Update Calendar
        '---------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean
        Dim MyDate As New GBDate

        MyBoolean = True
        MyDate.Value = Now
        ' UpdateDate is refreshed with the current time while InsertDate is left alone.
        ' CompanyCode, Type and Code form the WHERE clause, so they can't be changed through this
        ' method.
        MySQL = " UPDATE Calendar SET"
        MySQL &= " Label = " & Calendar.Label.VBtoSQL
        MySQL &= ", PeriodType_Code = " & Calendar.PeriodType_Code.VBtoSQL
        MySQL &= ", UpdateDate = " & MyDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQL &= ",ExternalRef=" & Calendar.ExternalRef.VBtoSQL
        ' VBtoSQLEgal is appended straight after the column name, so its text has to supply both
        ' the comparison and the literal. The numeric Type column uses an explicit "=" instead.
        MySQL &= " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal
        MySQL &= " AND Type=" & CStr(Calendar.CType)
        MySQL &= " AND Code" & Calendar.Code.VBtoSQLEgal

        If GCommit Then MyBoolean = MDB.BeginTransaction()

        If MyBoolean Then
            ' No affected-row count is checked, so True only means ExecuteQuery reported success.
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(MyBoolean)
        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "UpdateCalendar"
            GDI.Error.Info = Calendar.CompanyCode.Value + " " + Calendar.Code.Value + " " + CStr(Calendar.CType)
        End If
        UpdateCalendar = MyBoolean
    End Function

    ''' <summary>
    ''' Removes a calendar with everything under it in three statements, children first: periods,
    ''' then period types, then the calendar row. Each step runs only while MyBoolean is still True,
    ''' so a failure stops the chain. With GCommit True, all three statements share one transaction.
    ''' </summary>
    Public Function DeleteCalendar(ByVal Calendar As GCalendar, ByVal GCommit As Boolean) As Boolean
        '---------------------------------------
        ' Delete Calendar
        '---------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean

        ' True by default so that, without GCommit, the first delete runs directly inside the
        ' caller's transaction.
        MyBoolean = True
        If GCommit Then MyBoolean = MDB.BeginTransaction()

        If MyBoolean Then
            'delete attached periods
            MySQL = " DELETE FROM Period "
            ' Periods are matched on the calendar's three-part key, which covers every period type
            ' of the calendar in one statement.
            MySQL &= " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal
            MySQL &= " AND Calendar_Type=" & CStr(Calendar.CType)
            MySQL &= " AND Calendar_Code" & Calendar.Code.VBtoSQLEgal
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If MyBoolean Then
            'delete attached period types
            MySQL = " DELETE FROM PeriodType "
            MySQL &= " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal
            MySQL &= " AND Calendar_Type=" & CStr(Calendar.CType)
            MySQL &= " AND Calendar_Code" & Calendar.Code.VBtoSQLEgal
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If MyBoolean Then
            'delete calendar
            MySQL = " DELETE FROM Calendar "
            ' The calendar row is deleted last, after the Period and PeriodType rows carrying its
            ' key have gone.
            MySQL &= " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal
            MySQL &= " AND Type=" & CStr(Calendar.CType)
            MySQL &= " AND Code" & Calendar.Code.VBtoSQLEgal
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(MyBoolean)
        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "DeleteCalendar"
            GDI.Error.Info = Calendar.CompanyCode.Value + " " + Calendar.Code.Value + " " + CStr(Calendar.CType)
        End If
        DeleteCalendar = MyBoolean
    End Function


    ''' <summary>
    ''' Clears a calendar's structure but keeps the calendar row. It follows the same sequence as
    ''' DeleteCalendar minus the final statement, so it also removes a reserved period type added by
    ''' AddNewCalendar.
    ''' </summary>
    Public Function DeleteAllPeriodTypes(ByVal Calendar As GCalendar, ByVal GCommit As Boolean) As Boolean
        '----------------------------------------------------
        'Delete all period types attached to a calendar
        '----------------------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean

        MyBoolean = True
        If GCommit Then MyBoolean = MDB.BeginTransaction()

        If MyBoolean Then
            'delete attached periods
            MySQL = " DELETE FROM Period "
            MySQL &= " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal
            MySQL &= " AND Calendar_Type=" & CStr(Calendar.CType)
            MySQL &= " AND Calendar_Code" & Calendar.Code.VBtoSQLEgal
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        ' Runs only if deleting the periods succeeded, so period types are never removed while the
        ' first step has failed.
        If MyBoolean Then
            'delete all attached period types
            MySQL = " DELETE FROM PeriodType "
            MySQL &= " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal
            MySQL &= " AND Calendar_Type=" & CStr(Calendar.CType)
            MySQL &= " AND Calendar_Code" & Calendar.Code.VBtoSQLEgal
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(MyBoolean)
        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "DeleteAllPeriodTypes"
            GDI.Error.Info = Calendar.CompanyCode.Value + " " + Calendar.Code.Value + " " + CStr(Calendar.CType)
        End If
        DeleteAllPeriodTypes = MyBoolean
    End Function

    ''' <summary>
    ''' Returns Nothing when the query fails and an empty collection when it succeeds with no rows,
    ''' so callers must test for Nothing before iterating.
    ''' </summary>
    Public Function FindAllCalendar(ByVal CalType As ECalendarType) As GGenericCollection(Of GCalendar)
        '---------------------------------------------------------
        ' Read all calendars of a type
        '---------------------------------------------------------
        Dim MySQL As String
        ' Starts as Nothing so that the final Close is skipped when ExecuteQueryWithResult never
        ' set a result set.
        Dim MyResult As GMDBResultSet = Nothing
        Dim Count As Integer
        Dim MyCalendar As GCalendar
        Dim MyList As GGenericCollection(Of GCalendar) = Nothing

        MySQL = " SELECT CompanyCode,Code,Label,Type,PeriodType_Code,InsertDate,UpdateDate,ExternalRef"
        MySQL &= " FROM Calendar "
        MySQL &= " WHERE Type=" & CStr(CalType)

        ' Count is filled but not used here; the loop is driven by EOF instead.
        If MDB.ExecuteQueryWithResult(MySQL, MyResult, Count) Then
            MyList = New GGenericCollection(Of GCalendar)
            While Not MyResult.EOF
                ' A new GCalendar is created for each row because InitCalendar writes into the
                ' object it is given; reusing one object would leave every entry holding the last
                ' row.
                MyCalendar = New GCalendar
                InitCalendar(MyResult, MyCalendar)
                ' Entries are keyed by company code and calendar Code.
                MyList.Add(MyCalendar, GBasic.GGBasic.FormatId(MyCalendar.CompanyCode, MyCalendar.Code))
                MyResult.MoveNext()
            End While
        End If

        ' Closed on both the success path and the failure path.
        If MyResult IsNot Nothing Then MyResult.Close()
        FindAllCalendar = MyList
    End Function

    ''' <summary>
    ''' Looks up one calendar by company code, type and code and fills the caller's object. Success
    ''' needs exactly one row: zero or several rows record EFindCalendar through GDI.Error.Init and
    ''' return False, leaving Calendar as it was. A failed query also returns False, but without
    ''' that Init call.
    ''' </summary>
    Public Function FindCalendar(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal CType_Renamed As ECalendarType, ByRef Calendar As GCalendar) As Boolean
        '-------------------------------------
        ' Read Calendar
        '-------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean
        Dim Count As Integer
        Dim MyResultSet As GMDBResultSet = Nothing

        MyBoolean = True

        MySQL = " SELECT CompanyCode,Code,Label,Type,PeriodType_Code,InsertDate,UpdateDate,ExternalRef"
        MySQL &= " FROM Calendar "
        MySQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        MySQL &= " AND Type=" & CStr(CType_Renamed)
        MySQL &= " AND Code" & Code.VBtoSQLEgal
        MyBoolean = MDB.ExecuteQueryWithResult(MySQL, MyResultSet, Count)

        If MyBoolean Then
            If Count <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCalendar, GBasic.GDeclaration.EErrorLevel.ELError, "GMPlanning", "FindCalendar", CompanyCode.Value + " " + Code.Value + " " + CStr(CType_Renamed))
                MyBoolean = False
            Else
                ' The caller must pass an existing GCalendar, because InitCalendar writes to its
                ' members rather than creating a new one.
                InitCalendar(MyResultSet, Calendar)
            End If
        End If

        If MyResultSet IsNot Nothing Then MyResultSet.Close()
        FindCalendar = MyBoolean
    End Function

    ''' <summary>
    ''' Same pattern as FindAllCalendar, but filtered on ExternalRef across every type and company,
    ''' so several calendars can share one ExternalRef. Entries are added without a key.
    ''' </summary>
    Public Function FindCalendarByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GCalendar)
        '---------------------------------------------------------
        ' Read all calendars by ExternalRef
        '---------------------------------------------------------
        Dim MySQL As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim Count As Integer
        Dim MyList As GGenericCollection(Of GCalendar) = Nothing

        MySQL = " SELECT CompanyCode,Code,Label,Type,PeriodType_Code,InsertDate,UpdateDate,ExternalRef"
        MySQL &= " FROM Calendar "
        MySQL &= " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        If MDB.ExecuteQueryWithResult(MySQL, MyResult, Count) Then
            MyList = New GGenericCollection(Of GCalendar)
            While Not MyResult.EOF
                ' Declared inside the loop so that each row gets its own object.
                Dim MyCalendar = New GCalendar
                InitCalendar(MyResult, MyCalendar)
                MyList.Add(MyCalendar)
                MyResult.MoveNext()
            End While
        End If

        If MyResult IsNot Nothing Then MyResult.Close()
        FindCalendarByExternalRef = MyList
    End Function

    ''' <summary>
    ''' Copies one result row into an existing GCalendar by column name, so any query using it must
    ''' select all eight columns read here. The Type column is converted directly to ECalendarType.
    ''' </summary>
    Private Sub InitCalendar(ByVal Myresult As GMDBResultSet, ByRef Calendar As GCalendar)
        Calendar.CompanyCode.SQLToVB(Myresult.rdoColumns("CompanyCode").Value)
        Calendar.Code.SQLToVB(Myresult.rdoColumns("Code").Value)
        Calendar.Label.SQLToVB(Myresult.rdoColumns("Label").Value)
        Calendar.PeriodType_Code.SQLToVB(Myresult.rdoColumns("PeriodType_Code").Value)
        Calendar.CType = CType(Myresult.rdoColumns("Type").Value, ECalendarType)
        Calendar.InsertDate.SQLToVB(Myresult.rdoColumns("InsertDate").Value)
        Calendar.UpdateDate.SQLToVB(Myresult.rdoColumns("UpdateDate").Value)
        Calendar.ExternalRef.SQLToVB(Myresult.rdoColumns("ExternalRef").Value)
    End Sub

    ''' <summary>
    ''' Copies the structure of CopyCalendar into Calendar. Period types are copied first, and only
    ''' when the destination is a Price, DayCode or Show calendar; then every period is copied,
    ''' rewritten with the destination's company, code and type. Nothing the destination already
    ''' holds is deleted. Periods go through GPeriod.AddNew(False) rather than AddNewPeriod.
    ''' </summary>
    Public Function CopyPeriods(ByVal Calendar As GCalendar, ByVal CopyCalendar As GCalendar, ByVal GCommit As Boolean) As Boolean
        '---------------------------------------------------
        ' Copy the periods and period types
        ' the source data is given by CopyCalendar
        ' the destination data is given by Calendar
        '---------------------------------------------------
        Dim MySQL, MyInsertSQL As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim Count As Integer
        Dim MyBoolean As Boolean
        Dim I As Short

        MyBoolean = True

        If GCommit Then MyBoolean = MDB.BeginTransaction()
        'Price and Control calendars have a related PriceType
        'price value for Control Calendar is 0 (there's no value)
        If Calendar.CType = ECalendarType.ECATPrice Or Calendar.CType = ECalendarType.ECATDayCode Or Calendar.CType = ECalendarType.ECATShow Then
            MySQL = " SELECT CompanyCode,Calendar_Code,Calendar_Type,Code,Label"
            MySQL &= " FROM PeriodType "
            MySQL &= " WHERE CompanyCode" & CopyCalendar.CompanyCode.VBtoSQLEgal
            MySQL &= " AND Calendar_Type=" & CStr(CopyCalendar.CType)
            MySQL &= " AND Calendar_Code" & CopyCalendar.Code.VBtoSQLEgal

            ' Skipped when opening the transaction has already failed.
            If MyBoolean Then MyBoolean = MDB.ExecuteQueryWithResult(MySQL, MyResult, Count)
            If MyBoolean Then
                ' Walks Count rows by index with MoveNext. When Count is 0, the range 0 To -1 runs
                ' no iterations.
                For I = 0 To Count - 1
                    MyInsertSQL = " Insert Into PeriodType (CompanyCode,Calendar_Code,Calendar_Type,Code,Label)"
                    MyInsertSQL &= " values (" & Calendar.CompanyCode.VBtoSQL
                    MyInsertSQL &= "," & Calendar.Code.VBtoSQL
                    MyInsertSQL &= "," & CStr(Calendar.CType)
                    ' Code and Label are taken raw from the source row, trimmed, and have each
                    ' single quote doubled before being wrapped in quotes, so a label such as
                    ' Day's end becomes the literal 'Day''s end'. ExternalRef is not copied.
                    MyInsertSQL &= ",'" & Replace(Trim(MyResult.rdoColumns("Code").Value), "'", "''") & "'"
                    MyInsertSQL &= ",'" & Replace(Trim(MyResult.rdoColumns("Label").Value), "'", "''") & "'"
                    MyInsertSQL &= ")"
                    MyBoolean = MDB.ExecuteQuery(MyInsertSQL)

                    ' The first failed insert stops the loop and leaves MyResult open; the final
                    ' check closes it.
                    If MyBoolean = False Then
                        Exit For
                    End If
                    MyResult.MoveNext()
                Next

                If MyBoolean Then
                    ' Closed here only on success, so that the period query below can reuse the
                    ' same MyResult variable.
                    MyResult.Close()
                End If
            End If
        End If

        ' Runs whether or not period types were copied, as long as nothing has failed so far.
        If MyBoolean Then
            MySQL = " SELECT CompanyCode,InternalRef,Startdate,EndDate,Calendar_Code,"
            MySQL &= "Calendar_Type,PeriodType_Code"
            MySQL &= " FROM Period "
            MySQL &= " WHERE CompanyCode" & CopyCalendar.CompanyCode.VBtoSQLEgal
            MySQL &= " AND Calendar_Type=" & CStr(CopyCalendar.CType)
            MySQL &= " AND Calendar_Code" & CopyCalendar.Code.VBtoSQLEgal

            If MyBoolean Then MyBoolean = MDB.ExecuteQueryWithResult(MySQL, MyResult, Count)
            If MyBoolean Then
                For I = 0 To Count - 1
                    ' Each copy is built from the destination key plus the source row's type code
                    ' and dates; the source's InternalRef is not carried over.
                    Dim MyPeriod = New GPeriod
                    MyPeriod.Calendar_Code.Value = Calendar.Code.Value
                    MyPeriod.CompanyCode.Value = Calendar.CompanyCode.Value
                    MyPeriod.Calendar_Type = Calendar.CType
                    MyPeriod.PeriodType_Code.SQLToVB(MyResult.rdoColumns("PeriodType_Code").Value)
                    MyPeriod.StartDate.SQLToVB(MyResult.rdoColumns("StartDate").Value)
                    MyPeriod.EndDate.SQLToVB(MyResult.rdoColumns("EndDate").Value)
                    MyBoolean = MyPeriod.AddNew(False)
                    If MyBoolean = False Then
                        Exit For
                    End If
                    MyResult.MoveNext()
                Next
            End If
        End If

        ' One EndTransaction covers every inserted period type and period, so with GCommit True
        ' the outcome of the whole copy is decided in this single call.
        If GCommit Then MDB.EndTransaction(MyBoolean)
        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "CopyPeriods"
            GDI.Error.Info = Calendar.CompanyCode.Value + " " + Calendar.Code.Value + " " + CStr(Calendar.CType)
        End If
        If MyResult IsNot Nothing Then MyResult.Close()
        CopyPeriods = MyBoolean
    End Function


    '****************************************
    '*** PeriodType Functions
    '****************************************
    Public Function AddNewPeriodType(ByVal PeriodType As GPeriodType, ByVal GCommit As Boolean) As Boolean
        '------------------------------------------------------
        'Add a new PeriodType
        '------------------------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean

        ' Inserts one period type with all six columns, including ExternalRef, which the
        ' reserved-type insert in AddNewCalendar and the copies in CopyPeriods leave out. On
        ' failure, Info holds only the type code.
        MyBoolean = True
        MySQL = " Insert Into PeriodType (CompanyCode,Calendar_Code,Calendar_Type,Code,Label,ExternalRef)"
        MySQL &= " values (" & PeriodType.CompanyCode.VBtoSQL
        MySQL &= "," & PeriodType.Calendar_Code.VBtoSQL
        MySQL &= "," & CStr(PeriodType.Calendar_Type)
        MySQL &= "," & PeriodType.Code.VBtoSQL
        MySQL &= "," & PeriodType.Label.VBtoSQL
        MySQL &= "," & PeriodType.ExternalRef.VBtoSQL
        MySQL &= ")"

        If GCommit Then MyBoolean = MDB.BeginTransaction()

        If MyBoolean Then
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(MyBoolean)
        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "AddNewPeriodType"
            GDI.Error.Info = PeriodType.Code.Value
        End If
        AddNewPeriodType = MyBoolean
    End Function

    ''' <summary>
    ''' Only Label and ExternalRef change. The four key columns (company, calendar type, calendar
    ''' code, type code) select the row, so a type code can't be changed here.
    ''' </summary>
    Public Function UpdatePeriodType(ByVal PeriodType As GPeriodType, ByVal GCommit As Boolean) As Boolean
        '------------------------------------------------
        'Update a PeriodType
        '------------------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean

        MyBoolean = True
        MySQL = " UPDATE PeriodType SET "
        MySQL &= " Label = " & PeriodType.Label.VBtoSQL
        MySQL &= ",ExternalRef= " & PeriodType.ExternalRef.VBtoSQL
        MySQL &= " WHERE CompanyCode" & PeriodType.CompanyCode.VBtoSQLEgal
        MySQL &= " AND Calendar_Type=" & CStr(PeriodType.Calendar_Type)
        MySQL &= " AND Calendar_Code" & PeriodType.Calendar_Code.VBtoSQLEgal
        MySQL &= " AND Code" & PeriodType.Code.VBtoSQLEgal

        If GCommit Then MyBoolean = MDB.BeginTransaction()

        If MyBoolean Then
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If
        If GCommit Then MDB.EndTransaction(MyBoolean)

        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "UpdatePeriodType"
            GDI.Error.Info = PeriodType.CompanyCode.Value + PeriodType.Calendar_Code.Value + " " + CStr(PeriodType.Calendar_Type) + " " + PeriodType.Code.Value
        End If
        UpdatePeriodType = MyBoolean
    End Function

    ''' <summary>
    ''' Deletes the type's periods first, matched on the full calendar key plus PeriodType_Code,
    ''' then the type row itself. The second statement runs only if the first succeeded.
    ''' </summary>
    Public Function DeletePeriodType(ByVal PeriodType As GPeriodType, ByVal GCommit As Boolean) As Boolean
        '-----------------------------------------------
        'Delete a Period Type
        '-----------------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean

        MyBoolean = True
        If GCommit Then MyBoolean = MDB.BeginTransaction()

        If MyBoolean Then
            'delete attached periods
            MySQL = " DELETE FROM Period "
            MySQL &= " WHERE CompanyCode" & PeriodType.CompanyCode.VBtoSQLEgal
            MySQL &= " AND Calendar_Type=" & CStr(PeriodType.Calendar_Type)
            MySQL &= " AND Calendar_Code" & PeriodType.Calendar_Code.VBtoSQLEgal
            MySQL &= " AND PeriodType_Code" & PeriodType.Code.VBtoSQLEgal
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If MyBoolean Then
            'delete Period type
            MySQL = " DELETE FROM PeriodType "
            MySQL &= " WHERE CompanyCode" & PeriodType.CompanyCode.VBtoSQLEgal
            MySQL &= " AND Calendar_Type=" & CStr(PeriodType.Calendar_Type)
            MySQL &= " AND Calendar_Code" & PeriodType.Calendar_Code.VBtoSQLEgal
            MySQL &= " AND Code" & PeriodType.Code.VBtoSQLEgal
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(MyBoolean)
        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "DeletePeriodType"
            GDI.Error.Info = PeriodType.CompanyCode.Value + PeriodType.Calendar_Code.Value + " " + CStr(PeriodType.Calendar_Type) + " " + PeriodType.Code.Value
        End If
        DeletePeriodType = MyBoolean
    End Function

    ''' <summary>
    ''' Runs the same first statement as DeletePeriodType but keeps the type row, so the type
    ''' remains in place with no periods.
    ''' </summary>
    Public Function DeleteAllPeriod(ByVal PeriodType As GPeriodType, ByVal GCommit As Boolean) As Boolean
        '-----------------------------------------------
        'Delete all period attached to a Period Type
        '-----------------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean

        MyBoolean = True
        If GCommit Then MyBoolean = MDB.BeginTransaction()

        If MyBoolean Then
            'delete attached periods
            MySQL = " DELETE FROM Period "
            MySQL &= " WHERE CompanyCode" & PeriodType.CompanyCode.VBtoSQLEgal
            MySQL &= " AND Calendar_Type=" & CStr(PeriodType.Calendar_Type)
            MySQL &= " AND Calendar_Code" & PeriodType.Calendar_Code.VBtoSQLEgal
            MySQL &= " AND PeriodType_Code" & PeriodType.Code.VBtoSQLEgal
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(MyBoolean)
        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "DeleteAllPeriod"
            GDI.Error.Info = PeriodType.CompanyCode.Value + " " + PeriodType.Calendar_Code.Value + " " + CStr(PeriodType.Calendar_Type) + " " + PeriodType.Code.Value
        End If
        DeleteAllPeriod = MyBoolean
    End Function

    ''' <summary>
    ''' Fetches one period type by its four-part key. Like FindCalendar, it requires exactly one
    ''' row, records EFindPeriodType otherwise, and fills the caller's existing object only on
    ''' success.
    ''' </summary>
    Public Function FindPeriodType(ByVal CompanyCode As GBString, ByVal Calendar_Code As GBString, ByVal Calendar_Type As ECalendarType, ByVal Code As GBString, ByRef PeriodType As GPeriodType) As Boolean
        '----------------------------------------------
        'Read a PeriodType from the table
        '----------------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean
        Dim Count As Integer
        Dim MyResultSet As GMDBResultSet = Nothing

        MyBoolean = True
        MySQL = " SELECT CompanyCode,Calendar_Code,Calendar_Type,Code,Label,ExternalRef"
        MySQL &= " FROM PeriodType "
        MySQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        MySQL &= " AND Calendar_Type=" & CStr(Calendar_Type)
        MySQL &= " AND Calendar_Code" & Calendar_Code.VBtoSQLEgal
        MySQL &= " AND Code" & Code.VBtoSQLEgal
        MyBoolean = MDB.ExecuteQueryWithResult(MySQL, MyResultSet, Count)

        If MyBoolean Then
            If Count <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindPeriodType, GBasic.GDeclaration.EErrorLevel.ELError, "GMPlanning", "FindPeriodType", CompanyCode.Value + " " + Calendar_Code.Value + CStr(Calendar_Type) + " " + Code.Value)
                MyBoolean = False
            Else
                InitPeriodType(MyResultSet, PeriodType)
            End If
        End If

        If MyResultSet IsNot Nothing Then MyResultSet.Close()
        FindPeriodType = MyBoolean
    End Function

    ''' <summary>
    ''' Returns Nothing on query failure. Otherwise it returns a collection, possibly empty, of
    ''' every period type with that ExternalRef across all companies and calendars.
    ''' </summary>
    Public Function FindPeriodTypeByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GPeriodType)
        '---------------------------------------------------------
        ' Read all PeriodTypes by ExternalRef
        '---------------------------------------------------------
        Dim MySQL As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim Count As Integer
        Dim MyList As GGenericCollection(Of GPeriodType) = Nothing

        MySQL = " SELECT CompanyCode,Calendar_Code,Calendar_Type,Code,Label,ExternalRef"
        MySQL &= " FROM PeriodType "
        MySQL &= " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        If MDB.ExecuteQueryWithResult(MySQL, MyResult, Count) Then
            MyList = New GGenericCollection(Of GPeriodType)
            While Not MyResult.EOF
                Dim MyPeriodType = New GPeriodType
                InitPeriodType(MyResult, MyPeriodType)
                MyList.Add(MyPeriodType)
                MyResult.MoveNext()
            End While
        End If

        If MyResult IsNot Nothing Then MyResult.Close()
        FindPeriodTypeByExternalRef = MyList
    End Function

    '****************************************
    '*** Period Functions
    '****************************************
    Public Function AddNewPeriod(ByVal Period As GPeriod, ByVal GCommit As Boolean) As Boolean
        '------------------------------------------------------
        'Add a new Period
        '------------------------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean

        ' InternalRef is supplied by the caller and written with CStr; this method does not
        ' generate it. Start and end dates are written with DateTimeVBtoSQL, so their time of day
        ' is kept.
        MyBoolean = True
        MySQL = " Insert Into Period (CompanyCode,InternalRef,StartDate,EndDate,Calendar_Code,Calendar_Type,PeriodType_Code)"
        MySQL &= " values (" & Period.CompanyCode.VBtoSQL
        MySQL &= "," & CStr(Period.InternalRef)
        MySQL &= "," & Period.StartDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQL &= "," & Period.EndDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQL &= "," & Period.Calendar_Code.VBtoSQL
        MySQL &= "," & CStr(Period.Calendar_Type)
        MySQL &= "," & Period.PeriodType_Code.VBtoSQL
        MySQL &= ")"

        If GCommit Then MyBoolean = MDB.BeginTransaction()

        If MyBoolean Then
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(MyBoolean)
        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "AddNewPeriod"
            GDI.Error.Info = Period.CompanyCode.Value + " " + Period.Calendar_Code.Value + " " + CStr(Period.Calendar_Type) + " " + Period.PeriodType_Code.Value
        End If
        AddNewPeriod = MyBoolean
    End Function

    ''' <summary>
    ''' A period is located by CompanyCode and InternalRef alone. Its type code and both dates are
    ''' rewritten, while the calendar columns stay as stored, so Period.Calendar_Code and
    ''' Calendar_Type only feed the error text here.
    ''' </summary>
    Public Function UpdatePeriod(ByVal Period As GPeriod, ByVal GCommit As Boolean) As Boolean
        '------------------------------------------------
        'Update a Period
        '------------------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean

        MyBoolean = True
        MySQL = " UPDATE Period SET "
        MySQL &= " PeriodType_Code = " & Period.PeriodType_Code.VBtoSQL
        MySQL &= ", StartDate = " & Period.StartDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQL &= ", EndDate = " & Period.EndDate.DateTimeVBtoSQL(MDB.BaseType)
        MySQL &= " WHERE CompanyCode" & Period.CompanyCode.VBtoSQLEgal
        MySQL &= " AND InternalRef=" & CStr(Period.InternalRef)
        ' The SQL is built before the transaction opens, so a failed BeginTransaction simply skips
        ' execution.
        If GCommit Then MyBoolean = MDB.BeginTransaction()

        If MyBoolean Then
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(MyBoolean)
        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "UpdatePeriod"
            GDI.Error.Info = Period.CompanyCode.Value + " " + Period.Calendar_Code.Value + " " + CStr(Period.Calendar_Type) + " " + Period.PeriodType_Code.Value
        End If
        UpdatePeriod = MyBoolean
    End Function

    ''' <summary>
    ''' Removes one period by CompanyCode and InternalRef; its period type and calendar are
    ''' untouched.
    ''' </summary>
    Public Function DeletePeriod(ByVal Period As GPeriod, ByVal GCommit As Boolean) As Boolean
        '-----------------------------------------------
        'Delete a Period 
        '-----------------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean

        MyBoolean = True

        MySQL = " DELETE FROM Period "
        MySQL &= " WHERE CompanyCode" & Period.CompanyCode.VBtoSQLEgal
        MySQL &= " AND InternalRef=" & CStr(Period.InternalRef)
        If GCommit Then MyBoolean = MDB.BeginTransaction()

        If MyBoolean Then
            MyBoolean = MDB.ExecuteQuery(MySQL)
        End If

        If GCommit Then MDB.EndTransaction(MyBoolean)
        If Not MyBoolean Then
            GDI.Error.Class = "GMPlanning"
            GDI.Error.Method = "DeletePeriod"
            GDI.Error.Info = Period.CompanyCode.Value + " " + Period.Calendar_Code.Value + " " + CStr(Period.Calendar_Type) + " " + Period.PeriodType_Code.Value
        End If
        DeletePeriod = MyBoolean
    End Function

    ''' <summary>
    ''' Starts a walk over every period type of one calendar. The result set stays open in
    ''' MyPeriodTypeResult for FindNextPeriodType. No ORDER BY is given, so the rows come in
    ''' whatever order the database returns.
    ''' </summary>
    Public Function FindFirstPeriodType(ByVal CompanyCode As GBString, ByVal Calendar_Type As ECalendarType, ByVal Calendar_Code As GBString,
                                        ByRef PeriodType As GPeriodType) As Boolean
        '18-926   (Look through all the periodtypes of one calendar)
        '--------------------------------------------------
        ' Search the first period type object of a Calendar
        '--------------------------------------------------
        Dim hsql As String
        Dim Found As Boolean
        Dim MyCount As Integer

        hsql = "SELECT CompanyCode, Calendar_Type, Calendar_Code, Code, Label,ExternalRef"
        hsql = hsql & " FROM PeriodType"
        hsql = hsql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        hsql = hsql & " AND Calendar_Type=" & CStr(Calendar_Type)
        hsql = hsql & " AND Calendar_Code" & Calendar_Code.VBtoSQLEgal

        ' Closing the previous cursor ends any walk still in progress, whether it was begun here,
        ' in FindPeriodTypeList or in FindBestPeriodType.
        If MyPeriodTypeResult IsNot Nothing Then MyPeriodTypeResult.Close()
        Found = MDB.ExecuteQueryWithResult(hsql, MyPeriodTypeResult, MyCount)
        ' A successful query with zero rows counts as not found and records EFindFirstPeriodType;
        ' the empty cursor stays in the field.
        Found = Found And (MyCount > 0)

        If Found Then
            InitPeriodType(MyPeriodTypeResult, PeriodType)
        Else
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindFirstPeriodType, GBasic.GDeclaration.EErrorLevel.ELError, "GMPlanning", "FindFirstPeriodType", CompanyCode.Value + " " + Calendar_Code.Value)
            Found = False
        End If
        FindFirstPeriodType = Found
    End Function

    ''' <summary>
    ''' Advances the cursor left by the last FindFirstPeriodType, FindPeriodTypeList or
    ''' FindBestPeriodType and fills PeriodType from the new row. Once the end is reached it returns
    ''' False and leaves PeriodType unchanged. MyPeriodTypeResult must already be set, so one of
    ''' those calls has to come first.
    ''' </summary>
    Public Function FindNextPeriodType(ByRef PeriodType As GPeriodType) As Boolean
        '----------------------------------------
        ' Find the next PeriodType
        '----------------------------------------
        If Not MyPeriodTypeResult.EOF Then
            ' The opening call has already returned the current row, so the cursor moves before
            ' reading; the first call here therefore yields the second row.
            MyPeriodTypeResult.MoveNext()
            If Not MyPeriodTypeResult.EOF Then
                InitPeriodType(MyPeriodTypeResult, PeriodType)
                FindNextPeriodType = True
            Else
                FindNextPeriodType = False
            End If
        Else
            FindNextPeriodType = False
        End If
    End Function

    ''' <summary>
    ''' Lists the period types of a Show calendar that have at least one period starting within
    ''' startDate..endDate inclusive, ordered by type code. The join returns one row per matching
    ''' period, and each row becomes its own list entry.
    ''' </summary>
    Public Function FindPeriodTypeList(ByVal companyCode As GBString, ByVal calendar_Code As GBString, ByVal startDate As GBDate, ByVal endDate As GBDate, ByRef PeriodTypeList As List(Of GPeriodType)) As Boolean
        'find all periodtype with period related which daterange(min <= period.startDate <= max)
        Dim hSQL As String
        Dim Founded As Boolean = False
        Dim MyCount As Integer

        hSQL = " SELECT PT.Code, PT.CompanyCode, PT.Label, PT.Calendar_Code, PT.Calendar_Type, PT.ExternalRef"
        hSQL &= " FROM PeriodType AS PT, Period AS P"
        hSQL &= " WHERE PT.CompanyCode" & companyCode.VBtoSQLEgal
        ' The calendar type is fixed to Show rather than taken from a parameter; only the company
        ' and calendar code come from the caller.
        hSQL &= " AND PT.Calendar_Type=" & CStr(ECalendarType.ECATShow)
        hSQL &= " AND PT.Calendar_Code" & calendar_Code.VBtoSQLEgal
        hSQL &= " AND P.CompanyCode = PT.CompanyCode"
        hSQL &= " AND P.Calendar_Type = PT.Calendar_Type"
        hSQL &= " AND P.Calendar_Code = PT.Calendar_Code"
        hSQL &= " AND P.PeriodType_Code = PT.Code"
        ' Both bounds test StartDate only, formatted with the base type from
        ' UpgradeSupport.GDGlobal_definst.GD rather than MDB.BaseType. A period that began before
        ' startDate is excluded even if it is still running.
        hSQL &= " AND P.StartDate>=" & startDate.DateTimeVBtoSQL(UpgradeSupport.GDGlobal_definst.GD.BaseType)
        hSQL &= " AND P.StartDate<=" & endDate.DateTimeVBtoSQL(UpgradeSupport.GDGlobal_definst.GD.BaseType)
        hSQL &= " ORDER BY PT.Code"

        ' Replaces the shared cursor, so a walk started by FindFirstPeriodType can't be continued
        ' after this call.
        If MyPeriodTypeResult IsNot Nothing Then MyPeriodTypeResult.Close()
        Founded = MDB.ExecuteQueryWithResult(hSQL, MyPeriodTypeResult, MyCount)

        ' The list is cleared even when the query fails, and it must already exist because Clear
        ' is called on it.
        PeriodTypeList.Clear()
        ' When MyCount is 0 the list stays empty. The return value is the query's success, not
        ' whether anything was found.
        If MyCount <> 0 Then
            Dim MyPeriodType = New GPeriodType
            While Not MyPeriodTypeResult.EOF
                InitPeriodType(MyPeriodTypeResult, MyPeriodType)
                PeriodTypeList.Add(MyPeriodType)
                ' A fresh object is created after each Add, so each list entry is a separate
                ' GPeriodType rather than one object overwritten by every row.
                MyPeriodType = New GPeriodType
                MyPeriodTypeResult.MoveNext()
            End While
        End If
        Return Founded
    End Function

    ''' <summary>
    ''' Picks one period type of a Show calendar from the periods starting within
    ''' startDate..endDate, ordered by start time. If startDate is today, it takes the first period
    ''' whose start IsSupOrEgalTo the current moment. If startDate IsSupTo now, it takes the
    ''' earliest period in range. For any other startDate it returns False. With periods starting at
    ''' 10:00 and 18:00 today and the time now 14:00, the 10:00 row is skipped and the type of the
    ''' 18:00 row is returned.
    ''' </summary>
    Public Function FindBestPeriodType(ByVal companyCode As GBString, ByVal calendar_Code As GBString, ByVal startDate As GBDate, ByVal endDate As GBDate, ByRef PeriodType As GPeriodType) As Boolean
        Dim hSQL As String
        Dim Founded As Boolean = False
        Dim MyCount As Integer

        hSQL = " SELECT PT.Code, PT.CompanyCode, PT.Label, PT.Calendar_Code, PT.Calendar_Type, P.StartDate, PT.ExternalRef"
        hSQL &= " FROM PeriodType AS PT, Period AS P"
        hSQL &= " WHERE PT.CompanyCode" & companyCode.VBtoSQLEgal
        hSQL &= " AND PT.Calendar_Type=" & CStr(ECalendarType.ECATShow)
        hSQL &= " AND PT.Calendar_Code" & calendar_Code.VBtoSQLEgal
        hSQL &= " AND P.CompanyCode = PT.CompanyCode"
        hSQL &= " AND P.Calendar_Type = PT.Calendar_Type"
        hSQL &= " AND P.Calendar_Code = PT.Calendar_Code"
        hSQL &= " AND P.PeriodType_Code = PT.Code"
        hSQL &= " AND P.StartDate>=" & startDate.DateTimeVBtoSQL(UpgradeSupport.GDGlobal_definst.GD.BaseType)
        hSQL &= " AND P.StartDate<=" & endDate.DateTimeVBtoSQL(UpgradeSupport.GDGlobal_definst.GD.BaseType)
        hSQL &= " ORDER BY P.StartDate"

        If MyPeriodTypeResult IsNot Nothing Then MyPeriodTypeResult.Close()
        Founded = MDB.ExecuteQueryWithResult(hSQL, MyPeriodTypeResult, MyCount)
        ' A failed query or zero rows returns False without touching PeriodType; unlike
        ' FindFirstPeriodType, no error is recorded.
        Founded = Founded And (MyCount <> 0)

        If Founded Then
            Dim dateCalendar As GBDate
            Dim dateWanted As GBDate
            Dim res As Boolean

            ' Now includes the time of day, so the comparisons below are made against the current
            ' moment, not midnight.
            dateCalendar = New GBDate(Now)
            dateWanted = New GBDate
            'if date wanted is today
            If startDate.IsToday Then
                Do While Not MyPeriodTypeResult.EOF
                    ' Only StartDate is read while scanning; the period type fields are filled
                    ' afterwards by InitPeriodType from the row where the loop stopped.
                    dateWanted.Value = CDate(MyPeriodTypeResult.rdoColumns("StartDate").Value)

                    ' if (date of the actual period about " >= " wanted date ) then stop
                    res = dateWanted.IsSupOrEgalTo(dateCalendar)
                    If res Then
                        Exit Do
                    End If

                    MyPeriodTypeResult.MoveNext()
                Loop

                ' EOF here means every period in range started before now, so no row qualifies.
                If Not MyPeriodTypeResult.EOF Then
                    InitPeriodType(MyPeriodTypeResult, PeriodType)
                Else
                    Founded = False
                End If
            Else            'else if (wanted date after today
                'if wanted date after date of actual period of calendar then it's ok
                If startDate.IsSupTo(dateCalendar) Then
                    InitPeriodType(MyPeriodTypeResult, PeriodType)
                Else        'else no result
                    Founded = False
                End If
            End If
        End If
        Return Founded
    End Function

    ''' <summary>
    ''' Fills an existing GPeriodType from the current row by column name. Every query that calls it
    ''' selects these six columns, which is why the joined queries name ExternalRef and the PT or A
    ''' columns explicitly.
    ''' </summary>
    Private Sub InitPeriodType(ByVal MyResult As GMDBResultSet, ByRef PeriodType As GPeriodType)

        PeriodType.Calendar_Code.SQLToVB(MyResult.rdoColumns("Calendar_Code").Value)
        PeriodType.Calendar_Type = CType(MyResult.rdoColumns("Calendar_Type").Value, ECalendarType)
        PeriodType.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        PeriodType.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        PeriodType.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        PeriodType.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
    End Sub

    ''' <summary>
    ''' Opens a walk over the periods of one period type, ordered by StartDate and kept in
    ''' MyPeriodResult for FindNextPeriod. A failed query or zero rows records EFindFirstPeriod and
    ''' returns False.
    ''' </summary>
    Public Function FindFirstPeriod(ByVal PeriodType As GPeriodType, ByRef Period As GPeriod) As Boolean
        '18-926   (Look through all the periods of one PeriodType)
        '---------------------------------------------------
        ' Search the first Period object attached with a Periodtype
        '---------------------------------------------------
        Dim MyBoolean As Boolean
        Dim hsql As String = Nothing
        Dim MyCount As Integer

        hsql = "SELECT CompanyCode, InternalRef, Calendar_Type, Calendar_Code, PeriodType_Code, StartDate, EndDate"
        hsql = hsql & " FROM Period"
        hsql = hsql & " WHERE CompanyCode" & PeriodType.CompanyCode.VBtoSQLEgal
        hsql = hsql & " AND Calendar_Type=" & CStr(PeriodType.Calendar_Type)
        hsql = hsql & " AND Calendar_Code" & PeriodType.Calendar_Code.VBtoSQLEgal
        hsql = hsql & " AND PeriodType_Code" & PeriodType.Code.VBtoSQLEgal
        hsql = hsql & " ORDER BY StartDate"

        ' Any walk still in progress through FindNextPeriod ends here, because its cursor is
        ' closed and replaced.
        If MyPeriodResult IsNot Nothing Then MyPeriodResult.Close()
        MyBoolean = MDB.ExecuteQueryWithResult(hsql, MyPeriodResult, MyCount)
        MyBoolean = MyBoolean And (MyCount > 0)
        If MyBoolean Then
            InitPeriod(MyPeriodResult, Period)
        Else
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindFirstPeriod, GBasic.GDeclaration.EErrorLevel.ELError, "GMPlanning", "FindFirstPeriod", PeriodType.CompanyCode.Value + " " + PeriodType.Calendar_Code.Value + " " + PeriodType.Code.Value)
            MyBoolean = False
        End If
        FindFirstPeriod = MyBoolean
    End Function

    ''' <summary>
    ''' Counterpart of FindNextPeriodType for MyPeriodResult: it moves past the row already
    ''' returned, fills Period from the next one, and returns False at the end without changing
    ''' Period. FindFirstPeriod must have run first so that the cursor exists.
    ''' </summary>
    Public Function FindNextPeriod(ByRef Period As GPeriod) As Boolean
        '----------------------------------------
        ' Find the next Period
        '----------------------------------------
        Dim Found As Boolean

        If Not MyPeriodResult.EOF Then
            MyPeriodResult.MoveNext()
            If Not MyPeriodResult.EOF Then
                InitPeriod(MyPeriodResult, Period)
                Found = True
            Else
                Found = False
            End If
        Else
            Found = False
        End If
        FindNextPeriod = Found
    End Function

    ''' <summary>
    ''' InternalRef is read as a Double through CDbl, the same type FindPeriod takes. All seven
    ''' columns read here must be present in the calling query.
    ''' </summary>
    Private Sub InitPeriod(ByVal MyResult As GMDBResultSet, ByRef Period As GPeriod)

        Period.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Period.InternalRef = CDbl(MyResult.rdoColumns("InternalRef").Value)
        Period.Calendar_Type = CType(MyResult.rdoColumns("Calendar_Type").Value, ECalendarType)
        Period.Calendar_Code.SQLToVB(MyResult.rdoColumns("Calendar_Code").Value)
        Period.PeriodType_Code.SQLToVB(MyResult.rdoColumns("PeriodType_Code").Value)
        Period.StartDate.SQLToVB(MyResult.rdoColumns("StartDate").Value)
        Period.EndDate.SQLToVB(MyResult.rdoColumns("EndDate").Value)
    End Sub

    ''' <summary>
    ''' Looks up one period by CompanyCode and InternalRef. Exactly one row is required; otherwise
    ''' EFindPeriod is recorded and False returned. InternalRef is written with CStr, so a value of
    ''' 42 becomes the literal 42 in the WHERE clause.
    ''' </summary>
    Public Function FindPeriod(ByVal CompanyCode As GBString, ByVal InternalRef As Double, ByRef Period As GPeriod) As Boolean
        '-------------------------------------
        'Find a Period value
        '-------------------------------------
        Dim MySQL As String
        Dim MyBoolean As Boolean
        Dim MyCount As Integer
        Dim MyResultSet As GMDBResultSet = Nothing

        MyBoolean = True
        MySQL = " SELECT CompanyCode,InternalRef,Startdate,EndDate,Calendar_Code,"
        MySQL &= "Calendar_Type,PeriodType_Code"
        MySQL &= " FROM Period "
        MySQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        MySQL &= " AND InternalRef=" & CStr(InternalRef)

        MyBoolean = MDB.ExecuteQueryWithResult(MySQL, MyResultSet, MyCount)

        If MyBoolean Then
            If MyCount <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindPeriod, GBasic.GDeclaration.EErrorLevel.ELError, "GMPlanning", "FindPeriod", CompanyCode.Value + " " + CStr(InternalRef))
                MyBoolean = False
            Else
                InitPeriod(MyResultSet, Period)
            End If
        End If

        If MyResultSet IsNot Nothing Then MyResultSet.Close()
        FindPeriod = MyBoolean
    End Function


    ''' <summary>
    ''' Finds the period type of a calendar that has a period with StartDate &lt;= DateValidity
    ''' &lt;= EndDate, both ends inclusive. Zero rows record an error and return False. When several
    ''' periods qualify, there is no ORDER BY and the first row returned is used;
    ''' FindProrataPeriodTypeWithDate, by contrast, demands exactly one.
    ''' </summary>
    Public Function FindPeriodTypeWithDate(ByVal Calendar As GCalendar, ByVal DateValidity As GBDate, ByRef PeriodType As GPeriodType) As Boolean
        '-------------------------------------------------------------------
        ' Find a PeriodType for a Calendar object with a date of validity
        '-------------------------------------------------------------------
        Dim hsql As String
        Dim MyBoolean As Boolean
        Dim MyCount As Integer
        Dim MyResultSet As GMDBResultSet = Nothing

        MyBoolean = True
        hsql = " SELECT A.CompanyCode,A.Calendar_Code,A.Calendar_Type,A.Code,A.Label,A.ExternalRef"
        hsql &= " FROM PeriodType A,Period B "
        hsql &= " WHERE A.CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal
        hsql &= " AND A.Calendar_Type=" & CStr(Calendar.CType)
        hsql &= " AND A.Calendar_Code" & Calendar.Code.VBtoSQLEgal
        hsql &= " AND B.CompanyCode=A.CompanyCode"
        hsql &= " AND B.Calendar_Type=A.Calendar_Type"
        hsql &= " AND B.Calendar_Code=A.Calendar_Code"
        hsql &= " AND B.PeriodType_Code=A.Code"
        ' The same date literal is compared against StartDate and against EndDate with its time
        ' included, so a period ending at 12:00 no longer matches a validity of 12:01 on that day.
        hsql &= " AND ( B.StartDate <= " & DateValidity.DateTimeVBtoSQL(MDB.BaseType)
        hsql &= " AND " & DateValidity.DateTimeVBtoSQL(MDB.BaseType) & " <=B.EndDate)"

        MyBoolean = MDB.ExecuteQueryWithResult(hsql, MyResultSet, MyCount)

        If MyBoolean Then
            If MyCount < 1 Then
                GDI.Error.Init(MMessage, MyDomain, 1, GBasic.GDeclaration.EErrorLevel.ELError, "GMPriceGroup", "FindPeriodType", Calendar.CompanyCode.Value + " " + Calendar.Code.Value + DateValidity.DateTimeFormatString)
                MyBoolean = False
            Else
                InitPeriodType(MyResultSet, PeriodType)
            End If
        End If

        If MyResultSet IsNot Nothing Then MyResultSet.Close()
        FindPeriodTypeWithDate = MyBoolean
    End Function

    ''' <summary>
    ''' Returns the single period of the given type that is valid at ValidityDate. Zero or several
    ''' matches return False, and nothing is recorded in GDI.Error.
    ''' </summary>
    Public Function FindPeriodWithDate(ByVal ValidityDate As GBDate, ByVal periodType As GPeriodType, ByRef period As GPeriod) As Boolean
        '-------------------------------------------------------------------
        ' Find the Period of a PeriodType with a date of validity
        '-------------------------------------------------------------------
        Dim MyResult As GMDBResultSet = Nothing
        Dim count As Integer
        Dim request As String

        request = " SELECT CompanyCode,InternalRef,Startdate,EndDate,Calendar_Code,Calendar_Type,"
        request &= "PeriodType_Code"
        request &= " FROM Period WHERE CompanyCode" & periodType.CompanyCode.VBtoSQLEgal
        request &= " AND Calendar_Type=" & CStr(periodType.Calendar_Type)
        request &= " AND Calendar_Code" & periodType.Calendar_Code.VBtoSQLEgal
        request &= " AND PeriodType_Code" & periodType.Code.VBtoSQLEgal
        ' For Show calendars, StartDate is bounded below by ValidityDate and above by the
        ' following day, both written with DateVBtoSQL instead of DateTimeVBtoSQL. A period that
        ' started the day before ValidityDate therefore does not qualify, even if it is still
        ' running.
        If periodType.Calendar_Type = ECalendarType.ECATShow Then
            request &= " AND StartDate < " & New GBDate(ValidityDate.Value.AddDays(1)).DateVBtoSQL(MDB.BaseType)
            request &= " AND StartDate >= " & ValidityDate.DateVBtoSQL(MDB.BaseType)
        Else
            ' Other calendar types accept any period that started at or before the validity
            ' moment, time included.
            request &= " AND StartDate <= " & ValidityDate.DateTimeVBtoSQL(MDB.BaseType)
        End If
        ' This condition is shared by both branches: the period must not have ended before
        ' ValidityDate, compared with its time of day.
        request &= " AND EndDate >=" & ValidityDate.DateTimeVBtoSQL(MDB.BaseType)
        Dim result As Boolean = MDB.ExecuteQueryWithResult(request, MyResult, count)

        ' AndAlso keeps InitPeriod from running when the query failed; a count above one is
        ' treated the same as no match.
        If result AndAlso count = 1 Then
            InitPeriod(MyResult, period)
        Else
            result = False
        End If
        If MyResult IsNot Nothing Then MyResult.Close()
        Return result
    End Function

    ''' <summary>
    ''' Runs the same date lookup as FindPeriodTypeWithDate but requires exactly one matching
    ''' period. It then also returns in Prorata how many of the NbUnit units fall inside that
    ''' period, using Interval as the DateDiff interval string.
    ''' </summary>
    Public Function FindProrataPeriodTypeWithDate(ByVal Calendar As GCalendar, ByVal StartDate As GBDate, ByRef PeriodType As GPeriodType, ByVal NbUnit As Short, ByRef Prorata As Short, ByVal Interval As String) As Boolean
        '-------------------------------------------------------------------
        ' Find a PeriodType for a Calendar object with a date of validity
        '-------------------------------------------------------------------
        Dim hsql As String
        Dim MyBoolean As Boolean
        Dim MyCount As Integer
        Dim MyResultSet As GMDBResultSet = Nothing

        MyBoolean = True
        hsql = " SELECT A.CompanyCode,A.Calendar_Code,A.Calendar_Type,A.Code,A.Label,B.EndDate,A.ExternalRef"
        hsql &= " FROM PeriodType A,Period B "
        hsql &= " WHERE A.CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal
        hsql &= " AND A.Calendar_Type=" & CStr(Calendar.CType)
        hsql &= " AND A.Calendar_Code" & Calendar.Code.VBtoSQLEgal
        hsql &= " AND B.CompanyCode=A.CompanyCode"
        hsql &= " AND B.Calendar_Type=A.Calendar_Type"
        hsql &= " AND B.Calendar_Code=A.Calendar_Code"
        hsql &= " AND B.PeriodType_Code=A.Code"
        hsql &= " AND ( B.StartDate <= " & StartDate.DateTimeVBtoSQL(MDB.BaseType)
        hsql &= " AND " & StartDate.DateTimeVBtoSQL(MDB.BaseType) & " <=B.EndDate)"

        MyBoolean = MDB.ExecuteQueryWithResult(hsql, MyResultSet, MyCount)

        If MyBoolean Then
            If MyCount <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, 1, GBasic.GDeclaration.EErrorLevel.ELError, "GMPriceGroup", "FindPeriodType", Calendar.CompanyCode.Value + " " + Calendar.Code.Value + StartDate.DateTimeFormatString)
                MyBoolean = False
            Else
                InitPeriodType(MyResultSet, PeriodType)
                'Détermine le prorata à partir de la date de fin de la période
                Dim MyDate As Date
                Dim MyProrata As Integer
                ' EndDate is selected only for this calculation and is read from the same row that
                ' InitPeriodType used.
                MyDate = MyResultSet.rdoColumns("EndDate").Value
                ' DateDiff counts Interval boundaries from StartDate to the period's EndDate; that
                ' count plus one, capped at NbUnit, becomes Prorata. With Interval "d", a start on
                ' day D and an end on D+2, the difference is 2, so NbUnit 5 gives Prorata 3 and
                ' NbUnit 2 gives Prorata 2.
                MyProrata = DateDiff(Interval, StartDate.Value, MyDate)
                If MyProrata < NbUnit Then
                    Prorata = MyProrata + 1
                Else
                    Prorata = NbUnit
                End If
            End If
        End If

        If MyResultSet IsNot Nothing Then MyResultSet.Close()
        FindProrataPeriodTypeWithDate = MyBoolean
    End Function
End Class
