''' <summary>
''' Reads and writes four database tables through the shared MDB object: Letter rows, their
''' LetterDetail items, LetterConfig rows keyed by level and nationality, and Language rows keyed by
''' company, list and item code. Each write builds its SQL text by joining values formatted by the
''' field objects. It then follows one pattern: with GCommit True the method opens a transaction,
''' runs the query only if that succeeded, and passes the outcome to EndTransaction; with GCommit
''' False it opens none, which is how DeleteLetter nests the detail delete in its own transaction.
''' Reads go through private Init helpers that copy named columns into an object the caller
''' supplies. Failures return False or Nothing, and most record class, method and key values in the
''' shared GII.Error_Renamed object, which success never clears.
''' </summary>
Friend Class GMLetter


    '********************************************************************************************
    '**
    '** PUBLIC FUNCTION :
    '**     AddNewLetter
    '**     UpdateLetter
    '**     FindLetter
    '**     DeleteLetter
    '**     GetLetters
    '**
    '** PRIVATE FUNCTION :
    '**     GetLetterFields
    '**     DeleteLetterDetails
    '**     Init...
    '**
    '********************************************************************************************
    Public Function AddNewLetter(ByVal Letter As GLetter, ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean

        ' Starts True so that, when GCommit is False and no transaction is opened, the execute
        ' step still runs.
        Result = True
        'Setting params
        Letter.InsertDate.Value = Now
        ' A missing or zero InternalRef is taken from the global GB object, so a caller may leave
        ' it unset; a non-zero ref supplied on the letter is used as is.
        If (Letter.InternalRef.DoubleIsNull) OrElse (Letter.InternalRef.Value = 0) Then
            Letter.InternalRef.Value = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef
        End If

        'Build new request
        Dim Requete As String
        ' The values must follow the column order of GetLetterFields exactly: InternalRef, the B2B
        ' fields, LetterLevel, InsertDate, LetterPrinted, LetterDate. Adding a column means
        ' changing that list, this chain, UpdateLetter and InitLetter together.
        Requete = "INSERT INTO Letter (" & GetLetterFields() & ") VALUES (" & Letter.InternalRef.VBtoSQL
        Requete = Requete & "," & Letter.B2BCompanyCode.VBtoSQL
        Requete = Requete & "," & Letter.B2BCode.VBtoSQL
        Requete = Requete & "," & Letter.B2BName.VBtoSQL
        Requete = Requete & "," & Letter.B2BNationality.VBtoSQL
        Requete = Requete & "," & Letter.B2BContactName.VBtoSQL
        Requete = Requete & "," & Letter.B2BContactSurname.VBtoSQL
        Requete = Requete & "," & Letter.B2BAddress1.VBtoSQL
        Requete = Requete & "," & Letter.B2BAddress2.VBtoSQL
        Requete = Requete & "," & Letter.B2BAddress3.VBtoSQL
        Requete = Requete & "," & Letter.B2BZipCode.VBtoSQL
        Requete = Requete & "," & Letter.B2BTown.VBtoSQL
        Requete = Requete & "," & Letter.B2BCountry.VBtoSQL
        Requete = Requete & "," & Letter.B2BMail.VBtoSQL
        Requete = Requete & "," & Letter.B2BDefaultPayment.VBtoSQL
        Requete = Requete & "," & Letter.B2BPaymentExp.VBtoSQL
        Requete = Requete & "," & Letter.B2BPaymentExpCalc.VBtoSQL
        Requete = Requete & "," & Letter.B2BDebit.VBtoSQL
        Requete = Requete & "," & Letter.B2BCredit.VBtoSQL
        Requete = Requete & "," & Letter.B2BBalance.VBtoSQL
        ' LetterLevel is a plain Integer, not a field object, so it goes in as an unquoted number;
        ' a level of 2 appends ",2".
        Requete = Requete & "," & Letter.LetterLevel.ToString
        ' Date, datetime and boolean literals are formatted for MDB.BaseType because their SQL
        ' syntax differs between database engines; the other fields are formatted without it.
        Requete = Requete & "," & Letter.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        Requete = Requete & "," & Letter.LetterPrinted.VBtoSQL(MDB.BaseType)
        Requete = Requete & "," & Letter.LetterDate.DateVBtoSQL(MDB.BaseType)
        Requete = Requete & ")"

        ' With GCommit the three steps form one transaction; a failed BeginTransaction leaves
        ' Result False, so the query is skipped and EndTransaction receives that False outcome.
        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        ' On failure the shared error object gets this class and method plus the company code and
        ' B2B code, separated by a space; on success it is left as it was.
        If Not Result Then
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "AddNewLetter"
            GII.Error_Renamed.Info = Letter.B2BCompanyCode.Value & " " & Letter.B2BCode.Value
        End If

        Return (Result)
    End Function

    Public Function UpdateLetter(ByVal Letter As GLetter, ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean

        Result = True
        'Build new request
        Dim Requete As String
        ' Every column except InternalRef is rewritten from the object, so fields the caller did
        ' not load are stored with whatever values they currently hold.
        Requete = "UPDATE Letter SET B2BCompanyCode=" & Letter.B2BCompanyCode.VBtoSQL
        Requete = Requete & ",B2BCode=" & Letter.B2BCode.VBtoSQL
        Requete = Requete & ",B2BName=" & Letter.B2BName.VBtoSQL
        Requete = Requete & ",B2BNationality=" & Letter.B2BNationality.VBtoSQL
        Requete = Requete & ",B2BContactName=" & Letter.B2BContactName.VBtoSQL
        Requete = Requete & ",B2BContactSurname=" & Letter.B2BContactSurname.VBtoSQL
        Requete = Requete & ",B2BAddress1=" & Letter.B2BAddress1.VBtoSQL
        Requete = Requete & ",B2BAddress2=" & Letter.B2BAddress2.VBtoSQL
        Requete = Requete & ",B2BAddress3=" & Letter.B2BAddress3.VBtoSQL
        Requete = Requete & ",B2BZipCode=" & Letter.B2BZipCode.VBtoSQL
        Requete = Requete & ",B2BTown=" & Letter.B2BTown.VBtoSQL
        Requete = Requete & ",B2BCountry=" & Letter.B2BCountry.VBtoSQL
        Requete = Requete & ",B2BMail=" & Letter.B2BMail.VBtoSQL
        Requete = Requete & ",B2BDefaultPayment=" & Letter.B2BDefaultPayment.VBtoSQL
        Requete = Requete & ",B2BPaymentExp=" & Letter.B2BPaymentExp.VBtoSQL
        Requete = Requete & ",B2BPaymentExpCalc=" & Letter.B2BPaymentExpCalc.VBtoSQL
        Requete = Requete & ",B2BDebit=" & Letter.B2BDebit.VBtoSQL
        Requete = Requete & ",B2BCredit=" & Letter.B2BCredit.VBtoSQL
        Requete = Requete & ",B2BBalance=" & Letter.B2BBalance.VBtoSQL
        Requete = Requete & ",LetterLevel=" & Letter.LetterLevel.ToString
        Requete = Requete & ",InsertDate=" & Letter.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        Requete = Requete & ",LetterPrinted=" & Letter.LetterPrinted.VBtoSQL(MDB.BaseType)
        Requete = Requete & ",LetterDate=" & Letter.LetterDate.DateVBtoSQL(MDB.BaseType)
        ' Matches on InternalRef only, which must already be set; nothing here fills it the way
        ' AddNewLetter does.
        Requete = Requete & " WHERE InternalRef=" & Letter.InternalRef.VBtoSQL

        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "UpdateLetter"
            GII.Error_Renamed.Info = Letter.B2BCompanyCode.Value & " " & Letter.B2BCode.Value
        End If
        Return (Result)
    End Function

    ''' <summary>
    ''' Succeeds only when exactly one row matches; zero rows, several rows or a query error all
    ''' return False and fill the error object. Letter must be an existing instance, because
    ''' InitLetter fills its fields rather than creating it.
    ''' </summary>
    Public Function FindLetter(ByVal InternalRef As GBasic.GBDouble, ByRef Letter As GLetter) As Boolean
        Dim Result As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim Requete As String
        Dim NbRes As Integer

        Result = True

        Requete = "SELECT " & GetLetterFields() & " FROM Letter " & " WHERE InternalRef=" & InternalRef.VBtoSQL
        Result = MDB.ExecuteQueryWithResult(Requete, Rs, NbRes)

        If Result And NbRes = 1 Then
            InitLetter(Rs, Letter)
            Rs.Close()
            Return True
        Else
            GII.Error_Renamed.Class = "GMLetter"
            ' Rs is closed whenever the query succeeded, including the zero- and many-row cases,
            ' so those do not leave the result set open.
            If Result Then Rs.Close()
            GII.Error_Renamed.Method = "FindLetter"
            GII.Error_Renamed.Info = InternalRef.Value.ToString
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Deletes the letter's detail rows first, then the letter. The detail delete is called with
    ''' GCommit False so that, when this method opened a transaction, both deletes run inside it and
    ''' EndTransaction sees the combined outcome; a failed detail delete skips the letter delete.
    ''' </summary>
    Public Function DeleteLetter(ByVal Letter As GLetter, ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean
        Dim Requete As String


        Result = True
        Requete = "DELETE FROM Letter WHERE InternalRef =" & Letter.InternalRef.VBtoSQL
        If GCommit Then Result = MDB.BeginTransaction()

        If Result Then Result = DeleteLetterDetailsOfLetter(Letter, False)
        If Result Then Result = MDB.ExecuteQuery(Requete)

        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "DeleteLetter"
            ' Unlike the other letter methods, the error info here is the B2B name rather than the
            ' codes.
            GII.Error_Renamed.Info = Letter.B2BName.Value
        End If

        Return (Result)

    End Function

    ''' <summary>
    ''' Removes every unprinted letter together with its details, in two statements under one
    ''' optional transaction. Returns False on failure without filling the error object.
    ''' </summary>
    Public Function DeleteUnprintLetter(ByVal gcommit As Boolean) As Boolean

        DeleteUnprintLetter = Nothing
        Dim Result As Boolean = True


        Dim sqlq As String
        ' Details go first, chosen through a subquery on Letter; if the letters were deleted
        ' first, the subquery would find no refs and their details would stay behind.
        sqlq = "DELETE FROM LetterDetail WHERE LetterInternalRef IN "
        ' The False literal is formatted by a GBBoolean for the current MDB.BaseType, the same way
        ' AddNewLetter formats LetterPrinted, so the comparison matches stored values.
        sqlq &= "(SELECT InternalRef FROM Letter WHERE LetterPrinted =" & New GBasic.GBBoolean(False).VBtoSQL(MDB.BaseType) & ")"

        If gcommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(sqlq)


        If Result Then
            sqlq = "DELETE FROM Letter WHERE LetterPrinted =" & New GBasic.GBBoolean(False).VBtoSQL(MDB.BaseType)
            Result = MDB.ExecuteQuery(sqlq)
        End If

        If gcommit Then MDB.EndTransaction(Result)

        Return (Result)
    End Function

    ''' <summary>
    ''' Returns every letter of one contract customer, matched on both B2B code and company code. A
    ''' failed query returns Nothing and fills the error object; a query with no rows returns an
    ''' empty list, so callers must tell the two apart.
    ''' </summary>
    Public Function GetLetters(ByVal B2B As GData.GContractCustomer) As List(Of GLetter)
        GetLetters = Nothing

        Dim Result As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim Requete As String
        Dim NbRes As Integer

        Result = True

        ' VBtoSQLEgal supplies both the comparison operator and the value, which is why no "="
        ' follows the column name.
        Requete = "SELECT " & GetLetterFields() & " FROM Letter " & " WHERE B2BCode" & B2B.Code.VBtoSQLEgal
        Requete = Requete & " AND B2BCompanyCode" & B2B.CompanyCode.VBtoSQLEgal
        Result = MDB.ExecuteQueryWithResult(Requete, Rs, NbRes)

        If Result Then
            GetLetters = New List(Of GLetter)
            ' A new GLetter is created per row so each list entry holds its own fields; the loop
            ' runs until EOF rather than counting NbRes rows.
            While Not Rs.EOF
                Dim aLetter As New GLetter
                InitLetter(Rs, aLetter)
                GetLetters.Add(aLetter)
                Rs.MoveNext()
            End While
            Rs.Close()
        Else
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "GetLetters"
            GII.Error_Renamed.Info = B2B.CompanyCode.Value & " " & B2B.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Works like GetLetters but selects on LetterPrinted False across all customers, and records
    ''' an empty info string on failure.
    ''' </summary>
    Public Function GetUnprintLetters() As List(Of GLetter)
        GetUnprintLetters = Nothing

        Dim Result As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim Requete As String
        Dim NbRes As Integer

        Result = True

        Requete = "SELECT " & GetLetterFields() & " FROM Letter " & " WHERE LetterPrinted=" & New GBasic.GBBoolean(False).VBtoSQL(MDB.BaseType)
        Result = MDB.ExecuteQueryWithResult(Requete, Rs, NbRes)

        If Result Then
            GetUnprintLetters = New List(Of GLetter)
            While Not Rs.EOF
                Dim aLetter As New GLetter
                InitLetter(Rs, aLetter)
                GetUnprintLetters.Add(aLetter)
                Rs.MoveNext()
            End While
            Rs.Close()
        Else
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "GetUnprintLetters"
            GII.Error_Renamed.Info = String.Empty
        End If

    End Function

    ''' <summary>
    ''' One column list shared by the SELECTs and by AddNewLetter's INSERT; InitLetter reads columns
    ''' by name, so only the INSERT depends on this order.
    ''' </summary>
    Private Function GetLetterFields() As String
        Dim aStr As String = "InternalRef,B2BCompanyCode,B2BCode,B2BName,B2BNationality,B2BContactName,B2BContactSurname,B2BAddress1,B2BAddress2,B2BAddress3,"
        aStr &= "B2BZipCode,B2BTown,B2BCountry,B2BMail,B2BDefaultPayment,B2BPaymentExp,B2BPaymentExpCalc,B2BDebit,B2BCredit,B2BBalance,LetterLevel,InsertDate,"
        aStr &= "LetterPrinted,LetterDate"
        Return (aStr)
    End Function

    ''' <summary>
    ''' Copies one row into an existing Letter by column name, with each field object converting its
    ''' raw value, DBNull included, through SQLToVB. LetterLevel is a plain Integer, so a null
    ''' column leaves whatever value it already had.
    ''' </summary>
    Private Sub InitLetter(ByVal Result As GBasic.GMDBResultSet, ByRef Letter As GLetter)
        Letter.B2BAddress1.SQLToVB(Result.rdoColumns("B2BAddress1").Value)
        Letter.B2BAddress2.SQLToVB(Result.rdoColumns("B2BAddress2").Value)
        Letter.B2BAddress3.SQLToVB(Result.rdoColumns("B2BAddress3").Value)
        Letter.B2BBalance.SQLToVB(Result.rdoColumns("B2BBalance").Value)
        Letter.B2BCode.SQLToVB(Result.rdoColumns("B2BCode").Value)
        Letter.B2BCompanyCode.SQLToVB(Result.rdoColumns("B2BCompanyCode").Value)
        Letter.B2BContactName.SQLToVB(Result.rdoColumns("B2BContactName").Value)
        Letter.B2BContactSurname.SQLToVB(Result.rdoColumns("B2BContactSurname").Value)
        Letter.B2BCountry.SQLToVB(Result.rdoColumns("B2BCountry").Value)
        Letter.B2BCredit.SQLToVB(Result.rdoColumns("B2BCredit").Value)
        Letter.B2BDebit.SQLToVB(Result.rdoColumns("B2BDebit").Value)
        Letter.B2BDefaultPayment.SQLToVB(Result.rdoColumns("B2BDefaultPayment").Value)
        Letter.B2BMail.SQLToVB(Result.rdoColumns("B2BMail").Value)
        Letter.B2BName.SQLToVB(Result.rdoColumns("B2BName").Value)
        Letter.B2BNationality.SQLToVB(Result.rdoColumns("B2BNationality").Value)
        Letter.B2BPaymentExp.SQLToVB(Result.rdoColumns("B2BPaymentExp").Value)
        Letter.B2BPaymentExpCalc.SQLToVB(Result.rdoColumns("B2BPaymentExpCalc").Value)
        Letter.B2BTown.SQLToVB(Result.rdoColumns("B2BTown").Value)
        Letter.B2BZipCode.SQLToVB(Result.rdoColumns("B2BZipCode").Value)
        Letter.InsertDate.SQLToVB(Result.rdoColumns("InsertDate").Value)
        Letter.InternalRef.SQLToVB(Result.rdoColumns("InternalRef").Value)
        If Result.rdoColumns("LetterLevel").Value IsNot DBNull.Value Then
            Letter.LetterLevel = CInt(Result.rdoColumns("LetterLevel").Value)
        End If
        Letter.LetterPrinted.SQLToVB(Result.rdoColumns("LetterPrinted").Value)
        Letter.LetterDate.SQLToVB(Result.rdoColumns("LetterDate").Value)
    End Sub

    ''' <summary>
    ''' Inserts one detail row; values follow GetLetterDetailFields order, and ItemType is written
    ''' as its underlying integer, which InitLetterDetail turns back into the enum with CType.
    ''' </summary>
    Public Function AddNewLetterDetail(ByVal LetterDetail As GLetterDetail, ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean


        Result = True

        'Build new request
        Dim Requete As String
        Requete = "INSERT INTO LetterDetail (" & GetLetterDetailFields() & ") VALUES (" & LetterDetail.LetterInternalRef.VBtoSQL
        Requete = Requete & "," & LetterDetail.ItemCode.VBtoSQL
        Requete = Requete & "," & LetterDetail.ItemDate.DateVBtoSQL(MDB.BaseType)
        Requete = Requete & "," & LetterDetail.ItemAmount.VBtoSQL
        Requete = Requete & "," & CInt(LetterDetail.ItemType)
        Requete = Requete & ")"

        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "AddNewLetterDetail"
            GII.Error_Renamed.Info = LetterDetail.LetterInternalRef.Value & " " & LetterDetail.ItemCode.Value
        End If

        Return (Result)
    End Function

    ''' <summary>
    ''' Looks up one detail by letter ref and item code; as in FindLetter, exactly one match is
    ''' required and LetterDetail must be an existing instance.
    ''' </summary>
    Public Function FindLetterDetail(ByVal LetterInternalRef As GBasic.GBDouble, ByVal ItemCode As GBasic.GBString, ByRef LetterDetail As GLetterDetail) As Boolean
        Dim Result As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim Requete As String
        Dim NbRes As Integer

        Requete = "SELECT " & GetLetterDetailFields() & " FROM LetterDetail " & " WHERE LetterInternalRef=" & LetterInternalRef.VBtoSQL
        Requete = Requete & " AND ItemCode" & ItemCode.VBtoSQLEgal
        Result = MDB.ExecuteQueryWithResult(Requete, Rs, NbRes)

        If Result And NbRes = 1 Then
            Call InitLetterDetail(Rs, LetterDetail)
            Rs.Close()
            Return True
        Else
            GII.Error_Renamed.Class = "GMLetter"
            If Result Then Rs.Close()
            GII.Error_Renamed.Method = "FindLetterDetail"
            GII.Error_Renamed.Info = LetterInternalRef.Value.ToString & " " & ItemCode.Value
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Returns the details of one letter and one item type on one side of LetterDate. Nothing means
    ''' the query failed; an empty list means no matching items.
    ''' </summary>
    Public Function FindLetterDetails(ByVal LetterInternalRef As GBasic.GBDouble, ByVal ItemType As GDeclaration.ELetterDetailType, ByVal LetterDate As GBasic.GBDate, ByVal InfOrEgal As Boolean) As List(Of GLetterDetail)
        FindLetterDetails = Nothing

        Dim Result As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim Requete As String
        Dim NbRes As Integer

        Requete = "SELECT " & GetLetterDetailFields() & " FROM LetterDetail " & " WHERE LetterInternalRef=" & LetterInternalRef.VBtoSQL
        Requete &= " AND ItemType=" & CInt(ItemType)
        ' Items dated up to LetterDate with InfOrEgal, after it otherwise.
        Requete &= " AND ItemDate" & IIf(InfOrEgal, "<=", ">") & "?"
        ' Items come back sorted by date, with item code ordering items of the same date.
        Requete &= " ORDER BY ItemDate, ItemCode"
        ' The date is passed as a query parameter bound to the "?" placeholder rather than
        ' formatted through DateVBtoSQL as in the inserts.
        Result = MDB.ExecuteQueryWithResult(Requete, Rs, NbRes, LetterDate.Value)

        If Result Then
            FindLetterDetails = New List(Of GLetterDetail)
            While Not Rs.EOF
                Dim Detail As New GLetterDetail
                Call InitLetterDetail(Rs, Detail)
                FindLetterDetails.Add(Detail)
                Rs.MoveNext()
            End While
            Rs.Close()
        Else
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "FindLetterDetail"
            GII.Error_Renamed.Info = LetterInternalRef.Value.ToString & " " & ItemType.ToString
        End If

    End Function

    ''' <summary>
    ''' Deletes only the detail matching both letter ref and item code; DeleteLetterDetailsOfLetter
    ''' removes all of a letter's details instead.
    ''' </summary>
    Public Function DeleteLetterDetails(ByVal LetterDetail As GLetterDetail, ByVal GCommit As Boolean) As Boolean
        '********************************************************************************************
        '**
        '** Input the request (Definitive delete)
        '**
        '********************************************************************************************
        Dim Requete As String
        Dim Result As Boolean

        Requete = "DELETE FROM LetterDetail WHERE " & "LetterInternalRef=" & LetterDetail.LetterInternalRef.VBtoSQL
        Requete = Requete & " AND ItemCode" & LetterDetail.ItemCode.VBtoSQLEgal

        Result = True
        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Result Then Return True

        GII.Error_Renamed.Class = "GMLetter"
        GII.Error_Renamed.Method = "DeleteLetterDetails"
        GII.Error_Renamed.Info = LetterDetail.LetterInternalRef.Value.ToString & " " & LetterDetail.ItemCode.Value
        Return False
    End Function

    ''' <summary>
    ''' Removes every detail of a letter. DeleteLetter calls it with GCommit False so it runs inside
    ''' the transaction DeleteLetter opened.
    ''' </summary>
    Public Function DeleteLetterDetailsOfLetter(ByVal Letter As GLetter, ByVal GCommit As Boolean) As Boolean

        Dim Requete As String
        Dim Result As Boolean

        Requete = "DELETE FROM LetterDetail WHERE " & "LetterInternalRef=" & Letter.InternalRef.VBtoSQL

        Result = True
        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Result Then Return True

        GII.Error_Renamed.Class = "GMLetter"
        GII.Error_Renamed.Method = "DeleteLetterDetailsOfLetter"
        GII.Error_Renamed.Info = Letter.InternalRef.Value.ToString
        Return False
    End Function

    ''' <summary>
    ''' Overload of the public DeleteLetterDetails, picked by its GBDouble argument; it deletes all
    ''' details of a letter ref, as DeleteLetterDetailsOfLetter does, but takes the ref directly.
    ''' </summary>
    Private Function DeleteLetterDetails(ByVal LetterInternalRef As GBasic.GBDouble, ByVal GCommit As Boolean) As Boolean
        Dim Requete As String
        Dim Result As Boolean

        Requete = "DELETE FROM LetterDetail WHERE " & "LetterInternalRef=" & LetterInternalRef.VBtoSQL

        Result = True
        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Result Then Return True

        GII.Error_Renamed.Class = "GMLetter"
        GII.Error_Renamed.Method = "DeleteLetterDetails"
        GII.Error_Renamed.Info = LetterInternalRef.Value.ToString
        Return False
    End Function

    ''' <summary>
    ''' Column order matches the value order of AddNewLetterDetail's INSERT.
    ''' </summary>
    Private Function GetLetterDetailFields() As String
        Return ("LetterInternalRef,ItemCode,ItemDate,ItemAmount,ItemType")
    End Function

    ''' <summary>
    ''' Copies one detail row by column name. ItemType is converted with CType and has no DBNull
    ''' check, so that column must hold a value; the other fields go through SQLToVB.
    ''' </summary>
    Private Sub InitLetterDetail(ByVal result As GBasic.GMDBResultSet, ByRef LetterDetail As GLetterDetail)
        LetterDetail.ItemAmount.SQLToVB(result.rdoColumns("ItemAmount").Value)
        LetterDetail.ItemCode.SQLToVB(result.rdoColumns("ItemCode").Value)
        LetterDetail.ItemDate.SQLToVB(result.rdoColumns("ItemDate").Value)
        LetterDetail.ItemType = CType(result.rdoColumns("ItemType").Value, GDeclaration.ELetterDetailType)
        LetterDetail.LetterInternalRef.SQLToVB(result.rdoColumns("LetterInternalRef").Value)
    End Sub

    ''' <summary>
    ''' LetterConfig rows are keyed by LetterLevel and Nationality. A null or empty nationality is
    ''' replaced by the marker "_ANY_" before the insert, and InitLetterConfig turns the marker back
    ''' into an empty string on read, so callers see an empty nationality for that row.
    ''' </summary>
    Public Function AddNewLetterConfig(LetterConfig As GletterConfig, ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean

        Result = True
        'Setting params
        If String.IsNullOrEmpty(LetterConfig.Nationality.Value) Then LetterConfig.Nationality.Value = "_ANY_"

        'Build new request
        Dim Requete As String
        ' Values follow GetLetterConfigFields order; LetterLevel goes in as an unquoted integer.
        Requete = "INSERT INTO LetterConfig (" & GetLetterConfigFields() & ") VALUES (" & LetterConfig.LetterLevel.ToString
        Requete = Requete & "," & LetterConfig.Nationality.VBtoSQL
        Requete = Requete & "," & LetterConfig.TemplatePath.VBtoSQL
        Requete = Requete & ")"


        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "AddNewLetterConfig"
            GII.Error_Renamed.Info = LetterConfig.LetterLevel.ToString & " " & LetterConfig.Nationality.Value
        End If

        Return (Result)
    End Function

    ''' <summary>
    ''' Only TemplatePath changes; level and nationality select the row, with the same "_ANY_"
    ''' substitution as on insert, so an empty nationality updates the marker row.
    ''' </summary>
    Public Function UpdateLetterConfig(LetterConfig As GletterConfig, ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean

        Result = True
        'Setting params
        If String.IsNullOrEmpty(LetterConfig.Nationality.Value) Then LetterConfig.Nationality.Value = "_ANY_"

        'Build new request
        Dim Requete As String
        Requete = "UPDATE LetterConfig SET TemplatePath = " & LetterConfig.TemplatePath.VBtoSQL
        Requete = Requete & " WHERE LetterLevel=" & LetterConfig.LetterLevel.ToString
        Requete = Requete & " AND Nationality" & LetterConfig.Nationality.VBtoSQLEgal


        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "UpdateLetterConfig"
            GII.Error_Renamed.Info = LetterConfig.LetterLevel.ToString & " " & LetterConfig.Nationality.Value
        End If

        Return (Result)
    End Function

    ''' <summary>
    ''' Finds the config for one level and nationality, requiring exactly one row. The marker
    ''' substitution is written into the Nationality argument before the query. A nationality with
    ''' no row of its own is not retried with the marker; the method simply returns False.
    ''' </summary>
    Public Function FindLetterConfig(Level As Integer, Nationality As GBasic.GBString, ByRef LetterConfig As GletterConfig) As Boolean
        Dim Result As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim Requete As String
        Dim NbRes As Integer

        If String.IsNullOrEmpty(Nationality.Value) Then Nationality.Value = "_ANY_"

        Requete = "SELECT " & GetLetterConfigFields() & " FROM LetterConfig " & " WHERE LetterLevel=" & Level.ToString
        Requete = Requete & " AND Nationality" & Nationality.VBtoSQLEgal
        Result = MDB.ExecuteQueryWithResult(Requete, Rs, NbRes)

        If Result And NbRes = 1 Then
            InitLetterConfig(Rs, LetterConfig)
            Rs.Close()
            Return True
        Else
            GII.Error_Renamed.Class = "GMLetter"
            If Result Then Rs.Close()
            GII.Error_Renamed.Method = "FindLetterConfig"
            GII.Error_Renamed.Info = Level.ToString & " " & Nationality.Value
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Deletes one config row by level and nationality, with the same marker substitution, so an
    ''' empty nationality deletes the "_ANY_" row.
    ''' </summary>
    Public Function DeleteLetterConfig(ByVal LetterConfig As GletterConfig, ByVal GCommit As Boolean) As Boolean

        If String.IsNullOrEmpty(LetterConfig.Nationality.Value) Then LetterConfig.Nationality.Value = "_ANY_"
        '********************************************************************************************
        '**
        '** Input the request (Definitive delete)
        '**
        '********************************************************************************************
        Dim Requete As String
        Dim Result As Boolean

        Requete = "DELETE FROM LetterConfig WHERE LetterLevel=" & LetterConfig.LetterLevel.ToString
        Requete = Requete & " AND Nationality" & LetterConfig.Nationality.VBtoSQLEgal

        Result = True
        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Result Then Return True

        GII.Error_Renamed.Class = "GMLetter"
        GII.Error_Renamed.Method = "DeleteLetterConfig"
        GII.Error_Renamed.Info = LetterConfig.LetterLevel.ToString & " " & LetterConfig.Nationality.Value
        Return False

    End Function

    Private Function GetLetterConfigFields() As String
        Return ("LetterLevel,Nationality,TemplatePath")
    End Function

    ''' <summary>
    ''' LetterLevel is copied only when not null; the marker "_ANY_" read from Nationality becomes
    ''' an empty string again, undoing the substitution made by the write and find methods.
    ''' </summary>
    Private Sub InitLetterConfig(ByVal Result As GBasic.GMDBResultSet, ByRef LetterConfig As GletterConfig)

        If Result.rdoColumns("LetterLevel").Value IsNot DBNull.Value Then
            LetterConfig.LetterLevel = CInt(Result.rdoColumns("LetterLevel").Value)
        End If
        LetterConfig.Nationality.SQLToVB(Result.rdoColumns("Nationality").Value)
        LetterConfig.TemplatePath.SQLToVB(Result.rdoColumns("TemplatePath").Value)
        If LetterConfig.Nationality.Value = "_ANY_" Then LetterConfig.Nationality.Value = String.Empty

    End Sub

    ''' <summary>
    ''' Language rows map one info-list item of a company, identified by company code, list code and
    ''' item code, to a value kept in the Language column and the ILanguage field; values follow
    ''' GetLanguageFields order.
    ''' </summary>
    Public Function AddNewLanguage(Language As GLanguage, ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean

        Result = True
        'Build new request
        Dim Requete As String
        Requete = "INSERT INTO Language (" & GetLanguageFields() & ") VALUES (" & Language.CompanyCode.VBtoSQL
        Requete = Requete & "," & Language.InfoListItem_List.VBtoSQL
        Requete = Requete & "," & Language.InfoListItem_Code.VBtoSQL
        Requete = Requete & "," & Language.ILanguage.VBtoSQL
        Requete = Requete & ")"


        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "AddNewLanguage"
            GII.Error_Renamed.Info = Language.CompanyCode.Value & " " & Language.InfoListItem_List.Value & " " & Language.InfoListItem_Code.Value
        End If

        Return (Result)
    End Function

    Public Function UpdateLanguage(Language As GLanguage, ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean

        Result = True
        'Build new request
        Dim Requete As String
        ' Only the Language column changes; the three key columns select the row.
        Requete = "UPDATE Language SET Language = " & Language.ILanguage.VBtoSQL
        Requete = Requete & " WHERE CompanyCode" & Language.CompanyCode.VBtoSQLEgal
        Requete = Requete & " AND InfoListItem_List" & Language.InfoListItem_List.VBtoSQLEgal
        Requete = Requete & " AND InfoListItem_Code" & Language.InfoListItem_Code.VBtoSQLEgal


        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "UpdateLanguage"
            GII.Error_Renamed.Info = Language.CompanyCode.Value & " " & Language.InfoListItem_List.Value & " " & Language.InfoListItem_Code.Value
        End If

        Return (Result)
    End Function

    ''' <summary>
    ''' Takes its key from a GInfoListItem: InfoList_Code is matched against InfoListItem_List and
    ''' Code against InfoListItem_Code. Exactly one row must match, and Language must be an existing
    ''' instance.
    ''' </summary>
    Public Function FindLanguage(item As GData.GInfoListItem, ByRef Language As GLanguage) As Boolean
        Dim Result As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim Requete As String
        Dim NbRes As Integer

        Requete = "SELECT " & GetLanguageFields() & " FROM Language WHERE CompanyCode" & item.CompanyCode.VBtoSQLEgal
        Requete = Requete & " AND InfoListItem_List" & item.InfoList_Code.VBtoSQLEgal
        Requete = Requete & " AND InfoListItem_Code" & item.Code.VBtoSQLEgal
        Result = MDB.ExecuteQueryWithResult(Requete, Rs, NbRes)

        If Result And NbRes = 1 Then
            InitLanguage(Rs, Language)
            Rs.Close()
            Return True
        Else
            GII.Error_Renamed.Class = "GMLetter"
            If Result Then Rs.Close()
            GII.Error_Renamed.Method = "FindLanguage"
            GII.Error_Renamed.Info = item.CompanyCode.Value & " " & item.InfoList_Code.Value & " " & item.Code.Value
            Return (False)
        End If

    End Function


    ''' <summary>
    ''' Loads every language row of a company into a dictionary keyed by item code. Nothing means
    ''' the query failed; an empty dictionary means the company has no rows.
    ''' </summary>
    Public Function GetAllLanguage(ByVal CompanyCode As GBasic.GBString) As Dictionary(Of String, GLanguage)

        GetAllLanguage = Nothing

        Dim Result As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim Requete As String
        Dim NbRes As Integer

        Requete = "SELECT " & GetLanguageFields() & " FROM Language WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Result = MDB.ExecuteQueryWithResult(Requete, Rs, NbRes)

        If Result Then
            GetAllLanguage = New Dictionary(Of String, GLanguage)
            While Not Rs.EOF
                Dim Lang As New GLanguage
                Call InitLanguage(Rs, Lang)
                ' Keyed by item code alone, across all lists of the company. When a second row has
                ' the same code, for example in another list, only the first row read is kept.
                If Not GetAllLanguage.ContainsKey(Lang.InfoListItem_Code.Value) Then
                    GetAllLanguage.Add(Lang.InfoListItem_Code.Value, Lang)
                End If
                Rs.MoveNext()
            End While
            Rs.Close()
        Else
            GII.Error_Renamed.Class = "GMLetter"
            GII.Error_Renamed.Method = "GetAllLanguage"
            GII.Error_Renamed.Info = CompanyCode.Value
        End If

    End Function

    ''' <summary>
    ''' Deletes the single row matching all three key parts.
    ''' </summary>
    Public Function DeleteLanguage(ByVal Language As GLanguage, ByVal GCommit As Boolean) As Boolean
        '********************************************************************************************
        '**
        '** Input the request (Definitive delete)
        '**
        '********************************************************************************************
        Dim Requete As String
        Dim Result As Boolean

        Requete = "DELETE FROM Language " & " WHERE CompanyCode" & Language.CompanyCode.VBtoSQLEgal
        Requete = Requete & " AND InfoListItem_List" & Language.InfoListItem_List.VBtoSQLEgal
        Requete = Requete & " AND InfoListItem_Code" & Language.InfoListItem_Code.VBtoSQLEgal
        Result = True

        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Result Then Return True

        GII.Error_Renamed.Class = "GMLetter"
        GII.Error_Renamed.Method = "DeleteLanguage"
        GII.Error_Renamed.Info = Language.CompanyCode.Value & " " & Language.InfoListItem_List.Value & " " & Language.InfoListItem_Code.Value
        Return False

    End Function

    ''' <summary>
    ''' Deletes every language row of one list of a company, leaving the company's other lists in
    ''' place.
    ''' </summary>
    Public Function DeleteAllLanguages(CompanyCode As GBasic.GBString,
                                       ListCode As GBasic.GBString,
                                       ByVal GCommit As Boolean) As Boolean
        '********************************************************************************************
        '**
        '** Input the request (Definitive delete)
        '**
        '********************************************************************************************
        Dim Requete As String
        Dim Result As Boolean

        Requete = "DELETE FROM Language " & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Requete = Requete & " AND InfoListItem_List" & ListCode.VBtoSQLEgal
        Result = True

        If GCommit Then Result = MDB.BeginTransaction()
        If Result Then Result = MDB.ExecuteQuery(Requete)
        If GCommit Then MDB.EndTransaction(Result)

        If Result Then Return True

        GII.Error_Renamed.Class = "GMLetter"
        GII.Error_Renamed.Method = "DeleteAllLanguages"
        GII.Error_Renamed.Info = CompanyCode.Value & " " & ListCode.Value
        Return False

    End Function

    ''' <summary>
    ''' The table column is named Language while the field is ILanguage; the other three map by
    ''' identical names.
    ''' </summary>
    Private Sub InitLanguage(ByVal Result As GBasic.GMDBResultSet, ByRef Language As GLanguage)
        Language.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        Language.InfoListItem_List.SQLToVB(Result.rdoColumns("InfoListItem_List").Value)
        Language.InfoListItem_Code.SQLToVB(Result.rdoColumns("InfoListItem_Code").Value)
        Language.ILanguage.SQLToVB(Result.rdoColumns("Language").Value)
    End Sub

    ''' <summary>
    ''' Order matches the values of AddNewLanguage's INSERT: company code, list code, item code,
    ''' language.
    ''' </summary>
    Private Function GetLanguageFields() As String
        Return ("CompanyCode,InfoListItem_List,InfoListItem_Code,Language")
    End Function

End Class
