' Reads and writes a company's payment reference data through MDB: bank accounts, currencies with
' their exchange rates, taxes with their dated rate periods, payment types, and the more-info
' links of payment types. Every method builds one SQL string by concatenation. The GBasic wrappers
' render values with VBtoSQL and comparisons with VBtoSQLEgal, and the private Init helpers read
' columns back with SQLToVB. Writers return a Boolean, leave context in GDI.Error on failure, and
' take a GCommit flag that decides whether they open and end their own transaction or run inside
' one the caller holds. Lookups come in three shapes: single-row finds that need exactly one
' match, ExternalRef searches that return collections, and FindFirst/FindNext pairs that keep an
' open result set in a private field between calls, so a FindNext only works after its FindFirst.
Imports GBasic

Friend Class GMPayment

#Region "Dimensions "
    ''' <summary>
    ''' Domain passed to every GDI.Error.Init call in this class, paired with an Error_Renamed code
    ''' that names the failed lookup.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMPayment

    Private LinkMoreInfoResult As GMDBResultSet
    ''' <summary>
    ''' Cursor shared by FindFirstPaymentType and FindNextPaymentType; it stays open between calls
    ''' and is set to Nothing once exhausted or empty.
    ''' </summary>
    Private PaymentTypeResult As GMDBResultSet
    ''' <summary>
    ''' Cursor of FindFirstPaymentTypeToSale and FindNextPaymentTypeToSale, kept apart from
    ''' PaymentTypeResult so a sale walk and a plain walk can be open at the same time.
    ''' </summary>
    Private PaymentTypeToSaleResult As GMDBResultSet
    ''' <summary>
    ''' Cursor of FindFirstTaxPeriod and FindNextTaxPeriod, holding one tax's periods in StartDate
    ''' order.
    ''' </summary>
    Private TaxPeriodResult As GMDBResultSet
    ''' <summary>
    ''' Cursor of FindFirstCurrency and FindNextCurrency; its current row is what InitCurrency reads
    ''' on each step.
    ''' </summary>
    Private CurrencyResult As GMDBResultSet

#End Region


#Region "Account"
    ''' <summary>
    ''' Passes False to UpdateAccount so the follow-up update joins this method's transaction
    ''' instead of opening its own. With GCommit True, both statements go through one
    ''' EndTransaction(Result). With GCommit False, the caller's transaction decides the outcome.
    ''' </summary>
    Public Function AddNewAccount(ByVal Account As GAccount, ByVal GCommit As Boolean) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        ' The insert stores the core columns; UpdateAccount then writes the bank details in the
        ' same transaction.
        SqlString = " INSERT INTO Account (CompanyCode,Code,Num,Label, Country)"
        ' VBtoSQL returns the value already in SQL literal form, so no quoting is added around it
        ' in the string.
        SqlString = SqlString & " VALUES (" & Account.CompanyCode.VBtoSQL
        SqlString = SqlString & "," & Account.Code.VBtoSQL
        SqlString = SqlString & "," & Account.Num.VBtoSQL
        SqlString = SqlString & "," & Account.Label.VBtoSQL
        SqlString = SqlString & "," & Account.Country_Renamed
        SqlString = SqlString & ")"
        ' If BeginTransaction fails, Result becomes False, every statement below is skipped, and
        ' EndTransaction receives False. This guard pattern repeats in every writer of this class.
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If Result Then Result = UpdateAccount(Account, False)
        If GCommit Then MDB.EndTransaction(Result)
        ' Only Class, Method and Info of GDI.Error are set here, so the account key reaches
        ' whoever reports the failure.
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "AddNewAccount"
            GDI.Error.Info = Account.CompanyCode.Value & " " & Account.Code.Value
        End If
        AddNewAccount = Result
    End Function

    ''' <summary>
    ''' Rewrites every non-key column, the bank details included, for the row matching CompanyCode
    ''' and Code. The key columns themselves are never changed. The result depends only on
    ''' ExecuteQuery's Boolean; the number of rows touched is not checked.
    ''' </summary>
    Public Function UpdateAccount(ByVal Account As GAccount, ByVal GCommit As Boolean) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        SqlString = " UPDATE Account SET Num = " & Account.Num.VBtoSQL
        SqlString = SqlString & ",Label = " & Account.Label.VBtoSQL
        SqlString = SqlString & ",Country = " & Account.Country_Renamed
        SqlString = SqlString & ",BankName=" & Account.BankName.VBtoSQL
        SqlString = SqlString & ",BankBIC=" & Account.BankBIC.VBtoSQL
        SqlString = SqlString & ",BankAddress1=" & Account.BankAddress1.VBtoSQL
        SqlString = SqlString & ",BankAddress2=" & Account.BankAddress2.VBtoSQL
        SqlString = SqlString & ",BankPostCode=" & Account.BankPostCode.VBtoSQL
        SqlString = SqlString & ",BankTown=" & Account.BankTown.VBtoSQL
        SqlString = SqlString & ",BankCountry=" & Account.BankCountry.VBtoSQL
        SqlString = SqlString & ",ExternalRef=" & Account.ExternalRef.VBtoSQL
        SqlString = SqlString & " WHERE CompanyCode" & Account.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Code" & Account.Code.VBtoSQLEgal
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "UpdateAccount"
            GDI.Error.Info = Account.CompanyCode.Value & " " & Account.Code.Value
        End If
        UpdateAccount = Result
    End Function

    ''' <summary>
    ''' Removes the single account row keyed by CompanyCode and Code. Unlike DeleteCurrency,
    ''' DeleteTax and DeletePaymentType, it deletes no dependent rows first.
    ''' </summary>
    Public Function DeleteAccount(ByVal Account As GAccount, ByVal GCommit As Boolean) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        SqlString = " DELETE FROM Account "
        SqlString = SqlString & " WHERE CompanyCode" & Account.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Code" & Account.Code.VBtoSQLEgal
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "DeleteAccount"
            GDI.Error.Info = Account.CompanyCode.Value & " " & Account.Code.Value
        End If
        DeleteAccount = Result
    End Function

    ''' <summary>
    ''' Succeeds only when exactly one Account row matches. Zero rows and duplicate rows both record
    ''' EFindAccount and return False, leaving Account unchanged. A failed query returns False
    ''' without that Init call.
    ''' </summary>
    Public Function FindAccount(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Account As GAccount) As Boolean

        Dim SqlString As String
        Dim Result As Boolean = True
        Dim MyResult As GMDBResultSet = Nothing

        SqlString = " SELECT CompanyCode,Code,Num,Label,Country,BankName,BankBIC,BankAddress1,BankAddress2,BankPostCode,BankTown,BankCountry,ExternalRef"
        SqlString = SqlString & " FROM Account "
        SqlString = SqlString & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Code" & Code.VBtoSQLEgal

        Dim MyRowCount As Integer

        Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
        If Result Then
            If MyRowCount <> 1 Then
                ' Info joins the two codes with no separator, so company 01 with code A5 is
                ' reported as 01A5.
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindAccount, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "FindAccount", CompanyCode.Value + Code.Value)
                Result = False
            Else
                ' initAccount writes into the caller's existing GAccount, so Account must be a
                ' constructed object whose wrapper members exist.
                initAccount(MyResult, Account)
            End If
        End If

        ' Closed on every path; after a failed query MyResult may still be Nothing, hence the
        ' check.
        If Not MyResult Is Nothing Then MyResult.Close()

        FindAccount = Result
    End Function

    ''' <summary>
    ''' Returns Nothing when the query fails and an empty collection when it succeeds with no rows,
    ''' so callers must tell those two apart. Only ExternalRef is filtered, so matches can come from
    ''' any company.
    ''' </summary>
    Public Function FindAccountByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GAccount)

        Dim SqlString As String
        Dim result As GMDBResultSet = Nothing
        Dim rowCount As Integer
        Dim accounts As GGenericCollection(Of GAccount) = Nothing

        SqlString = " SELECT CompanyCode,Code,Num,Label,Country,BankName,BankBIC,BankAddress1,BankAddress2,BankPostCode,BankTown,BankCountry,ExternalRef"
        SqlString = SqlString & " FROM Account "
        SqlString = SqlString & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        If MDB.ExecuteQueryWithResult(SqlString, result, rowCount) Then
            accounts = New GGenericCollection(Of GAccount)
            While Not result.EOF
                ' A new GAccount per row keeps the collection's items distinct. Refilling one
                ' object would leave every entry referring to the same instance holding the last
                ' row.
                Dim account As New GAccount
                initAccount(result, account)
                accounts.Add(account)
                result.MoveNext()
            End While
        End If

        If Not result Is Nothing Then result.Close()

        Return accounts

    End Function

    ''' <summary>
    ''' Copies the current row of MyResult into Account column by column without moving the cursor;
    ''' callers advance with MoveNext themselves. Both SELECTs that feed this sub name the same
    ''' column list, so a new column must be added there and here.
    ''' </summary>
    Private Sub initAccount(ByVal MyResult As GMDBResultSet, ByRef Account As GAccount)
        Account.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Account.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Account.Num.SQLToVB(MyResult.rdoColumns("Num").Value)
        Account.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        Account.Country_Renamed = MyResult.rdoColumns("Country").Value
        Account.BankName.SQLToVB(MyResult.rdoColumns("BankName").Value)
        Account.BankBIC.SQLToVB(MyResult.rdoColumns("BankBIC").Value)
        Account.BankAddress1.SQLToVB(MyResult.rdoColumns("BankAddress1").Value)
        Account.BankAddress2.SQLToVB(MyResult.rdoColumns("BankAddress2").Value)
        Account.BankPostCode.SQLToVB(MyResult.rdoColumns("BankPostCode").Value)
        Account.BankTown.SQLToVB(MyResult.rdoColumns("BankTown").Value)
        Account.BankCountry.SQLToVB(MyResult.rdoColumns("BankCountry").Value)
        Account.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
    End Sub
