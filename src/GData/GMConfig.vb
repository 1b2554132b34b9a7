''' <summary>
''' Reads, rewrites and inserts the settings held in the Config table, mapping each column to the
''' matching member of a GConfig object. Find builds its SELECT from GetFieldList and hands the row
''' to InitWithResult, which converts each column back into the object; Update and AddNew build
''' their statements column by column from the object. With GCommit True both writers open and close
''' their own transaction on GGlobal.MDB; otherwise they run inside the caller's.
''' </summary>
Module GMConfig

    ''' <summary>
    ''' HACK PROVISOIRE
    ''' </summary>
    Public Function Find(ByRef Config As GConfig) As Boolean
        Dim mRs As GBasic.GMDBResultSet = Nothing
        Dim mQuery As String = "SELECT " & GetFieldList()
        Dim mCount As Long

        mQuery &= " FROM Config"

        ' VB's And evaluates both sides, so success needs the query to run and to return exactly
        ' one row; with zero or several rows Find returns False and leaves Config untouched.
        Find = GGlobal.MDB.ExecuteQueryWithResult(mQuery, mRs, mCount) And mCount = 1

        If Find Then
            ' InitWithResult fills the members of the existing object rather than replacing it,
            ' despite the ByRef parameter.
            InitWithResult(mRs, Config)
        End If

    End Function


    Public Function Update(ByVal Config As GData.GConfig, ByVal GCommit As Boolean) As Boolean
        Dim mQuery As String
        ' Starts True so that with GCommit False the statement runs without a transaction of its
        ' own; with GCommit True a failed BeginTransaction skips the statement.
        Update = True

        If GCommit Then
            Update = GGlobal.MDB.BeginTransaction
        End If

        If Update Then
            ' The statement has no WHERE clause, so it rewrites every row of Config, matching
            ' Find, which only accepts the table when it holds one row.
            mQuery = "UPDATE Config SET "
            mQuery &= "MainCurrency_CompanyCode=" & Config.MainCurrency_CompanyCode.VBtoSQL
            mQuery &= ",MainCurrency_Code=" & Config.MainCurrency_Code.VBtoSQL
            'NON_UTILISE
            mQuery &= ",TermPayment_CompanyCode=" & Config.TermPayment_CompanyCode.VBtoSQL
            mQuery &= ",TermPayment_Code=" & Config.TermPayment_Code.VBtoSQL
            'END NON_UTILISE
            mQuery &= ",CashPayment_CompanyCode=" & Config.CashPayment_CompanyCode.VBtoSQL
            mQuery &= ",CashPayment_Code=" & Config.CashPayment_Code.VBtoSQL
            ' Members converted with GGlobal.MDB.BaseType get the database kind so their SQL
            ' literal can be formatted for it; the code members take no argument.
            mQuery &= ",UseControlTicketNumber=" & Config.UseControlTicketNumber.VBtoSQL(GGlobal.MDB.BaseType)
            mQuery &= ",NewFontsCodingUnit=" & Config.NewFontsCodingUnit.VBtoSQL(GGlobal.MDB.BaseType)
            mQuery &= ",StartDate=" & Config.StartDate.DateVBtoSQL(GGlobal.MDB.BaseType)
            mQuery &= ",EndDate=" & Config.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
            mQuery &= ",BlockingReason_CompanyCode=" & Config.BlockingReason_CompanyCode.VBtoSQL
            mQuery &= ",BlockingReason_Code=" & Config.BlockingReason_Code.VBtoSQL
            mQuery &= ",SaleProfileWithInventory=" & Config.SaleProfileWithInventory.VBtoSQL(GGlobal.MDB.BaseType)
            mQuery &= ",EndValidityList_CompanyCode=" & Config.EndValidityList_CompanyCode.VBtoSQL
            mQuery &= ",EndValidityList_Code=" & Config.EndValidityList_Code.VBtoSQL
            ' FrenchFiscalRule is a plain value, not a GBasic wrapper, so it is wrapped in a new
            ' GBBoolean only to produce its SQL literal.
            mQuery &= ",FrenchFiscalRule=" & (New GBasic.GBBoolean(Config.FrenchFiscalRule)).VBtoSQL(GGlobal.MDB.BaseType)

            Update = GGlobal.MDB.ExecuteQuery(mQuery)
        End If

        If GCommit Then
            ' Runs even when BeginTransaction failed, passing False, so every begin is paired with
            ' an end carrying the final outcome.
            GGlobal.MDB.EndTransaction(Update)
        End If

    End Function

    '***********************
    Friend Function AddNew(ByVal Config As GData.GConfig, ByVal GCommit As Boolean) As Boolean
        Dim mQuery As String
        ' Same transaction pattern as Update: True by default, replaced by BeginTransaction's
        ' result when GCommit is set, then handed to EndTransaction.
        AddNew = True

        If GCommit Then
            AddNew = GGlobal.MDB.BeginTransaction
        End If

        If AddNew Then
            ' Columns and VALUES are matched by position, so adding or moving a column means
            ' changing both lists in the same order.
            mQuery = "INSERT INTO Config(MainCurrency_CompanyCode,MainCurrency_Code,TermPayment_CompanyCode,TermPayment_Code,"
            mQuery &= "CashPayment_CompanyCode,CashPayment_Code,UseControlTicketNumber,NewFontsCodingUnit,StartDate,EndDate,BlockingReason_CompanyCode,"
            mQuery &= "BlockingReason_Code,SaleProfileWithInventory,EndValidityList_CompanyCode,EndValidityList_Code, FrenchFiscalRule)"
            mQuery &= "VALUES (" & Config.MainCurrency_CompanyCode.VBtoSQL
            mQuery &= "," & Config.MainCurrency_Code.VBtoSQL
            mQuery &= "," & Config.TermPayment_CompanyCode.VBtoSQL
            mQuery &= "," & Config.TermPayment_Code.VBtoSQL
            mQuery &= "," & Config.CashPayment_CompanyCode.VBtoSQL
            mQuery &= "," & Config.CashPayment_Code.VBtoSQL
            mQuery &= "," & Config.UseControlTicketNumber.VBtoSQL(GGlobal.MDB.BaseType)
            mQuery &= "," & Config.NewFontsCodingUnit.VBtoSQL(GGlobal.MDB.BaseType)
            mQuery &= "," & Config.StartDate.DateVBtoSQL(GGlobal.MDB.BaseType)
            mQuery &= "," & Config.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
            mQuery &= "," & Config.BlockingReason_CompanyCode.VBtoSQL
            mQuery &= "," & Config.BlockingReason_Code.VBtoSQL
            mQuery &= "," & Config.SaleProfileWithInventory.VBtoSQL(GGlobal.MDB.BaseType)
            mQuery &= "," & Config.EndValidityList_CompanyCode.VBtoSQL
            mQuery &= "," & Config.EndValidityList_Code.VBtoSQL
            mQuery &= "," & (New GBasic.GBBoolean(Config.FrenchFiscalRule)).VBtoSQL(GGlobal.MDB.BaseType)
            mQuery &= ")"

            AddNew = GGlobal.MDB.ExecuteQuery(mQuery)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNew)
        End If


    End Function
    '***********************
    Private Function GetFieldList() As String
        ' InitWithResult reads columns by name, so every name it reads must appear in this list to
        ' be present in Find's result set.
        GetFieldList = "MainCurrency_CompanyCode,MainCurrency_Code,TermPayment_CompanyCode," & _
        "TermPayment_Code,CashPayment_CompanyCode,CashPayment_Code,UseControlTicketNumber,NewFontsCodingUnit," & _
        "StartDate,EndDate,BlockingReason_CompanyCode,BlockingReason_Code, SaleProfileWithInventory," & _
        "EndValidityList_CompanyCode,EndValidityList_Code,FrenchFiscalRule"
    End Function

    ''' <summary>
    ''' Config is a reference, so members set here are seen by Find's caller although the parameter
    ''' is ByVal.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByVal Config As GData.GConfig)
        Config.MainCurrency_CompanyCode.SQLToVB(result.rdoColumns("MainCurrency_CompanyCode"))
        Config.MainCurrency_Code.SQLToVB(result.rdoColumns("MainCurrency_Code"))
        Config.TermPayment_CompanyCode.SQLToVB(result.rdoColumns("TermPayment_CompanyCode"))
        Config.TermPayment_Code.SQLToVB(result.rdoColumns("TermPayment_Code"))
        Config.CashPayment_CompanyCode.SQLToVB(result.rdoColumns("CashPayment_CompanyCode"))
        Config.CashPayment_Code.SQLToVB(result.rdoColumns("CashPayment_Code"))
        Config.UseControlTicketNumber.SQLToVB(result.rdoColumns("UseControlTicketNumber"), GGlobal.MDB.BaseType)
        Config.NewFontsCodingUnit.SQLToVB(result.rdoColumns("NewFontsCodingUnit"), GGlobal.MDB.BaseType)
        Config.StartDate.SQLToVB(result.rdoColumns("StartDate"))
        Config.EndDate.SQLToVB(result.rdoColumns("EndDate"))

        'Ici il faut utiliser cette ecriture car dans le cas ou ces champs son NULL le SQLToVB numeric les met a 0
        Config.BlockingReason_CompanyCode.SQLToVB(result.rdoColumns("BlockingReason_CompanyCode").Value)
        Config.BlockingReason_Code.SQLToVB(result.rdoColumns("BlockingReason_Code").Value)
        Config.SaleProfileWithInventory.SQLToVB(result.rdoColumns("SaleProfileWithInventory"), GGlobal.MDB.BaseType)
        Config.EndValidityList_CompanyCode.SQLToVB(result.rdoColumns("EndValidityList_CompanyCode").Value)
        Config.EndValidityList_Code.SQLToVB(result.rdoColumns("EndValidityList_Code").Value)
        ' Mirrors the wrapping in Update and AddNew: the plain member is set from
        ' GBBoolean.ConvertFromSQL on the raw column value.
        Config.FrenchFiscalRule = GBasic.GBBoolean.ConvertFromSQL(result.rdoColumns("FrenchFiscalRule").Value)

    End Sub


End Module