#End Region

    ' Currency

    Public Function AddNewCurrency(ByVal TCurrency As GData.GCurrency, ByVal GCommit As Boolean) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True

        ' The enum fields CurrencyType, BusinessRoundRule and CashRoundRule are stored as integers
        ' through CInt, and InitCurrency assigns them back from those integer columns. The
        ' booleans WithBlank and SymbolFirst are rendered for MDB.BaseType.
        SqlString = "INSERT INTO TCurrency (CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        SqlString = SqlString & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst)"
        SqlString = SqlString & " VALUES (" & TCurrency.CompanyCode.VBtoSQL
        SqlString = SqlString & "," & TCurrency.Code.VBtoSQL
        SqlString = SqlString & "," & TCurrency.CodeAlpha.VBtoSQL
        SqlString = SqlString & "," & TCurrency.Label.VBtoSQL
        SqlString = SqlString & "," & TCurrency.CFormat.VBtoSQL
        SqlString = SqlString & "," & CInt(TCurrency.CurrencyType)
        SqlString = SqlString & "," & TCurrency.CurrencyPrecision.VBtoSQL
        SqlString = SqlString & "," & TCurrency.CashPrecision.VBtoSQL
        SqlString = SqlString & "," & TCurrency.BusinessRound.VBtoSQL
        SqlString = SqlString & "," & CInt(TCurrency.BusinessRoundRule)
        SqlString = SqlString & "," & CInt(TCurrency.CashRoundRule)
        SqlString = SqlString & "," & TCurrency.CodeIso.VBtoSQL
        SqlString = SqlString & "," & TCurrency.WithBlank.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & "," & TCurrency.ExternalRef.VBtoSQL
        SqlString = SqlString & "," & TCurrency.SymbolFirst.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & ")"
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "AddNewCurrency"
            GDI.Error.Info = TCurrency.Code.Value
        End If
        AddNewCurrency = Result
    End Function

    ''' <summary>
    ''' Stores one directed rate row for the ordered pair (BaseCurrency, TCurrency) in Rate1In2. The
    ''' opposite direction needs its own row, because FindExchangeRateIn matches the pair in order.
    ''' The row's own CompanyCode is taken from the base currency, which also fills
    ''' TCurrency_CompanyCode1.
    ''' </summary>
    Public Function AddLinkExchangeRateIn(ByVal BaseCurrency As GData.GCurrency, ByVal TCurrency As GData.GCurrency, ByVal Rate_Renamed As GBasic.GBDouble, ByVal GCommit As Boolean) As Boolean

        Dim SqlString As String
        Dim Result As Boolean = True

        SqlString = " INSERT INTO ExchangeRate(CompanyCode,TCurrency_CompanyCode1,TCurrency_Code1,TCurrency_CompanyCode2,TCurrency_Code2,Rate1In2) VALUES ("
        SqlString = SqlString & BaseCurrency.CompanyCode.VBtoSQL
        SqlString = SqlString & "," & BaseCurrency.CompanyCode.VBtoSQL
        SqlString = SqlString & "," & BaseCurrency.Code.VBtoSQL
        SqlString = SqlString & "," & TCurrency.CompanyCode.VBtoSQL
        SqlString = SqlString & "," & TCurrency.Code.VBtoSQL
        SqlString = SqlString & "," & Rate_Renamed.VBtoSQL
        SqlString = SqlString & ")"

        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "AddLinkExchangeRateIn"
            GDI.Error.Info = BaseCurrency.Code.Value
        End If
        AddLinkExchangeRateIn = Result
    End Function

    ''' <summary>
    ''' Rewrites every descriptive column of the currency keyed by Code and CompanyCode. Those keys
    ''' are never changed, so giving a currency another code needs a delete and an insert.
    ''' </summary>
    Public Function UpdateCurrency(ByVal TCurrency As GData.GCurrency, ByVal GCommit As Boolean) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True

        SqlString = "UPDATE TCurrency SET "
        SqlString = SqlString & " CodeAlpha = " & TCurrency.CodeAlpha.VBtoSQL
        SqlString = SqlString & ", Label = " & TCurrency.Label.VBtoSQL
        SqlString = SqlString & ", Format = " & TCurrency.CFormat.VBtoSQL
        SqlString = SqlString & ", CurrencyType = " & CInt(TCurrency.CurrencyType)
        SqlString = SqlString & ", CurrencyPrecision = " & TCurrency.CurrencyPrecision.VBtoSQL
        SqlString = SqlString & ", CashPrecision =" & TCurrency.CashPrecision.VBtoSQL
        SqlString = SqlString & ", BusinessRound = " & TCurrency.BusinessRound.VBtoSQL
        SqlString = SqlString & ", BusinessRoundRule = " & CInt(TCurrency.BusinessRoundRule)
        SqlString = SqlString & ", CashRoundRule = " & CInt(TCurrency.CashRoundRule)
        SqlString = SqlString & ", CodeIso = " & TCurrency.CodeIso.VBtoSQL
        SqlString = SqlString & ", WithBlank = " & TCurrency.WithBlank.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & ",ExternalRef=" & TCurrency.ExternalRef.VBtoSQL
        SqlString = SqlString & ",SymbolFirst=" & TCurrency.SymbolFirst.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & " WHERE Code" & TCurrency.Code.VBtoSQLEgal
        SqlString = SqlString & " AND CompanyCode" & TCurrency.CompanyCode.VBtoSQLEgal
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "UpdateCurrency"
            GDI.Error.Info = TCurrency.Code.Value
        End If
        UpdateCurrency = Result
    End Function

    ''' <summary>
    ''' Runs up to three dependent steps in one optional transaction. First the exchange rates
    ''' naming the currency go, then the currency row. Then, when it is GDI's second currency, its
    ''' company links are removed. Each step runs only if the previous one succeeded, so any failure
    ''' leaves Result False for EndTransaction.
    ''' </summary>
    Public Function DeleteCurrency(ByVal TCurrency As GData.GCurrency, ByVal GCommit As Boolean) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True

        If GCommit Then Result = MDB.BeginTransaction

        ' Removes rate rows where the currency is the first or the second member of the pair, so
        ' no ExchangeRate row keeps referring to the currency deleted next.
        SqlString = "DELETE FROM ExchangeRate WHERE (TCurrency_Code1" & TCurrency.Code.VBtoSQLEgal
        SqlString = SqlString & " AND TCurrency_CompanyCode1" & TCurrency.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & ") OR (TCurrency_CompanyCode2" & TCurrency.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND TCurrency_Code2" & TCurrency.Code.VBtoSQLEgal & ")"
        If Result Then Result = MDB.ExecuteQuery(SqlString)

        SqlString = "DELETE FROM TCurrency"
        SqlString = SqlString & " WHERE Code" & TCurrency.Code.VBtoSQLEgal
        SqlString = SqlString & " AND CompanyCode" & TCurrency.CompanyCode.VBtoSQLEgal
        If Result Then Result = MDB.ExecuteQuery(SqlString)

        ' Matches on both Code and CompanyCode values; a currency with the same Code in another
        ' company leaves GDI.SecondCurrency in place.
        If Result AndAlso Not GDI.SecondCurrency Is Nothing Then
            If GDI.SecondCurrency.Code.Value = TCurrency.Code.Value And GDI.SecondCurrency.CompanyCode.Value = TCurrency.CompanyCode.Value Then
                GDI.SecondCurrency = Nothing
                ' Runs after GDI.SecondCurrency is cleared, and its Boolean becomes the value
                ' handed to EndTransaction.
                Result = GData.MCompany.UnlinkAllFromCurrency(TCurrency, False)
            End If
        End If
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "DeleteCurrency"
            GDI.Error.Info = TCurrency.Code.Value
        End If
        DeleteCurrency = Result
    End Function

    ''' <summary>
    ''' Empties the whole ExchangeRate table for every company, since the statement has no WHERE
    ''' clause.
    ''' </summary>
    Public Function DeleteAllExchangeRate(ByVal GCommit As Boolean) As Boolean

        Dim SqlString As String
        Dim Result As Boolean = True

        SqlString = " Delete from ExchangeRate "

        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "DeleteAllExchangeRate"
            GDI.Error.Info = ""
        End If
        DeleteAllExchangeRate = Result
    End Function
    ''' <summary>
    ''' Removes only the directed row for (BaseCurrency, TCurrency); a row for the opposite
    ''' direction stays.
    ''' </summary>
    Public Function DeleteLinkExchangeRateIn(ByVal BaseCurrency As GData.GCurrency, ByVal TCurrency As GData.GCurrency, ByVal GCommit As Boolean) As Boolean

        Dim SqlString As String
        Dim Result As Boolean = True

        SqlString = " DELETE FROM ExchangeRate WHERE TCurrency_Code1" & BaseCurrency.Code.VBtoSQLEgal
        SqlString = SqlString & " AND TCurrency_CompanyCode1" & BaseCurrency.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND TCurrency_CompanyCode2" & TCurrency.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND TCurrency_Code2" & TCurrency.Code.VBtoSQLEgal
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "DeleteAllLinkExchangeRateIn"
            GDI.Error.Info = BaseCurrency.Code.Value
        End If
        DeleteLinkExchangeRateIn = Result
    End Function

    ''' <summary>
    ''' Reads Rate1In2 for the directed pair. Exactly one row is required, so a missing or
    ''' duplicated pair fails with EFindCurrency and leaves Rate_Renamed as it was.
    ''' </summary>
    Public Function FindExchangeRateIn(ByVal BaseCurrency As GData.GCurrency, ByVal TCurrency As GData.GCurrency, ByRef Rate_Renamed As GBasic.GBDouble) As Boolean

        Dim SqlString As String
        Dim Result As Boolean = True
        Dim MyResult As GMDBResultSet = Nothing

        SqlString = " SELECT Rate1In2 FROM ExchangeRate WHERE TCurrency_Code1" & BaseCurrency.Code.VBtoSQLEgal
        SqlString = SqlString & " AND TCurrency_CompanyCode1" & BaseCurrency.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND TCurrency_CompanyCode2" & TCurrency.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND TCurrency_Code2" & TCurrency.Code.VBtoSQLEgal

        Dim MyRowCount As Integer

        Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
        If Result Then
            If MyRowCount <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCurrency, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "FindExchangeRateIn", BaseCurrency.Code.Value & " " & TCurrency.Code.Value)
                Result = False
            Else
                Rate_Renamed.SQLToVB(MyResult.rdoColumns("Rate1In2").Value)
            End If
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        FindExchangeRateIn = Result

    End Function
    ''' <summary>
    ''' Opens the currency cursor for the company's configuration code and fills Currency from the
    ''' first row; ConfigCodeToSQLEgal decides how WithSuppliers changes the match. Any cursor left
    ''' from an earlier walk is closed first. With zero rows it records EFindCurrency, closes and
    ''' clears the cursor, and returns False, so a following FindNextCurrency also returns False.
    ''' </summary>
    Public Function FindFirstCurrency(ByVal Company As GData.GCompany, ByVal WithSuppliers As Boolean, ByRef Currency As GData.GCurrency) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        If Not CurrencyResult Is Nothing Then
            CurrencyResult.Close()
            CurrencyResult = Nothing
        End If
        SqlString = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        SqlString = SqlString & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
        SqlString = SqlString & " FROM TCurrency "
        SqlString = SqlString & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        Dim MyRowCount As Integer

        Result = MDB.ExecuteQueryWithResult(SqlString, CurrencyResult, MyRowCount)
        If MyRowCount = 0 Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCurrency, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "FindFirsCurrency")
            If Not CurrencyResult Is Nothing Then
                CurrencyResult.Close()
                CurrencyResult = Nothing
            End If
            Result = False
        End If
        If Result Then InitCurrency(CurrencyResult, Currency)
        FindFirstCurrency = Result

    End Function
    ''' <summary>
    ''' Advances the cursor opened by FindFirstCurrency and fills Currency from the new row.
    ''' Reaching EOF closes and clears the cursor, so every later call returns False until
    ''' FindFirstCurrency runs again. Example: with three rows, FindFirst gives row 1, two FindNext
    ''' calls give rows 2 and 3, and a third FindNext returns False.
    ''' </summary>
    Public Function FindNextCurrency(ByRef Currency As GData.GCurrency) As Boolean

        Dim Result As Boolean = True

        If CurrencyResult Is Nothing Then
            Result = False
            Return Result
        End If
        ' The EOF guard keeps MoveNext from running past the end of the result set.
        If CurrencyResult.EOF = False Then CurrencyResult.MoveNext()

        If CurrencyResult.EOF Then
            Result = False
            CurrencyResult.Close()
            CurrencyResult = Nothing
        End If
        If Result Then InitCurrency(CurrencyResult, Currency)
        FindNextCurrency = Result

    End Function
    ''' <summary>
    ''' Appends the company's currencies, ordered by Code, to the caller's list without clearing it,
    ''' so Currencies must already exist and may already hold entries. Unlike the single lookups, an
    ''' empty result is success with nothing added.
    ''' </summary>
    Public Function FindAllCurrencies(ByVal CompanyCode As GBasic.GBString, ByRef Currencies As List(Of GData.GCurrency)) As Boolean
        Dim SqlString As String
        Dim Result As Boolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim Currency As New GData.GCurrency
        Dim MyRowCount As Integer

        Try
            SqlString = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
            SqlString = SqlString & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
            SqlString = SqlString & " FROM TCurrency "
            SqlString = SqlString & " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal
            SqlString = SqlString & " ORDER BY Code"
            Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
            If Result Then
                Do While MyResult.EOF = False
                    InitCurrency(MyResult, Currency)
                    Currencies.Add(Currency)
                    ' A fresh GCurrency is created after each Add because the list holds
                    ' references; refilling the same object would overwrite entries already added.
                    Currency = Nothing
                    Currency = New GData.GCurrency
                    MyResult.MoveNext()
                Loop
            End If
            FindAllCurrencies = Result
        Finally
            ' Runs in the Finally block, so the result set is closed even when reading a row
            ' throws; the exception still reaches the caller.
            If Not MyResult Is Nothing Then MyResult.Close()
        End Try
    End Function


    ''' <summary>
    ''' Looks up one currency by Code and CompanyCode. Zero or several matches record EFindCurrency
    ''' with the code and return False, leaving TCurrency untouched.
    ''' </summary>
    Public Function FindCurrency(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef TCurrency As GData.GCurrency) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        Dim MyResult As GMDBResultSet = Nothing

        SqlString = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        SqlString = SqlString & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
        SqlString = SqlString & " FROM TCurrency "
        SqlString = SqlString & " WHERE Code" & Code.VBtoSQLEgal
        SqlString = SqlString & " AND CompanyCode " & CompanyCode.VBtoSQLEgal

        Dim MyRowCount As Integer

        Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
        If Result Then
            If MyRowCount <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCurrency, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "FindCurrency", Code.Value)
                Result = False
            Else
                InitCurrency(MyResult, TCurrency)
            End If
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        FindCurrency = Result
    End Function
    ''' <summary>
    ''' Fills an existing GCurrency from the cursor's current row without moving it. The walk, the
    ''' list and collection builders and the single lookups all share it. A new column must
    ''' therefore be added here and to each SELECT that feeds it, since they all name their columns.
    ''' </summary>
    Private Sub InitCurrency(ByVal Result As GMDBResultSet, ByRef Currency As GData.GCurrency)
        Currency.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        Currency.Code.SQLToVB(Result.rdoColumns("Code").Value)
        Currency.CodeAlpha.SQLToVB(Result.rdoColumns("CodeAlpha").Value)
        Currency.Label.SQLToVB(Result.rdoColumns("Label").Value)
        Currency.CFormat.SQLToVB(Result.rdoColumns("Format").Value)
        ' CurrencyType and the two rounding rules take the raw column value with implicit
        ' conversion to their enum types, mirroring the CInt used when writing.
        Currency.CurrencyType = Result.rdoColumns("CurrencyType").Value
        Currency.CurrencyPrecision.SQLToVB(Result.rdoColumns("CurrencyPrecision").Value)
        Currency.CashPrecision.SQLToVB(Result.rdoColumns("CashPrecision").Value)
        Currency.BusinessRound.SQLToVB(Result.rdoColumns("BusinessRound").Value)
        Currency.BusinessRoundRule = Result.rdoColumns("BusinessRoundRule").Value
        Currency.CashRoundRule = Result.rdoColumns("CashRoundRule").Value
        Currency.CodeIso.SQLToVB(Result.rdoColumns("CodeIso").Value)
        Currency.WithBlank.SQLToVB(Result.rdoColumns("WithBlank").Value)
        Currency.ExternalRef.SQLToVB(Result.rdoColumns("ExternalRef").Value)
        Currency.SymbolFirst.SQLToVB(Result.rdoColumns("SymbolFirst").Value)
    End Sub
    ''' <summary>
    ''' Same exactly-one-row rule as FindCurrency, but keyed on CodeAlpha within one company.
    ''' </summary>
    Public Function FindCurrencyByCodeAlpha(ByVal CompanyCode As GBasic.GBString, ByVal CodeAlpha As GBasic.GBString, ByRef TCurrency As GData.GCurrency) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        Dim MyResult As GMDBResultSet = Nothing
        SqlString = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        SqlString = SqlString & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
        SqlString = SqlString & " FROM TCurrency "
        SqlString = SqlString & " WHERE CodeAlpha" & CodeAlpha.VBtoSQLEgal
        SqlString = SqlString & " AND CompanyCode " & CompanyCode.VBtoSQLEgal
        Dim MyRowCount As Integer
        Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
        If Result Then
            If MyRowCount <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCurrency, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "FindCurrency", CodeAlpha.Value)
                Result = False
            Else
                InitCurrency(MyResult, TCurrency)
            End If
        End If
        If Not MyResult Is Nothing Then MyResult.Close()
        FindCurrencyByCodeAlpha = Result
    End Function
    ''' <summary>
    ''' Searches CodeIso with no CompanyCode filter. The same ISO code configured in two companies
    ''' therefore yields two rows and the lookup fails with EFindCurrency.
    ''' </summary>
    Public Function FindCurrencyByCodeIso(ByVal CodeIso As GBasic.GBString, ByRef TCurrency As GData.GCurrency) As Boolean

        Dim SqlString As String
        Dim Result As Boolean = True
        Dim MyResult As GMDBResultSet = Nothing
        SqlString = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        SqlString = SqlString & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
        SqlString = SqlString & " FROM TCurrency "
        SqlString = SqlString & " WHERE CodeIso" & CodeIso.VBtoSQLEgal
        Dim MyRowCount As Integer
        Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
        If Result Then
            If MyRowCount <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCurrency, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CodeIso.Value)
                Result = False
            Else
                InitCurrency(MyResult, TCurrency)
            End If
        End If
        If Not MyResult Is Nothing Then MyResult.Close()
        FindCurrencyByCodeIso = Result
    End Function
    ''' <summary>
    ''' Follows the other ExternalRef searches: Nothing on a failed query, an empty collection when
    ''' nothing matches, and matches from every company.
    ''' </summary>
    Public Function FindCurrencyByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GCurrency)

        Dim SqlString As String
        Dim result As GMDBResultSet = Nothing
        Dim rowCount As Integer
        Dim currencies As GGenericCollection(Of GCurrency) = Nothing

        SqlString = " SELECT CompanyCode,Code,CodeAlpha,Label,Format,CurrencyType,CurrencyPrecision,"
        SqlString = SqlString & "CashPrecision,BusinessRound,BusinessRoundRule,CashRoundRule,CodeIso,WithBlank,ExternalRef,SymbolFirst"
        SqlString = SqlString & " FROM TCurrency "
        SqlString = SqlString & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        If MDB.ExecuteQueryWithResult(SqlString, result, rowCount) Then
            currencies = New GGenericCollection(Of GCurrency)
            While Not result.EOF
                Dim currency As New GCurrency
                InitCurrency(result, currency)
                currencies.Add(currency)
                result.MoveNext()
            End While
        End If

        If Not result Is Nothing Then result.Close()

        Return currencies

    End Function

    ' Tax

    Public Function AddNewTax(ByVal Tax As GTax, ByVal GCommit As Boolean) As Boolean

        ' Inserts only the tax header; its rates live in TaxPeriod rows written separately by
        ' AddNewPeriod.
        Dim SqlString As String
        Dim Result As Boolean = True

        SqlString = " Insert Into Tax (CompanyCode,Code,Label,FiscalId,ExternalRef)"
        SqlString = SqlString & " values (" & Tax.CompanyCode.VBtoSQL
        SqlString = SqlString & "," & Tax.Code.VBtoSQL
        SqlString = SqlString & "," & Tax.Label.VBtoSQL
        SqlString = SqlString & "," & Tax.FiscalId.VBtoSQL
        SqlString = SqlString & "," & Tax.ExternalRef.VBtoSQL
        SqlString = SqlString & ")"
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "AddNewTax"
            GDI.Error.Info = Tax.CompanyCode.Value & " " & Tax.Code.Value
        End If
        AddNewTax = Result
    End Function

    ''' <summary>
    ''' Adds one dated rate for the tax, filling the InternalRef column from GB.InternalRef as a
    ''' plain number and rendering StartDate for MDB.BaseType. Nothing here rejects a second period
    ''' with the same StartDate. FindTaxRate would then find two rows for that date and fail.
    ''' </summary>
    Public Function AddNewPeriod(ByVal Tax As GTax, ByVal StartDate As GBasic.GBDate, ByVal Rate_Renamed As GBasic.GBDouble, ByVal GCommit As Boolean) As Boolean

        Dim SqlString As String
        Dim InternalRef As Double
        Dim Result As Boolean = True

        InternalRef = GB.InternalRef
        SqlString = " Insert Into TaxPeriod (CompanyCode,InternalRef,Tax_Code,StartDate,Rate)"
        SqlString = SqlString & " values (" & Tax.CompanyCode.VBtoSQL
        SqlString = SqlString & "," & InternalRef
        SqlString = SqlString & "," & Tax.Code.VBtoSQL
        SqlString = SqlString & "," & StartDate.DateVBtoSQL(MDB.BaseType)
        SqlString = SqlString & "," & Rate_Renamed.VBtoSQL
        SqlString = SqlString & ")"
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "AddNewPeriod"
            GDI.Error.Info = Tax.CompanyCode.Value & " " & Tax.Code.Value
        End If
        AddNewPeriod = Result
    End Function

    ''' <summary>
    ''' Changes Label, FiscalId and ExternalRef of the tax keyed by CompanyCode and Code; its
    ''' periods are left as they are.
    ''' </summary>
    Public Function UpdateTax(ByVal Tax As GTax, ByVal GCommit As Boolean) As Boolean

        Dim SqlString As String
        Dim Result As Boolean = True

        SqlString = " UPDATE Tax SET Label = " & Tax.Label.VBtoSQL
        SqlString = SqlString & ",FiscalId=" & Tax.FiscalId.VBtoSQL
        SqlString = SqlString & ",ExternalRef=" & Tax.ExternalRef.VBtoSQL
        SqlString = SqlString & " WHERE CompanyCode" & Tax.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Code" & Tax.Code.VBtoSQLEgal
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "UpdateTax"
            GDI.Error.Info = Tax.CompanyCode.Value & " " & Tax.Code.Value
        End If
        UpdateTax = Result
    End Function

    ''' <summary>
    ''' Deletes the periods before the tax row in the same optional transaction, so no TaxPeriod row
    ''' is left naming a removed tax. If the period delete fails, the tax delete is skipped.
    ''' </summary>
    Public Function DeleteTax(ByVal Tax As GTax, ByVal GCommit As Boolean) As Boolean

        Dim SqlString As String
        Dim Result As Boolean = True
        SqlString = " DELETE FROM TaxPeriod "
        SqlString = SqlString & " WHERE CompanyCode" & Tax.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Tax_Code" & Tax.Code.VBtoSQLEgal
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        SqlString = "DELETE FROM Tax "
        SqlString = SqlString & " WHERE CompanyCode" & Tax.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Code" & Tax.Code.VBtoSQLEgal
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "DeleteTax"
            GDI.Error.Info = Tax.CompanyCode.Value & " " & Tax.Code.Value
        End If
        DeleteTax = Result

    End Function

    ''' <summary>
    ''' Exactly one row must match. Otherwise EFindTax is recorded with both codes joined, and Tax
    ''' keeps its previous contents.
    ''' </summary>
    Public Function FindTax(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Tax As GTax) As Boolean

        Dim SqlString As String
        Dim Result As Boolean = True
        Dim MyResult As GMDBResultSet = Nothing

        SqlString = " SELECT CompanyCode,Code,Label,FiscalId,ExternalRef"
        SqlString = SqlString & " FROM Tax "
        SqlString = SqlString & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Code" & Code.VBtoSQLEgal

        Dim MyRowCount As Integer

        Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
        If Result Then
            If MyRowCount <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindTax, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "FindTax", CompanyCode.Value + Code.Value)
                Result = False
            Else
                InitTax(MyResult, Tax)
            End If
        End If
        If Not MyResult Is Nothing Then MyResult.Close()
        FindTax = Result

    End Function

    ''' <summary>
    ''' Nothing on a failed query, an empty collection when no tax has this ExternalRef, and taxes
    ''' from any company otherwise.
    ''' </summary>
    Public Function FindTaxByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GTax)

        Dim SqlString As String
        Dim result As GMDBResultSet = Nothing
        Dim rowCount As Integer
        Dim taxes As GGenericCollection(Of GTax) = Nothing

        SqlString = " SELECT CompanyCode,Code,Label,FiscalId,ExternalRef"
        SqlString = SqlString & " FROM Tax "
        SqlString = SqlString & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        If MDB.ExecuteQueryWithResult(SqlString, result, rowCount) Then
            taxes = New GGenericCollection(Of GTax)
            While Not result.EOF
                Dim tax As New GTax
                InitTax(result, tax)
                taxes.Add(tax)
                result.MoveNext()
            End While
        End If

        If Not result Is Nothing Then result.Close()

        Return taxes


    End Function

    ''' <summary>
    ''' Copies the five Tax columns of the current row; periods are not loaded here, and
    ''' FindFirstTaxPeriod or FindTaxRate read them.
    ''' </summary>
    Private Sub InitTax(ByVal MyResult As GMDBResultSet, ByRef Tax As GTax)


        Tax.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Tax.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Tax.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        Tax.FiscalId.SQLToVB(MyResult.rdoColumns("FiscalId").Value)
        Tax.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)

    End Sub

    ''' <summary>
    ''' Removes every period of the tax but keeps the tax row itself; this is the same statement
    ''' DeleteTax runs before deleting the header.
    ''' </summary>
    Public Function DeleteAllPeriod(ByVal Tax As GTax, ByVal GCommit As Boolean) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        SqlString = " DELETE FROM TaxPeriod "
        SqlString = SqlString & " WHERE CompanyCode" & Tax.CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Tax_Code" & Tax.Code.VBtoSQLEgal
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "DeleteAllPeriod"
            GDI.Error.Info = Tax.CompanyCode.Value & " " & Tax.Code.Value
        End If
        DeleteAllPeriod = Result
    End Function

    ' Payment Type

    Public Function UpdatePaymentType(ByVal PaymentType As GPaymentType, ByVal GCommit As Boolean) As Boolean

        ' Rewrites every non-key column, SortOrder included. A caller holding an older SortOrder
        ' therefore overwrites the value UpdatePaymentTypeSortOrder stored. Tape, DisplayOrder and
        ' SortOrder are concatenated as plain numbers, while the boolean columns use MDB.BaseType.
        Dim SqlString As String
        Dim Result As Boolean = True
        SqlString = " UPDATE PaymentType SET "
        SqlString = SqlString & " Label = " & PaymentType.Label.VBtoSQL
        SqlString = SqlString & " ,PrincipalCurrency = " & PaymentType.PrincipalCurrency.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & " ,Sale = " & PaymentType.Sale.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & " ,DefaultCurrency_CompanyCode = " & PaymentType.DefaultCurrency_CompanyCode.VBtoSQL
        SqlString = SqlString & " ,DefaultCurrency = " & PaymentType.DefaultCurrency.VBtoSQL
        SqlString = SqlString & " ,SelectCurrency = " & PaymentType.SelectCurrency.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & " ,Tape = " & PaymentType.Tape
        SqlString = SqlString & " ,DisplayOrder = " & PaymentType.DisplayOrder
        SqlString = SqlString & " ,Cash = " & PaymentType.Cash.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & ",ExternalRef=" & PaymentType.ExternalRef.VBtoSQL
        SqlString = SqlString & ",SortOrder=" & PaymentType.SortOrder
        SqlString = SqlString & ",UseCashDrawer=" & PaymentType.UseCashDrawer.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & " WHERE Code" & PaymentType.Code.VBtoSQLEgal
        SqlString = SqlString & " AND CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "UpdatePaymentType"
            GDI.Error.Info = PaymentType.Code.Value
        End If
        UpdatePaymentType = Result
    End Function

    ''' <summary>
    ''' Numbers the listed payment types 1, 2, 3 and so on in list order, then gives every other
    ''' type of that company one shared next number. Example: a list of three types gets SortOrder
    ''' 1, 2 and 3, and all remaining types that the reset left at 0 get 4. The first failing update
    ''' stops the loop, skips the catch-all update, and passes False to EndTransaction when GCommit
    ''' is True.
    ''' </summary>
    Public Function UpdatePaymentTypeSortOrder(ByVal PaymentTypes As List(Of GData.GPaymentType), ByVal GCommit As Boolean) As Boolean

        Dim Result As Boolean = True
        Dim SqlString As String
        Dim Index As Long = 1
        Dim CompanyCode As New GBasic.GBString
        ' The reset clears SortOrder on every PaymentType row of the last listed item's company. It
        ' runs in its own transaction, which is finished before the one below is opened.
        If PaymentTypes.Count > 0 Then CompanyCode.Value = PaymentTypes(PaymentTypes.Count - 1).CompanyCode.Value
        If ResetPaymentTypeSortOrder(GCommit, CompanyCode) Then
            If GCommit Then Result = MDB.BeginTransaction
            For Each PaymentType As GData.GPaymentType In PaymentTypes
                SqlString = "UPDATE PaymentType SET"
                SqlString = SqlString & " SortOrder=" & Index
                SqlString = SqlString & " WHERE CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal
                SqlString = SqlString & " AND Code" & PaymentType.Code.VBtoSQLEgal
                If Result Then Result = MDB.ExecuteQuery(SqlString)
                ' After the loop, CompanyCode holds the last processed item's company, which
                ' selects the rows for the catch-all update below.
                CompanyCode.Value = PaymentType.CompanyCode.Value
                Index += 1
                If Not Result Then
                    GDI.Error.Class = "GMPayment"
                    GDI.Error.Method = "UpdatePaymentTypeSortOrder"
                    GDI.Error.Info = PaymentType.CompanyCode.Value & " " & PaymentType.Code.Value
                    Exit For
                End If
            Next
            ' Rows still at 0 are exactly those the reset cleared and the loop did not number,
            ' since each loop update writes a value of 1 or more.
            If Result Then
                SqlString = "UPDATE PaymentType SET"
                SqlString = SqlString & " SortOrder=" & Index
                SqlString = SqlString & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                SqlString = SqlString & " AND SortOrder=0"
                Result = MDB.ExecuteQuery(SqlString)
                If Not Result Then
                    GDI.Error.Class = "GMPayment"
                    GDI.Error.Method = "UpdatePaymentTypeSortOrder"
                    GDI.Error.Info = CompanyCode.Value
                End If
            End If
            If GCommit Then MDB.EndTransaction(Result)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Column list and value list are kept in the same order by hand. InitPaymentType reads these
    ''' columns back by name from SELECT * queries.
    ''' </summary>
    Public Function AddNewPaymentType(ByVal PaymentType As GData.GPaymentType, ByVal GCommit As Boolean) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        SqlString = " Insert into PaymentType "
        SqlString = SqlString & " (CompanyCode,Code,Label,Sale,PrincipalCurrency,DefaultCurrency_CompanyCode,DefaultCurrency,"
        SqlString = SqlString & "SelectCurrency,Tape,DisplayOrder,Cash,ExternalRef,SortOrder,UseCashDrawer) values "
        SqlString = SqlString & "  ( " & PaymentType.CompanyCode.VBtoSQL
        SqlString = SqlString & ",  " & PaymentType.Code.VBtoSQL
        SqlString = SqlString & " , " & PaymentType.Label.VBtoSQL
        SqlString = SqlString & " , " & PaymentType.Sale.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & " , " & PaymentType.PrincipalCurrency.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & " , " & PaymentType.DefaultCurrency_CompanyCode.VBtoSQL
        SqlString = SqlString & " , " & PaymentType.DefaultCurrency.VBtoSQL
        SqlString = SqlString & " , " & PaymentType.SelectCurrency.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & " , " & PaymentType.Tape
        SqlString = SqlString & " , " & PaymentType.DisplayOrder
        SqlString = SqlString & " , " & PaymentType.Cash.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & "," & PaymentType.ExternalRef.VBtoSQL
        SqlString = SqlString & "," & PaymentType.SortOrder
        SqlString = SqlString & "," & PaymentType.UseCashDrawer.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & " )"
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "AddNewPaymentType"
            GDI.Error.Info = PaymentType.Code.Value
        End If
        AddNewPaymentType = Result
    End Function

    ''' <summary>
    ''' Removes the PaymentTypeMoreInfo links first and the payment type second. The type row is
    ''' deleted only when the link delete succeeded, and both share the optional transaction.
    ''' </summary>
    Public Function DeletePaymentType(ByVal PaymentType As GData.GPaymentType, ByVal GCommit As Boolean) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then
            SqlString = "DELETE FROM PaymentTypeMoreInfo"
            SqlString = SqlString & " WHERE PaymentType_Code" & PaymentType.Code.VBtoSQLEgal
            SqlString = SqlString & " AND PaymentType_CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal
            Result = MDB.ExecuteQuery(SqlString)
        End If
        If Result Then
            SqlString = "DELETE FROM PaymentType"
            SqlString = SqlString & " WHERE Code" & PaymentType.Code.VBtoSQLEgal
            SqlString = SqlString & " AND CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal
            Result = MDB.ExecuteQuery(SqlString)
        End If
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "DeletePaymentType"
            GDI.Error.Info = PaymentType.Code.Value
        End If
        DeletePaymentType = Result
    End Function

    ''' <summary>
    ''' Sets SortOrder to 0. With CompanyCode left as Nothing, the default, the update has no WHERE
    ''' and touches every company's rows. UpdatePaymentTypeSortOrder treats 0 as the mark of a row
    ''' it has not numbered yet.
    ''' </summary>
    Public Function ResetPaymentTypeSortOrder(ByVal GCommit As Boolean, Optional ByVal CompanyCode As GBasic.GBString = Nothing) As Boolean
        Dim Result As Boolean = True

        Dim SqlString As String = "UPDATE PaymentType SET"
        SqlString = SqlString & " SortOrder=0"
        If CompanyCode IsNot Nothing Then SqlString = SqlString & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        If GCommit Then MDB.EndTransaction(Result)
        If Not Result Then
            GDI.Error.Class = "GMPayment"
            GDI.Error.Method = "ResetPaymentTypeSortOrder"
            GDI.Error.Info = String.Empty
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Always replaces the caller's collection with a new one, so the result is empty rather than
    ''' Nothing when the query fails or finds nothing. It matches on Label over all companies and
    ''' uses the query call that returns no row count, so only EOF drives the loop.
    ''' </summary>
    Public Function FindPaymentTypeListWithLabel(ByVal label As GBString, ByRef paymentTypeList As GData.GCollectionGPaymentType) As Boolean
        Dim SqlString As String
        Dim myResult As GMDBResultSet = Nothing
        Dim result As Boolean = True

        paymentTypeList = New GData.GCollectionGPaymentType

        SqlString = " SELECT * FROM PaymentType WHERE Label" & label.VBtoSQLEgal()

        result = MDB.ExecuteQueryWithResultNoNbr(SqlString, myResult)

        If result Then
            While Not myResult.EOF
                Dim paymentType As New GData.GPaymentType()
                InitPaymentType(myResult, paymentType)
                paymentTypeList.Add(paymentType)
                myResult.MoveNext()
            End While
        End If

        If Not myResult Is Nothing Then myResult.Close()

        Return result

    End Function

    ''' <summary>
    ''' Appends the company's payment types to an existing list in the order GDI.OrderByClause gives
    ''' for payment data; an empty result succeeds with nothing added.
    ''' </summary>
    Public Function FindAllPaymentTypes(ByVal CompanyCode As GBasic.GBString, ByRef PaymentTypes As List(Of GData.GPaymentType)) As Boolean
        Dim SqlString As String
        Dim Result As Boolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim PaymentType As New GData.GPaymentType
        Dim MyRowCount As Integer
        Try

            SqlString = " SELECT * FROM PaymentType"
            SqlString = SqlString & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            SqlString = SqlString & GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTPayment)
            Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
            If Result Then
                Do While MyResult.EOF = False
                    InitPaymentType(MyResult, PaymentType)
                    PaymentTypes.Add(PaymentType)
                    PaymentType = Nothing
                    ' A new GPaymentType per row keeps the list entries from all referring to one
                    ' refilled object.
                    PaymentType = New GData.GPaymentType
                    MyResult.MoveNext()
                Loop
            End If
            FindAllPaymentTypes = Result
        Finally
            If Not MyResult Is Nothing Then MyResult.Close()
        End Try
    End Function


    ''' <summary>
    ''' Exactly one row must match CompanyCode and Code; otherwise EFindPaymentType is recorded with
    ''' the code and PaymentType is left unchanged.
    ''' </summary>
    Public Function FindPaymentType(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef PaymentType As GData.GPaymentType) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        Dim MyResult As GMDBResultSet = Nothing

        SqlString = " SELECT * FROM PaymentType WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Code" & Code.VBtoSQLEgal

        Dim MyRowCount As Integer

        Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
        If Result Then
            If MyRowCount <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindPaymentType, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "FindPaymentType", Code.Value)
                Result = False
            Else
                InitPaymentType(MyResult, PaymentType)
            End If
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        FindPaymentType = Result
    End Function

    ''' <summary>
    ''' Nothing on a failed query, an empty collection when nothing matches, and payment types from
    ''' every company otherwise.
    ''' </summary>
    Public Function FindPaymentTypeByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GPaymentType)

        Dim SqlString As String
        Dim result As GMDBResultSet = Nothing
        Dim rowCount As Integer
        Dim paymentTypes As GGenericCollection(Of GPaymentType) = Nothing

        SqlString = " SELECT * FROM PaymentType WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        If MDB.ExecuteQueryWithResult(SqlString, result, rowCount) Then
            paymentTypes = New GGenericCollection(Of GPaymentType)
            While Not result.EOF
                Dim paymentType As New GPaymentType
                InitPaymentType(result, paymentType)
                paymentTypes.Add(paymentType)
                result.MoveNext()
            End While
        End If

        If Not result Is Nothing Then result.Close()

        Return paymentTypes

    End Function

    ''' <summary>
    ''' Opens PaymentTypeResult for the company's configuration code in OrderByClause order and
    ''' fills PaymentType from the first row. A zero-row result records EFindPaymentType, closes and
    ''' clears the cursor, and returns False.
    ''' </summary>
    Public Function FindFirstPaymentType(ByVal Company As GData.GCompany, ByVal WithSuppliers As Boolean, ByRef PaymentType As GData.GPaymentType) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        If Not PaymentTypeResult Is Nothing Then
            PaymentTypeResult.Close()
            PaymentTypeResult = Nothing
        End If
        SqlString = " SELECT * FROM PaymentType WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        SqlString = SqlString & GDI.OrderByClause(Company.Code, GDeclaration.EDataType.EDTPayment)

        Dim MyRowCount As Integer

        Result = MDB.ExecuteQueryWithResult(SqlString, PaymentTypeResult, MyRowCount)
        If MyRowCount = 0 Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindPaymentType, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "FindFirstPaymentType")
            If Not PaymentTypeResult Is Nothing Then
                PaymentTypeResult.Close()
                PaymentTypeResult = Nothing
            End If
            Result = False
        End If
        If Result Then InitPaymentType(PaymentTypeResult, PaymentType)
        FindFirstPaymentType = Result

    End Function

    ''' <summary>
    ''' Same cursor rules as FindNextCurrency: a cleared cursor or EOF gives False, and reaching EOF
    ''' closes and clears PaymentTypeResult.
    ''' </summary>
    Public Function FindNextPaymentType(ByRef PaymentType As GData.GPaymentType) As Boolean

        Dim Result As Boolean = True

        If PaymentTypeResult Is Nothing Then
            Result = False
            Return Result
        End If
        If PaymentTypeResult.EOF = False Then PaymentTypeResult.MoveNext()

        If PaymentTypeResult.EOF Then
            Result = False
            PaymentTypeResult.Close()
            PaymentTypeResult = Nothing
        End If
        If Result Then InitPaymentType(PaymentTypeResult, PaymentType)
        FindNextPaymentType = Result

    End Function

    ''' <summary>
    ''' Serves SELECT * queries, so every column named below must exist in the PaymentType table
    ''' itself. Booleans are read with MDB.BaseType, matching how the writers render them.
    ''' </summary>
    Private Sub InitPaymentType(ByVal Result As GMDBResultSet, ByRef PaymentType As GData.GPaymentType)

        PaymentType.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        PaymentType.Code.SQLToVB(Result.rdoColumns("Code").Value)
        PaymentType.Label.SQLToVB(Result.rdoColumns("Label").Value)
        PaymentType.DefaultCurrency_CompanyCode.SQLToVB(Result.rdoColumns("DefaultCurrency_CompanyCode").Value)
        PaymentType.DefaultCurrency.SQLToVB(Result.rdoColumns("DefaultCurrency").Value)
        PaymentType.PrincipalCurrency.SQLToVB(Result.rdoColumns("PrincipalCurrency").Value, MDB.BaseType)
        PaymentType.Sale.SQLToVB(Result.rdoColumns("Sale").Value, MDB.BaseType)
        PaymentType.SelectCurrency.SQLToVB(Result.rdoColumns("SelectCurrency").Value, MDB.BaseType)
        PaymentType.Cash.SQLToVB(Result.rdoColumns("Cash").Value, MDB.BaseType)
        ' Tape, DisplayOrder and SortOrder take the raw column values with implicit conversion to
        ' their field types, mirroring the plain numbers the writers concatenate.
        PaymentType.Tape = Result.rdoColumns("Tape").Value
        PaymentType.DisplayOrder = Result.rdoColumns("DisplayOrder").Value
        PaymentType.ExternalRef.SQLToVB(Result.rdoColumns("ExternalRef").Value)
        PaymentType.SortOrder = Result.rdoColumns("SortOrder").Value
        PaymentType.UseCashDrawer.SQLToVB(Result.rdoColumns("UseCashDrawer").Value, MDB.BaseType)

    End Sub

    ''' <summary>
    ''' Walks only payment types marked for sale, with its own cursor and the same zero-row and EOF
    ''' rules as FindFirstPaymentType.
    ''' </summary>
    Public Function FindFirstPaymentTypeToSale(ByVal Company As GData.GCompany, ByVal WithSuppliers As Boolean, ByVal WithoutContractCustomer As Boolean, ByRef PaymentType As GData.GPaymentType) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        Dim MyRowCount As Integer
        Dim Sale As New GBasic.GBBoolean
        Sale.Value = True

        If Not PaymentTypeToSaleResult Is Nothing Then
            PaymentTypeToSaleResult.Close()
            PaymentTypeToSaleResult = Nothing
        End If
        SqlString = " SELECT * FROM PaymentType "
        SqlString = SqlString & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        ' Sale is a GBBoolean set to True so the literal has the boolean form MDB.BaseType
        ' expects, the same form AddNewPaymentType writes.
        SqlString = SqlString & " AND Sale=" & Sale.VBtoSQL(MDB.BaseType)
        ' The excluded code comes from GDI.GDConfig.TermPayment_Code, and the condition is built
        ' by its VBtoSQLDiff.
        If WithoutContractCustomer Then
            SqlString = SqlString & " AND Code" & GDI.GDConfig.TermPayment_Code.VBtoSQLDiff
        End If


        ' When IsNewCashDesk is False the list is ordered by DisplayOrder; otherwise the
        ' OrderByClause ordering applies. FindPaymentTypeOrder reads DisplayOrder or SortOrder on
        ' the same flag.
        If Not IsNewCashDesk Then
            SqlString = SqlString & " ORDER BY DisplayOrder"
        Else
            SqlString = SqlString & GDI.OrderByClause(Company.Code, GDeclaration.EDataType.EDTPayment)
        End If

        Result = MDB.ExecuteQueryWithResult(SqlString, PaymentTypeToSaleResult, MyRowCount)
        If MyRowCount = 0 Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindPaymentToSale, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "FindFirstPaymentTypeToSale")
            If Not PaymentTypeToSaleResult Is Nothing Then
                PaymentTypeToSaleResult.Close()
                PaymentTypeToSaleResult = Nothing
            End If
            Result = False
        End If
        If Result Then InitPaymentType(PaymentTypeToSaleResult, PaymentType)
        FindFirstPaymentTypeToSale = Result

    End Function

    ''' <summary>
    ''' Advances the sale cursor. A cleared cursor or EOF returns False, and EOF also closes and
    ''' clears PaymentTypeToSaleResult.
    ''' </summary>
    Public Function FindNextPaymentTypeToSale(ByRef PaymentType As GData.GPaymentType) As Boolean

        Dim Result As Boolean = True

        If PaymentTypeToSaleResult Is Nothing Then
            Result = False
            Return Result
        End If
        If PaymentTypeToSaleResult.EOF = False Then PaymentTypeToSaleResult.MoveNext()

        If PaymentTypeToSaleResult.EOF Then
            Result = False
            PaymentTypeToSaleResult.Close()
            PaymentTypeToSaleResult = Nothing
        End If
        If Result Then InitPaymentType(PaymentTypeToSaleResult, PaymentType)
        FindNextPaymentTypeToSale = Result

    End Function

    ''' <summary>
    ''' Returns True only when exactly one row has this Tape and passes the VBtoSQLDiff condition on
    ''' Code. No match, several matches or a failed query all return False without recording an
    ''' error.
    ''' </summary>
    Public Function FindPaymentTypeTape(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Tape As Short) As Boolean
        Dim SqlString As String
        Dim Result As Boolean = True
        Dim MyResult As GMDBResultSet = Nothing

        SqlString = " SELECT * FROM PaymentType "
        SqlString = SqlString & " WHERE Tape=" & Tape
        SqlString = SqlString & " AND Code" & Code.VBtoSQLDiff

        Dim MyRowCount As Integer

        Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
        If Result Then
            If MyRowCount <> 1 Then
                Result = False
            End If
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        FindPaymentTypeTape = Result
    End Function

    ''' <summary>
    ''' Reads the highest DisplayOrder or SortOrder, depending on IsNewCashDesk, into the Byte
    ''' Dernum. With no rows the result is 0, so a caller numbering the next type from it gets 1.
    ''' Dernum is a Byte, so the stored maximum has to lie between 0 and 255. It is left untouched
    ''' when the query fails.
    ''' </summary>
    Public Function FindPaymentTypeOrder(ByRef Dernum As Byte) As Boolean
        Dim SqlString As String
        Dim MyResult As GMDBResultSet = Nothing
        If IsNewCashDesk = False Then
            SqlString = " SELECT MAX(DisplayOrder) AS M FROM PaymentType "
        Else
            SqlString = " SELECT MAX(SortOrder) AS M FROM PaymentType "
        End If

        Dim MyRowCount As Integer
        Dim Result As Boolean = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
        If Result Then
            ' MAX over an empty table yields one row holding NULL rather than no row, which
            ' IsDBNull catches.
            If MyRowCount = 1 AndAlso Not IsDBNull(MyResult.rdoColumns("M").Value) Then
                Dernum = MyResult.rdoColumns("M").Value
            Else
                Dernum = 0
            End If
        End If

        If Not MyResult Is Nothing Then MyResult.Close()
        FindPaymentTypeOrder = Result
    End Function

    ''' <summary>
    ''' Finds the rate in force on TDate: the subquery picks the latest StartDate not after TDate,
    ''' and the outer query reads that period's Rate. Example: with periods starting at S1 &lt; S2
    ''' and TDate between them, S1's rate is returned. A TDate before S1 makes the MAX NULL, so no
    ''' row matches, EFindTaxRate is recorded, TaxRate is set to 0 and False is returned.
    ''' </summary>
    Public Function FindTaxRate(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal TDate As GBasic.GBDate, ByRef TaxRate As GBasic.GBDouble) As Boolean

        Dim SqlString As String
        Dim Result As Boolean
        Dim MyResult As GMDBResultSet = Nothing
        Dim StartDate As New GBasic.GBDate

        StartDate.SetDateNull()

        SqlString = " SELECT Rate FROM TaxPeriod "
        SqlString = SqlString & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Tax_Code" & Code.VBtoSQLEgal
        SqlString = SqlString & " AND StartDate IN ( SELECT MAX(StartDate) FROM TaxPeriod "
        SqlString = SqlString & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Tax_Code" & Code.VBtoSQLEgal
        ' The <= comparison makes a period that starts exactly on TDate count as in force.
        SqlString = SqlString & " AND StartDate<=" & TDate.DateVBtoSQL(MDB.BaseType)
        SqlString = SqlString & " )"

        Dim MyRowCount As Integer

        Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
        If Result Then
            ' Two periods sharing the chosen StartDate return two rows and fail here like a
            ' missing period.
            If MyRowCount <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindTaxRate, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "FindTaxRate", Code.Value)
                TaxRate.Value = 0
                Result = False
            Else
                TaxRate.SQLToVB(MyResult.rdoColumns("Rate").Value)
            End If
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        FindTaxRate = Result

    End Function

    ''' <summary>
    ''' Finds a tax of the company that has any period with exactly this rate, compared for equality
    ''' in SQL. Zero matches record EFindTaxCode. With several matches the first row gives the code,
    ''' and the query sets no order, so which tax is returned is up to the database.
    ''' </summary>
    Public Function FindTaxCode(ByVal CompanyCode As GBasic.GBString, ByVal RateTax As Double, ByRef TaxCode As GBasic.GBString) As Boolean

        Dim SqlString As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim MyRowCount As Integer
        Dim Result As Boolean
        Dim Rate As New GBasic.GBDouble

        Result = True
        Rate.Value = RateTax
        SqlString = " SELECT T.Code FROM Tax AS T,TaxPeriod AS TP"
        SqlString = SqlString & " WHERE TP.CompanyCode" & CompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND T.CompanyCode=TP.CompanyCode"
        SqlString = SqlString & " AND T.Code=TP.Tax_Code"
        ' Rate wraps RateTax so that VBtoSQL renders it the same way stored rates are written.
        SqlString = SqlString & " AND TP.Rate=" & Rate.VBtoSQL

        Result = MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount)
        If Result Then
            If MyRowCount = 0 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindTaxCode, GBasic.GDeclaration.EErrorLevel.ELError, "GMPayment", "FindTaxCode", CStr(RateTax))
                Result = False
            Else
                TaxCode.SQLToVB(MyResult.rdoColumns("Code").Value)

            End If
        End If

        If Not MyResult Is Nothing Then MyResult.Close()

        FindTaxCode = Result

    End Function

    ''' <summary>
    ''' Opens TaxPeriodResult on the tax's periods in StartDate order and returns the earliest
    ''' StartDate and Rate. With zero rows it closes the cursor and returns False.
    ''' </summary>
    Public Function FindFirstTaxPeriod(ByVal TaxCompanyCode As GBasic.GBString, ByVal TaxCode As GBasic.GBString, ByRef StartDate As GBasic.GBDate, ByRef TaxRate As GBasic.GBDouble) As Boolean

        Dim SqlString As String
        Dim MyRowCount As Integer

        If Not TaxPeriodResult Is Nothing Then TaxPeriodResult.Close()
        SqlString = "SELECT StartDate,Rate"
        SqlString = SqlString & " FROM TaxPeriod"
        SqlString = SqlString & " WHERE CompanyCode" & TaxCompanyCode.VBtoSQLEgal
        SqlString = SqlString & " AND Tax_Code" & TaxCode.VBtoSQLEgal
        SqlString = SqlString & " ORDER BY StartDate"

        FindFirstTaxPeriod = MDB.ExecuteQueryWithResult(SqlString, TaxPeriodResult, MyRowCount)
        If MyRowCount = 0 Then
            If Not TaxPeriodResult Is Nothing Then TaxPeriodResult.Close()
            FindFirstTaxPeriod = False
        Else
            StartDate.SQLToVB(TaxPeriodResult.rdoColumns("StartDate").Value)
            TaxRate.SQLToVB(TaxPeriodResult.rdoColumns("Rate").Value)
        End If

    End Function

    ''' <summary>
    ''' Moves to the next period and returns its StartDate and Rate, or closes the cursor and
    ''' returns False at EOF. TaxPeriodResult is used without a Nothing check, so a call needs a
    ''' successful FindFirstTaxPeriod whose walk has not yet ended. Example: with periods P1 and P2,
    ''' FindFirst gives P1, FindNext gives P2, and the next FindNext returns False.
    ''' </summary>
    Public Function FindNextTaxPeriod(ByRef StartDate As GBasic.GBDate, ByRef TaxRate As GBasic.GBDouble) As Boolean

        FindNextTaxPeriod = True
        TaxPeriodResult.MoveNext()
        If TaxPeriodResult.EOF Then
            TaxPeriodResult.Close()
            FindNextTaxPeriod = False
        Else
            StartDate.SQLToVB(TaxPeriodResult.rdoColumns("StartDate").Value)
            TaxRate.SQLToVB(TaxPeriodResult.rdoColumns("Rate").Value)
        End If

    End Function

    ''' <summary>
    ''' Inserts one link row between a payment type and a more-info item, with its Obligatory flag
    ''' and MIOrder position. The row's own CompanyCode comes from GDI.CompanyCode, not from either
    ''' linked object. On failure it returns False without filling GDI.Error.
    ''' </summary>
    Public Function LinkMoreInfo(ByVal PaymentType As GPaymentType, ByVal MoreInfo As GData.GMoreInfo, ByVal Obligatory As GBBoolean, ByVal MIOrder As GBasic.GBInteger, ByVal GCommit As Boolean) As Boolean

        Dim Result As Boolean = True
        Dim SqlString As String

        SqlString = "INSERT INTO PaymentTypeMoreInfo (CompanyCode,PaymentType_CompanyCode,PaymentType_Code, MoreInfo_CompanyCode,"
        SqlString = SqlString & "MoreInfo_Code, Obligatory, MIOrder)"
        SqlString = SqlString & "VALUES (" & GDI.CompanyCode.VBtoSQL
        SqlString = SqlString & "," & PaymentType.CompanyCode.VBtoSQL
        SqlString = SqlString & "," & PaymentType.Code.VBtoSQL
        SqlString = SqlString & "," & MoreInfo.CompanyCode.VBtoSQL
        SqlString = SqlString & "," & MoreInfo.Code.VBtoSQL
        SqlString = SqlString & "," & Obligatory.VBtoSQL(MDB.BaseType)
        SqlString = SqlString & "," & MIOrder.VBtoSQL
        SqlString = SqlString & ")"

        If GCommit Then Result = MDB.BeginTransaction
        If Result Then
            Result = MDB.ExecuteQuery(SqlString)
        End If
        If GCommit Then MDB.EndTransaction(Result)
        LinkMoreInfo = Result

    End Function

    ''' <summary>
    ''' Removes every more-info link of the payment type, the same statement DeletePaymentType runs
    ''' first. Run with GCommit False before LinkMoreInfo calls, it lets one outer transaction cover
    ''' replacing the links.
    ''' </summary>
    Public Function DeleteAllLinkMoreInfo(ByVal PaymentType As GPaymentType, ByVal GCommit As Boolean) As Boolean

        Dim Result As Boolean
        Dim SqlString As String = "DELETE FROM PaymentTypeMoreInfo"
        SqlString = SqlString & " WHERE PaymentType_Code" & PaymentType.Code.VBtoSQLEgal
        SqlString = SqlString & " AND PaymentType_CompanyCode" & PaymentType.CompanyCode.VBtoSQLEgal

        Result = True
        If GCommit Then
            Result = MDB.BeginTransaction
        End If
        If Result Then Result = MDB.ExecuteQuery(SqlString)
        DeleteAllLinkMoreInfo = Result
        If GCommit Then
            MDB.EndTransaction(Result)
        End If
        DeleteAllLinkMoreInfo = Result
    End Function

    ''' <summary>
    ''' Applies the IBAN mod-97 check: the first four characters move to the end, letters become
    ''' two-digit numbers, and the digit string must leave remainder 1 when divided by 97. pKey is
    ''' ByRef and on return holds that digit string instead of the original text, so callers that
    ''' still need the input must keep a copy.
    ''' </summary>
    Public Function CheckIbanValidity(ByRef pKey As String) As Boolean
        Dim PModulo As String
        Dim PResult As Short
        Dim Pjj As Short
        Dim chrmodulo As String
        ' Example: AB12CDE becomes CDEAB12 after the rotation. UCase then makes lower-case letters
        ' convert the same way as capitals.
        PModulo = Mid(pKey, 5)
        PModulo = PModulo + Mid(pKey, 1, 4)
        PModulo = UCase(PModulo)


        pKey = ""


        For Pjj = 1 To Len(PModulo)
            chrmodulo = Mid(PModulo, Pjj, 1)
            If IsNumeric(chrmodulo) = False Then
                ' Letters map A to 10, B to 11 and so on, so each letter adds two digits. CDEAB12
                ' becomes 121314101112.
                PResult = Asc(chrmodulo) - Asc("A") + 10
                ' Str prefixes a space to a non-negative number, and Trim removes it before the
                ' digits are appended.
                pKey = pKey & Trim(Str(PResult))

            Else


                pKey = pKey & chrmodulo
            End If
        Next

        PModulo = pKey

        Dim pl As Short '  length
        Dim pk As Short

        pk = 1

        Dim pRest As Short = 0
        ' Divides the long digit string piece by piece so no intermediate value outgrows a Double.
        ' Each pass prefixes the previous remainder to the next chunk and keeps that value modulo
        ' 97.
        While Len(PModulo) > 0 And pk < Len(pKey) + 1

            ' Len of a Short variable returns its storage size of 2, not its digit count, so pl is
            ' 7 on every pass and each pass takes seven digits. Example: digits 12345678901234
            ' give 1234567 mod 97 = 48, then 488901234 mod 97 = 88, so the check returns False.
            pl = 9 - Len(pRest)
            ' Str's leading space is ignored by Val, so the prefix only contributes the
            ' remainder's digits.
            PModulo = Str(pRest) & Mid(pKey, pk, pl)

            pRest = Val(PModulo) Mod 97
            pk = pk + pl
        End While

        ' Only remainder 1 is valid; every other remainder, 0 included, returns False.
        If pRest = 1 Then
            CheckIbanValidity = True
        Else
            CheckIbanValidity = False
        End If
    End Function
    ''' <summary>
    ''' Checks that account number pKey is free for the account coded pCode. No Account row with
    ''' that Num, or exactly one whose Code equals pCode, returns True, which lets an account keep
    ''' its own number on update. Two or more rows, or a failed query, return False. The search
    ''' spans all companies.
    ''' </summary>
    Public Function IsASingleKey(ByVal pKey As GBString, ByVal pCode As GBString) As Boolean

        Dim SqlString As String
        Dim MyResult As GMDBResultSet = Nothing
        Dim MyRowCount As Integer


        SqlString = "SELECT * FROM Account WHERE Num" & pKey.VBtoSQLEgal
        If MDB.ExecuteQueryWithResult(SqlString, MyResult, MyRowCount) Then
            If MyRowCount = 0 Then
                IsASingleKey = True
            ElseIf MyRowCount = 1 Then
                ' Trim on both sides makes leading or trailing spaces irrelevant to the Code
                ' comparison.
                If Trim(MyResult.rdoColumns("Code").Value) = Trim(pCode.Value) Then
                    IsASingleKey = True
                Else
                    IsASingleKey = False

                End If
            Else
                IsASingleKey = False

            End If
            MyResult.Close()
        Else
            IsASingleKey = False
        End If
    End Function

    ''' <summary>
    ''' Codes passed with MyDomain to GDI.Error.Init, one per kind of failed lookup; EFindCurrency
    ''' also covers the exchange-rate lookup.
    ''' </summary>
    Private Enum Error_Renamed
        EFindAccount = 0
        EFindCurrency = 1
        EFindTax = 2
        EFindPaymentType = 3
        EFindTaxRate = 4
        EFindTaxCode = 5
        EFindPaymentToSale = 6
        EFindLinkMoreInfo = 7
    End Enum
End Class
