''' <summary>
''' Persists cash desks, cash desk models, cash desk types and their link tables by building SQL
''' text from the business objects and running it through MDB. Writers follow one pattern: with
''' GCommit true they open and close their own transaction, otherwise they run inside the caller's,
''' and on failure they tag GDI.Error with class, method and keys. InitCashDesk, InitCashDeskModel
''' and InitCashDeskType map rows back to objects, and the FindFirst/FindNext pairs share the
''' cursors MyCashDesks and MyCashDeskModels, so FindFirst must come first. ConnectCashDesk records
''' open desks and, when needed, has GetPrivileges rebuild a model's TmpCDM snapshot.
''' </summary>
Friend Class GMCashDesk
    ''' <summary>
    ''' Domain number given to GDI.Error.Init by the lookups that fail on a wrong row count;
    ''' FindCashDeskWithLockKey and GetCashdeskCode pass the literal 11 instead of this constant.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMCashDesk

    ''' <summary>
    ''' Result set kept open between FindFirstCashDesk and FindNextCashDesk. FindFirstCashDesk
    ''' closes any earlier one before replacing it, and it is Nothing when no walk is active or the
    ''' last FindFirstCashDesk found no row.
    ''' </summary>
    Private MyCashDesks As GBasic.GMDBResultSet
    ''' <summary>
    ''' Result set shared by FindFirstCashDeskModel and FindNextCashDeskModel;
    ''' FindFirstCashDeskModel assigns it on every call and sets it to Nothing when no model row is
    ''' found.
    ''' </summary>
    Private MyCashDeskModels As GBasic.GMDBResultSet

    '*****************************************************************************************
    'Business objects : CashDesk,Transimission
    '*****************************************************************************************
    Public Function AddNewCashDesk(ByVal CashDesk As GCashDesk, ByVal GCommit As Boolean) As Boolean
        ' Inserts one CashDesk row built from every mapped property. The column list and the
        ' VALUES list are positional, so a new column must go at the same position in both, and
        ' also into UpdateCashDesk and InitCashDesk, or it will be written but never updated or
        ' read back. Returns False when the transaction cannot open or the insert fails; GDI.Error
        ' then carries company, code and lock key.
        Dim st As String
        Dim bOk As Boolean
        Dim DTmp As GBasic.GBDate

        DTmp = New GBasic.GBDate
        bOk = True

        ' One timestamp serves both InsertDate and UpdateDate below, so a new row starts with the
        ' two dates equal.
        DTmp.Value = Now

        'creating an insert instruction
        st = " INSERT INTO CashDesk (CompanyCode,Code,Sale,Label,TicketMachine,LockKey,"
        st = st + "Calendar_CompanyCode,Calendar_Type,Calendar_Code,InsertDate,UpdateDate,"
        st = st + "CashDeskModel_CompanyCode,CashDeskModel_Code,"
        st = st + "AutomatUserCode,AutomatCaskDeskModelCode, APaymentType_CompanyCode,AutomatPaymentType,"
        st = st + "ACashPaymentType_CompanyCode, AutomatCashPaymentType, AutomatStopCashDeskHour, AutomatChangeValidityHour, "
        st = st + "AutomatSendTransactionsHour, AutomatMaxAmountPayment, AutomatLanguage1, AutomatLanguage2,"
        st = st + "AutomatLanguage3, AutomatLanguage4, AutomatLanguage5, AutomatLanguage6,"
        st = st + "AutomatType, AutomatReceiptRequired, AutomatForceDeposit, AutomatDisplayMode, AutomatRestartHour,AutomatDisplayTermAmount, "
        st = st + "AutomatSendOnDisk, AutomatStartHour,"
        st = st + "AReloadPGroup_CompanyCode,AutomatReloadPriceGroupCode, AExtensionPGroup_CompanyCode,AutomatExtensionPriceGroupCode,"
        st = st + "AReloadEnabled, AExtensionEnabled, APayLaterEnabled, APayLaterFilter_CompanyCode, APayLaterFilter_GroupType, APayLaterFilter_Code,"
        st = st + "AutoReceiveInventory, AutoSendShift, UseFtp,"
        st = st + "CashDeskType_Code, COrder,KeepPermissionData,ExternalRef,NetworkPath,SiteProfileCode)"
        ' Values follow the column order above one for one: CompanyCode, then Code, Sale, Label
        ' and so on down to SiteProfileCode.
        st = st & " VALUES (" & CashDesk.CompanyCode.VBtoSQL
        st = st & "," & CashDesk.Code.VBtoSQL
        ' Boolean-like wrappers take GGlobal.MDB.BaseType so their SQL literal matches the
        ' database in use; plain string wrappers call VBtoSQL without it.
        st = st & "," & CashDesk.Sale.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.Label.VBtoSQL
        st = st & "," & CashDesk.TicketMachine.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.lockKey.VBtoSQL
        st = st & "," & CashDesk.Calendar_CompanyCode.VBtoSQL
        st = st & "," & CashDesk.Calendar_Type.VBtoSQL
        st = st & "," & CashDesk.Calendar_Code.VBtoSQL
        ' The same DTmp value is formatted twice, once for InsertDate and once for UpdateDate.
        st = st & "," & DTmp.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & DTmp.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.CashDeskModel_CompanyCode.VBtoSQL
        st = st & "," & CashDesk.CashDeskModel_Code.VBtoSQL
        st = st & "," & CashDesk.AutomatUserCode.VBtoSQL
        st = st & "," & CashDesk.AutomatCaskDeskModelCode.VBtoSQL
        st = st & "," & CashDesk.APaymentType_CompanyCode.VBtoSQL
        st = st & "," & CashDesk.AutomatPaymentType.VBtoSQL
        st = st & "," & CashDesk.ACashPaymentType_CompanyCode.VBtoSQL
        st = st & "," & CashDesk.AutomatCashPaymentType.VBtoSQL
        ' Hour settings are written with DateTimeVBtoSQL and BaseType, like the row dates, and
        ' InitCashDesk reads them back with SQLToVB.
        st = st & "," & CashDesk.AutomatStopCashDeskHour.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.AutomatChangeValidityHour.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.AutomatSendTransactionsHour.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.AutomatMaxAmountPayment.VBtoSQL
        ' The six language fields and AutomatDisplayMode are written through CStr and not through
        ' VBtoSQL, so they go in unquoted; InitCashDesk reads them back by direct assignment.
        st = st & "," & CStr(CashDesk.AutomatLanguage1)
        st = st & "," & CStr(CashDesk.AutomatLanguage2)
        st = st & "," & CStr(CashDesk.AutomatLanguage3)
        st = st & "," & CStr(CashDesk.AutomatLanguage4)
        st = st & "," & CStr(CashDesk.AutomatLanguage5)
        st = st & "," & CStr(CashDesk.AutomatLanguage6)
        st = st & "," & CashDesk.AutomatType.VBtoSQL
        st = st & "," & CashDesk.AutomatReceiptRequired.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.AutomatForceDeposit.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CStr(CashDesk.AutomatDisplayMode)
        st = st & "," & CashDesk.AutomatRestartHour.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.AutomatDisplayTermAmount.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.AutomatSendOnDisk.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.AutomatStartHour.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.AReloadPGroup_CompanyCode.VBtoSQL
        st = st & "," & CashDesk.AutomatReloadPriceGroupCode.VBtoSQL
        st = st & "," & CashDesk.AExtensionPGroup_CompanyCode.VBtoSQL
        st = st & "," & CashDesk.AutomatExtensionPriceGroupCode.VBtoSQL
        st = st & "," & CashDesk.AReloadEnabled.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.AExtensionEnabled.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.APayLaterEnabled.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.APayLaterFilter_CompanyCode.VBtoSQL
        st = st & "," & CashDesk.APayLaterFilter_GroupType.VBtoSQL
        st = st & "," & CashDesk.APayLaterFilter_Code.VBtoSQL
        ' These three flags are plain values rather than wrapper objects, so the shared
        ' GBBoolean.VBtoSQL helper formats them; InitCashDesk reverses it with
        ' GBBoolean.ConvertFromSQL.
        st = st & "," & GBasic.GBBoolean.VBtoSQL(CashDesk.AutoReceiveInventory, GGlobal.MDB.BaseType)
        st = st & "," & GBasic.GBBoolean.VBtoSQL(CashDesk.AutoSendShift, GGlobal.MDB.BaseType)
        st = st & "," & GBasic.GBBoolean.VBtoSQL(CashDesk.UseFtp, GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.CashDeskType_Code.VBtoSQL
        ' The Order property is stored in the COrder column.
        st = st & "," & CashDesk.Order.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.KeepPermissionData.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDesk.ExternalRef.VBtoSQL
        st = st & "," & CashDesk.NetworkPath.VBtoSQL
        st = st & "," & CashDesk.SiteProfileCode.VBtoSQL
        st = st & ")"

        'execute the SQL instruction
        If GCommit Then
            ' With GCommit the method owns a transaction; if BeginTransaction fails, bOk turns
            ' False and the insert is skipped. Without GCommit the insert joins whatever
            ' transaction the caller has open, and the caller decides commit or rollback.
            bOk = MDB.BeginTransaction
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If
        If GCommit Then
            ' EndTransaction receives bOk, so the outcome follows the insert result; it is called
            ' even when BeginTransaction itself failed.
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            ' Tags the error with this class, method and the row's key values so the caller can
            ' report which desk failed.
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "AddNewCashDesk"
            GDI.Error.Info = CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value & " " & CashDesk.lockKey.Value
        End If

        AddNewCashDesk = bOk
    End Function

    ''' <summary>
    ''' Rewrites every mapped CashDesk column except InsertDate and the key columns CompanyCode and
    ''' Code, which only select the row, and sets UpdateDate to the current time. Transaction
    ''' handling and error tagging match AddNewCashDesk. A field added to the table needs a SET
    ''' entry here as well as in the insert and in InitCashDesk.
    ''' </summary>
    Public Function UpdateCashDesk(ByVal CashDesk As GCashDesk, ByVal GCommit As Boolean) As Boolean
        Dim st As String
        Dim bOk As Boolean
        Dim DTmp As GBasic.GBDate

        DTmp = New GBasic.GBDate
        bOk = True

        ' Only UpdateDate takes this timestamp; InsertDate keeps the value written at insert time.
        DTmp.Value = Now
        'creating an Update Setence
        st = " UPDATE CashDesk SET "
        st = st & " Sale = " & CashDesk.Sale.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", Label = " & CashDesk.Label.VBtoSQL
        st = st & ", TicketMachine = " & CashDesk.TicketMachine.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", LockKey = " & CashDesk.lockKey.VBtoSQL
        st = st & ", Calendar_CompanyCode = " & CashDesk.Calendar_CompanyCode.VBtoSQL
        st = st & ", Calendar_Type = " & CashDesk.Calendar_Type.VBtoSQL
        st = st & ", Calendar_Code = " & CashDesk.Calendar_Code.VBtoSQL
        st = st & ", UpdateDate = " & DTmp.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", CashDeskModel_CompanyCode = " & CashDesk.CashDeskModel_CompanyCode.VBtoSQL
        st = st & ", CashDeskModel_Code = " & CashDesk.CashDeskModel_Code.VBtoSQL
        st = st & ", AutomatUserCode=" & CashDesk.AutomatUserCode.VBtoSQL
        st = st & ", AutomatCaskDeskModelCode=" & CashDesk.AutomatCaskDeskModelCode.VBtoSQL
        st = st & ", APaymentType_CompanyCode=" & CashDesk.APaymentType_CompanyCode.VBtoSQL
        st = st & ", AutomatPaymentType=" & CashDesk.AutomatPaymentType.VBtoSQL
        st = st & ", ACashPaymentType_CompanyCode=" & CashDesk.ACashPaymentType_CompanyCode.VBtoSQL
        st = st & ", AutomatCashPaymentType=" & CashDesk.AutomatCashPaymentType.VBtoSQL
        st = st & ", AutomatStopCashDeskHour=" & CashDesk.AutomatStopCashDeskHour.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", AutomatChangeValidityHour=" & CashDesk.AutomatChangeValidityHour.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", AutomatSendTransactionsHour=" & CashDesk.AutomatSendTransactionsHour.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", AutomatMaxAmountPayment=" & CashDesk.AutomatMaxAmountPayment.VBtoSQL
        ' Languages are concatenated with & and no quoting, the same unquoted form the insert
        ' uses.
        st = st & ", AutomatLanguage1=" & CashDesk.AutomatLanguage1
        st = st & ", AutomatLanguage2=" & CashDesk.AutomatLanguage2
        st = st & ", AutomatLanguage3=" & CashDesk.AutomatLanguage3
        st = st & ", AutomatLanguage4=" & CashDesk.AutomatLanguage4
        st = st & ", AutomatLanguage5=" & CashDesk.AutomatLanguage5
        st = st & ", AutomatLanguage6=" & CashDesk.AutomatLanguage6
        st = st & ", AutomatType=" & CashDesk.AutomatType.VBtoSQL
        st = st & ", AutomatReceiptRequired=" & CashDesk.AutomatReceiptRequired.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", AutomatForceDeposit=" & CashDesk.AutomatForceDeposit.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", AutomatDisplayMode=" & CStr(CashDesk.AutomatDisplayMode)
        st = st & ", AutomatRestartHour=" & CashDesk.AutomatRestartHour.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", AutomatDisplayTermAmount=" & CashDesk.AutomatDisplayTermAmount.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", AutomatSendOnDisk=" & CashDesk.AutomatSendOnDisk.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", AutomatStartHour=" & CashDesk.AutomatStartHour.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", AReloadPGroup_CompanyCode=" & CashDesk.AReloadPGroup_CompanyCode.VBtoSQL
        st = st & ", AutomatReloadPriceGroupCode=" & CashDesk.AutomatReloadPriceGroupCode.VBtoSQL
        st = st & ", AExtensionPGroup_CompanyCode=" & CashDesk.AExtensionPGroup_CompanyCode.VBtoSQL
        st = st & ", AutomatExtensionPriceGroupCode=" & CashDesk.AutomatExtensionPriceGroupCode.VBtoSQL
        st = st & ", AReloadEnabled=" & CashDesk.AReloadEnabled.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", AExtensionEnabled=" & CashDesk.AExtensionEnabled.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", APayLaterEnabled=" & CashDesk.APayLaterEnabled.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", APayLaterFilter_CompanyCode=" & CashDesk.APayLaterFilter_CompanyCode.VBtoSQL
        st = st & ", APayLaterFilter_GroupType=" & CashDesk.APayLaterFilter_GroupType.VBtoSQL
        st = st & ", APayLaterFilter_Code=" & CashDesk.APayLaterFilter_Code.VBtoSQL
        st = st & ", CashDeskType_Code=" & CashDesk.CashDeskType_Code.VBtoSQL
        ' The Order property maps to COrder here too, so insert, update and read stay in step.
        st = st & ", COrder = " & CashDesk.Order.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", KeepPermissionData = " & CashDesk.KeepPermissionData.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ",ExternalRef=" & CashDesk.ExternalRef.VBtoSQL
        st = st & ",NetworkPath=" & CashDesk.NetworkPath.VBtoSQL
        st = st & ",SiteProfileCode=" & CashDesk.SiteProfileCode.VBtoSQL
        st = st & ",AutoReceiveInventory=" & GBasic.GBBoolean.VBtoSQL(CashDesk.AutoReceiveInventory, GGlobal.MDB.BaseType)
        st = st & ",AutoSendShift=" & GBasic.GBBoolean.VBtoSQL(CashDesk.AutoSendShift, GGlobal.MDB.BaseType)
        st = st & ",UseFtp=" & GBasic.GBBoolean.VBtoSQL(CashDesk.UseFtp, GGlobal.MDB.BaseType)
        ' The row is selected by both key columns; VBtoSQLEgal is appended straight after the
        ' column name, so it supplies the comparison together with the value.
        st = st & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        st = st & " AND Code" & CashDesk.Code.VBtoSQLEgal

        'execute the SQL instruction
        If GCommit Then
            bOk = MDB.BeginTransaction
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "UpdateCashDesk"
            GDI.Error.Info = CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value & " " & CashDesk.lockKey.Value
        End If

        UpdateCashDesk = bOk
    End Function

    ''' <summary>
    ''' Removes a cash desk and its dependents in four steps: sale profiles, the Transmission rows
    ''' where the desk is the slave (CompanyCode/Code), the CashDesk row, then CoderHeating rows.
    ''' Each step runs only if every earlier one succeeded, so the first failure skips the rest;
    ''' with GCommit the finished steps are then rolled back through EndTransaction(bOk), without it
    ''' the caller's transaction must handle them.
    ''' </summary>
    Public Function DeleteCashDesk(ByVal CashDesk As GCashDesk, ByVal GCommit As Boolean) As Boolean
        Dim st As String
        Dim bOk As Boolean

        bOk = True
        If GCommit Then
            bOk = MDB.BeginTransaction
        End If

        'Deleting Sale profiles
        st = " DELETE FROM CashDeskSaleProfile "
        ' CashDeskSaleProfile names the desk by CompanyCode and CashDesk_Code.
        st = st & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        st = st & " AND CashDesk_Code" & CashDesk.Code.VBtoSQLEgal

        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'Deleting Transmission
        st = " DELETE FROM Transmission "
        ' Only the desk's own links to its masters are removed; Transmission rows that name this
        ' desk in Master_CompanyCode/Master_Code remain.
        st = st & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        st = st & " AND Code" & CashDesk.Code.VBtoSQLEgal

        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'Deleting cash desk
        st = " DELETE FROM CashDesk "
        st = st & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        st = st & " AND Code" & CashDesk.Code.VBtoSQLEgal

        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'Deleting Coder Heating

        st = " DELETE FROM CoderHeating "
        ' CoderHeating uses the prefixed columns CashDesk_CompanyCode/CashDesk_Code; it is cleared
        ' after the CashDesk row, still inside the same bOk chain.
        st = st & " WHERE CashDesk_CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        st = st & " AND CashDesk_Code" & CashDesk.Code.VBtoSQLEgal

        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "DeleteCashDesk"
            GDI.Error.Info = CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value
        End If

        DeleteCashDesk = bOk

    End Function

    ''' <summary>
    ''' Finds the master of CashDesk for one transmission direction by joining Transmission, where
    ''' the desk is CompanyCode/Code with the given TFunction, to CashDesk on
    ''' Master_CompanyCode/Master_Code. Exactly one row is required: zero or several masters log
    ''' EFindMaster and return False, leaving MasterCashDesk untouched. On success MasterCashDesk is
    ''' filled in place by InitCashDesk, so the caller must pass an existing object.
    ''' </summary>
    Public Function FindMaster(ByVal CashDesk As GCashDesk, ByRef MasterCashDesk As GCashDesk, ByVal TFunction As GDeclaration.ETransmissionDirection) As Boolean
        Dim rs As GBasic.GMDBResultSet
        Dim st As String
        Dim bOk As Boolean
        Dim nbrRows As Integer

        bOk = True
        rs = Nothing

        st = " SELECT CD.* FROM CashDesk CD, Transmission T "
        st = st & " WHERE T.CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        st = st & " AND T.Code" & CashDesk.Code.VBtoSQLEgal
        ' TFunction is an enum and is concatenated as its integer value.
        st = st & " AND T.TFunction=" & TFunction
        st = st & " AND T.Master_CompanyCode=CD.CompanyCode"
        st = st & " AND T.Master_Code=CD.Code"

        ' nbrRows receives the row count, which decides below between failure and loading the
        ' master.
        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)

        If bOk Then
            If nbrRows <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindMaster, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "FindMaster", CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value & " " & TFunction, "", 0, "")

                bOk = False
            Else
                ' With exactly one row the cursor already sits on it, so InitCashDesk reads it
                ' without MoveNext.
                InitCashDesk(rs, MasterCashDesk)
            End If
        End If

        'close the resultset
        If Not rs Is Nothing Then
            ' The result set is closed whatever the row count; rs stays Nothing only when the
            ' query produced none.
            rs.Close()
        End If
        'check if the SQL instruction is well done
        FindMaster = bOk
    End Function

    ''' <summary>
    ''' Reverse of FindMaster: collects every desk whose Transmission row names MasterCashDesk as
    ''' master for the given direction. slaves is always replaced by a new collection, so a failed
    ''' query gives an empty collection and False, while a master without slaves gives an empty
    ''' collection and True.
    ''' </summary>
    Public Function FindSlaves(ByVal MasterCashDesk As GCashDesk, ByVal TFunction As GDeclaration.ETransmissionDirection, ByRef slaves As GCollectionGCashDesk) As Boolean
        Dim rs As GBasic.GMDBResultSet
        Dim st As String
        Dim bOk As Boolean
        Dim slave As GCashDesk
        Dim nbrRows As Integer

        bOk = True
        rs = Nothing
        slaves = New GCollectionGCashDesk

        st = " SELECT CD.* FROM CashDesk CD, Transmission T "
        st = st & " WHERE T.Master_CompanyCode" & MasterCashDesk.CompanyCode.VBtoSQLEgal
        st = st & " AND T.Master_Code" & MasterCashDesk.Code.VBtoSQLEgal
        st = st & " AND T.TFunction=" & TFunction
        ' The join now runs on the slave side, T.CompanyCode/T.Code, because the master is fixed
        ' by the filter above.
        st = st & " AND T.CompanyCode=CD.CompanyCode"
        st = st & " AND T.Code=CD.Code"

        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)

        If bOk Then
            While Not rs.EOF
                ' A fresh GCashDesk per row is needed because the collection keeps references;
                ' reusing one object would leave every entry pointing at the same desk.
                slave = New GCashDesk

                Call InitCashDesk(rs, slave)

                slaves.Add(slave)

                'Get next row on client
                rs.MoveNext()
            End While
            ' The result set is closed only inside If bOk; when the query fails no rows are read.
            rs.Close()
        End If

        FindSlaves = bOk
    End Function

    ''' <summary>
    ''' Adds one Transmission row saying CashDesk takes MasterCashDesk as its master in direction
    ''' TFunction. No existing link is looked for first, and nothing here stops a desk from getting
    ''' several masters for the same direction, which FindMaster would then report as an error.
    ''' </summary>
    Public Function LinkMaster(ByVal CashDesk As GCashDesk, ByVal MasterCashDesk As GCashDesk, ByVal TFunction As GDeclaration.ETransmissionDirection, ByVal GCommit As Boolean) As Boolean
        Dim st As String
        Dim bOk As Boolean

        bOk = True

        'creating an Insert statement
        st = " INSERT INTO Transmission(CompanyCode,Code,TFunction,Master_CompanyCode,Master_Code)"
        st = st & " VALUES (" & CashDesk.CompanyCode.VBtoSQL
        st = st & "," & CashDesk.Code.VBtoSQL
        ' The direction is written as the enum's integer value, matching the TFunction filters of
        ' the lookups.
        st = st & "," & TFunction
        st = st & "," & MasterCashDesk.CompanyCode.VBtoSQL
        st = st & "," & MasterCashDesk.Code.VBtoSQL
        st = st & ")"

        'execute the SQL Statement (open a transaction before)
        If GCommit Then
            bOk = MDB.BeginTransaction
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "LinkMaster"
            GDI.Error.Info = CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value
        End If

        LinkMaster = bOk
    End Function

    ''' <summary>
    ''' Removes every Transmission row where CashDesk is the slave, in all directions at once; links
    ''' where it is the master stay.
    ''' </summary>
    Public Function DeleteAllMasters(ByVal CashDesk As GCashDesk, ByVal GCommit As Boolean) As Boolean
        Dim st As String
        Dim bOk As Boolean

        bOk = True

        st = " DELETE FROM Transmission "
        st = st & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        st = st & " AND Code" & CashDesk.Code.VBtoSQLEgal

        If GCommit Then
            bOk = MDB.BeginTransaction
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "DeleteAllMasters"
            GDI.Error.Info = CashDesk.CompanyCode.Value & " " & CashDesk.Code.Value
        End If

        DeleteAllMasters = bOk

    End Function

    ''' <summary>
    ''' Loads the single desk of type "0-CEN" for the company into p_cashDesk through InitCashDesk.
    ''' Zero or more than one such desk logs EFindCentral and returns False. The result set is
    ''' closed inside the success branch, after either outcome of the row count test.
    ''' </summary>
    Public Function FindCentral(ByVal p_companyCode As GBasic.GBString, ByRef p_cashDesk As GCashDesk) As Boolean
        Dim m_rs As GBasic.GMDBResultSet = Nothing
        Dim m_nbrRows As Integer
        Dim m_st As String
        Dim m_bOk As Boolean
        Dim m_type As GBasic.GBString

        m_type = New GBasic.GBString
        m_bOk = True

        ' The type code is wrapped in a GBString so VBtoSQLEgal can format it like any other key.
        m_type.Value = "0-CEN"

        m_st = "SELECT * FROM CashDesk "
        m_st = m_st & " WHERE CompanyCode" & p_companyCode.VBtoSQLEgal
        m_st = m_st & " AND CashDeskType_Code" & m_type.VBtoSQLEgal

        m_bOk = MDB.ExecuteQueryWithResult(m_st, m_rs, m_nbrRows)

        If m_bOk Then
            If m_nbrRows <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCentral, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "FindCentral", p_companyCode.Value & " " & m_type.Value, "", 0, "")
                m_bOk = False
            Else
                Call InitCashDesk(m_rs, p_cashDesk)
            End If

            m_rs.Close()
        End If

        FindCentral = m_bOk
    End Function

    ''' <summary>
    ''' Key lookup on CompanyCode and Code. Zero rows and more than one row both log EFindCashDesk
    ''' and return False; only a single row fills CashDesk through InitCashDesk. The result set is
    ''' closed on every path where one was opened.
    ''' </summary>
    Public Function FindCashDesk(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef CashDesk As GCashDesk) As Boolean
        Dim MyResult As GBasic.GMDBResultSet
        Dim st As String
        Dim bOk As Boolean
        Dim nbrRows As Integer

        bOk = True
        MyResult = Nothing

        st = " SELECT * FROM CashDesk"
        st = st & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        st = st & " AND Code" & Code.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResult(st, MyResult, nbrRows)

        If bOk Then
            ' Several rows would mean duplicate keys; they are treated as an error rather than
            ' picking one.
            Select Case nbrRows
                Case 0
                    GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCashDesk, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "FindCashDesk", CompanyCode.Value & " " & Code.Value, "", 0, "")

                    bOk = False
                Case 1
                    InitCashDesk(MyResult, CashDesk)
                Case Else

                    GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCashDesk, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "FindCashDesk", CompanyCode.Value & " " & Code.Value, "", 0, "")

                    bOk = False
            End Select
        End If

        'close the resultset
        If Not MyResult Is Nothing Then
            MyResult.Close()
        End If

        'check if the SQL instruction is well done
        FindCashDesk = bOk
    End Function

    ''' <summary>
    ''' Starts a walk over all desks of a company. The previous MyCashDesks cursor is closed first,
    ''' so two walks never overlap, and the first row, if any, fills CashDesk. With no rows or a
    ''' failed query the cursor is closed and cleared, EFindFirstCashDesk is logged and False
    ''' returned, which also makes any later FindNextCashDesk return False. Usage: FindFirstCashDesk
    ''' once, then FindNextCashDesk until it returns False.
    ''' </summary>
    Public Function FindFirstCashDesk(ByVal CompanyCode As GBasic.GBString, ByRef CashDesk As GCashDesk) As Boolean
        Dim st As String
        Dim bOk As Boolean
        Dim nbrRows As Integer

        bOk = True
        'creating a SELECT SQL statement
        st = " SELECT * FROM CashDesk"
        st = st & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        'open another result set on client
        If Not MyCashDesks Is Nothing Then
            ' Closing before reassigning keeps a half-read earlier walk from leaving its result
            ' set open.
            MyCashDesks.Close()
            MyCashDesks = Nothing
        End If
        bOk = MDB.ExecuteQueryWithResult(st, MyCashDesks, nbrRows)
        ' And evaluates all three terms; nbrRows > 0 is what separates a company without desks
        ' from one with desks.
        If bOk And Not MyCashDesks Is Nothing And nbrRows > 0 Then
            'get the first row
            Call InitCashDesk(MyCashDesks, CashDesk)
        Else
            'error, no row created
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindFirstCashDesk, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "FindFirstCashDesk", CompanyCode.Value, "", 0, "")
            If Not MyCashDesks Is Nothing Then
                MyCashDesks.Close()
            End If
            MyCashDesks = Nothing
            bOk = False
        End If

        FindFirstCashDesk = bOk
    End Function

    'restore the CashDesk for the FindNextCashDesk function
    Public Function FindNextCashDesk(ByRef CashDesk As GCashDesk) As Boolean
        ' Advances the shared cursor one row and fills CashDesk from it. Returns False when no
        ' walk is active, when the cursor is already past the end, or when the move reaches the
        ' end, which leaves it at EOF so every further call also returns False. Example: with two
        ' desks, FindFirstCashDesk yields desk 1, the first FindNextCashDesk desk 2, the second
        ' FindNextCashDesk False.
        Dim bOk As Boolean

        bOk = False

        ' AndAlso keeps EOF from being read on a Nothing cursor.
        If Not MyCashDesks Is Nothing AndAlso Not MyCashDesks.EOF Then
            'get the next row on client
            MyCashDesks.MoveNext()

            'if no eof
            If Not MyCashDesks.EOF Then
                Call InitCashDesk(MyCashDesks, CashDesk)
                bOk = True
            End If
        End If
        'check if the SQL instruction is well done
        FindNextCashDesk = bOk
    End Function

    ''' <summary>
    ''' Looks up a desk by lock key across all companies, since no CompanyCode filter is applied.
    ''' Exactly one match is required; none or several log EFindCashDeskWithLockKey and return
    ''' False. The shared GBString.VBtoSQLEgal formats the key because it arrives as a plain String.
    ''' </summary>
    Public Function FindCashDeskWithLockKey(ByVal lockKey As String, ByRef CashDesk As GCashDesk) As Boolean
        Dim MyResult As GBasic.GMDBResultSet
        Dim st As String
        Dim bOk As Boolean
        Dim nbrRows As Integer

        bOk = True
        MyResult = Nothing

        'creating a SQL statement
        st = " SELECT * FROM CashDesk"
        st = st & " WHERE LockKey" & GBasic.GBString.VBtoSQLEgal(lockKey)

        'execute the SQL instruction
        bOk = MDB.ExecuteQueryWithResult(st, MyResult, nbrRows)

        'check the end of the instruction
        If bOk Then
            Select Case nbrRows
                Case 0
                    GDI.Error.Init(MMessage, 11, Error_Renamed.EFindCashDeskWithLockKey, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "FindCashDeskWithLockKey", lockKey, "", 0, "")
                    bOk = False
                Case 1
                    InitCashDesk(MyResult, CashDesk)
                Case Else
                    GDI.Error.Init(MMessage, 11, Error_Renamed.EFindCashDeskWithLockKey, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "FindCashDeskWithLockKey", lockKey, "", 0, "")
                    bOk = False
            End Select
        End If

        ' The result set is closed whether one, none or several rows came back.
        If Not MyResult Is Nothing Then
            MyResult.Close()
        End If

        'check if the SQL instruction is well done
        FindCashDeskWithLockKey = bOk
    End Function

    ''' <summary>
    ''' Returns every desk whose ExternalRef matches, across companies. A failed query returns
    ''' Nothing, while a successful query without match returns an empty collection, so callers must
    ''' test for Nothing before using Count.
    ''' </summary>
    Public Function FindCashDeskByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GCashDesk)
        Dim st As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbr As Integer
        Dim out As GBasic.GGenericCollection(Of GCashDesk) = Nothing
        Dim cash As GCashDesk

        st = " SELECT * FROM CashDesk"
        st &= " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal
        If MDB.ExecuteQueryWithResult(st, rs, nbr) Then
            out = New GBasic.GGenericCollection(Of GCashDesk)
            ' Each row gets its own GCashDesk because the collection keeps references to the
            ' objects added.
            While Not rs.EOF
                cash = New GCashDesk
                InitCashDesk(rs, cash)
                out.Add(cash)
                rs.MoveNext()
            End While
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        Return out
    End Function

#Region "CashDesk privates functions"

    'init a CashDesk from a resultset
    Private Sub InitCashDesk(ByVal MyResult As GBasic.GMDBResultSet, ByRef CashDesk As GCashDesk)
        ' Copies every CashDesk column of the current row into the given object without moving the
        ' cursor, so callers control MoveNext. All names read here must be present in the result
        ' set, which is why callers select * or CD.*. Wrapper properties convert through SQLToVB,
        ' booleans with BaseType; a few fields take the raw column value.
        CashDesk.CompanyCode.SQLToVB((MyResult.rdoColumns("CompanyCode").Value))
        CashDesk.Code.SQLToVB((MyResult.rdoColumns("Code").Value))
        CashDesk.Label.SQLToVB((MyResult.rdoColumns("Label").Value))
        CashDesk.InsertDate.SQLToVB((MyResult.rdoColumns("InsertDate").Value))
        CashDesk.UpdateDate.SQLToVB((MyResult.rdoColumns("UpdateDate").Value))
        CashDesk.Sale.SQLToVB((MyResult.rdoColumns("Sale").Value), GGlobal.MDB.BaseType)
        CashDesk.TicketMachine.SQLToVB((MyResult.rdoColumns("TicketMachine").Value), GGlobal.MDB.BaseType)
        CashDesk.lockKey.SQLToVB((MyResult.rdoColumns("LockKey").Value))
        CashDesk.Calendar_CompanyCode.SQLToVB((MyResult.rdoColumns("Calendar_CompanyCode").Value))
        CashDesk.Calendar_Type.SQLToVB((MyResult.rdoColumns("Calendar_Type").Value))
        CashDesk.Calendar_Code.SQLToVB((MyResult.rdoColumns("Calendar_Code").Value))
        CashDesk.CashDeskModel_Code.SQLToVB((MyResult.rdoColumns("CashDeskModel_Code").Value))
        CashDesk.CashDeskModel_CompanyCode.SQLToVB((MyResult.rdoColumns("CashDeskModel_CompanyCode").Value))
        CashDesk.AutomatUserCode.SQLToVB((MyResult.rdoColumns("AutomatUserCode").Value))
        CashDesk.AutomatCaskDeskModelCode.SQLToVB((MyResult.rdoColumns("AutomatCaskDeskModelCode").Value))
        CashDesk.APaymentType_CompanyCode.SQLToVB((MyResult.rdoColumns("APaymentType_CompanyCode").Value))
        CashDesk.AutomatPaymentType.SQLToVB((MyResult.rdoColumns("AutomatPaymentType").Value))
        CashDesk.ACashPaymentType_CompanyCode.SQLToVB((MyResult.rdoColumns("ACashPaymentType_CompanyCode").Value))
        CashDesk.AutomatCashPaymentType.SQLToVB((MyResult.rdoColumns("AutomatCashPaymentType").Value))
        CashDesk.AutomatStopCashDeskHour.SQLToVB((MyResult.rdoColumns("AutomatStopCashDeskHour").Value))
        CashDesk.AutomatChangeValidityHour.SQLToVB((MyResult.rdoColumns("AutomatChangeValidityHour").Value))
        CashDesk.AutomatSendTransactionsHour.SQLToVB((MyResult.rdoColumns("AutomatSendTransactionsHour").Value))
        CashDesk.AutomatMaxAmountPayment.SQLToVB((MyResult.rdoColumns("AutomatMaxAmountPayment").Value))
        ' Assigned directly from the column value, the counterpart of the unquoted CStr writes in
        ' AddNewCashDesk and UpdateCashDesk.
        CashDesk.AutomatLanguage1 = MyResult.rdoColumns("AutomatLanguage1").Value
        CashDesk.AutomatLanguage2 = MyResult.rdoColumns("AutomatLanguage2").Value
        CashDesk.AutomatLanguage3 = MyResult.rdoColumns("AutomatLanguage3").Value
        CashDesk.AutomatLanguage4 = MyResult.rdoColumns("AutomatLanguage4").Value
        CashDesk.AutomatLanguage5 = MyResult.rdoColumns("AutomatLanguage5").Value
        CashDesk.AutomatLanguage6 = MyResult.rdoColumns("AutomatLanguage6").Value
        CashDesk.AutomatType.SQLToVB((MyResult.rdoColumns("AutomatType").Value))
        CashDesk.AutomatReceiptRequired.SQLToVB((MyResult.rdoColumns("AutomatReceiptRequired").Value), GGlobal.MDB.BaseType)
        CashDesk.AutomatForceDeposit.SQLToVB((MyResult.rdoColumns("AutomatForceDeposit").Value), GGlobal.MDB.BaseType)
        ' AutomatDisplayMode is read the same direct way as the languages.
        CashDesk.AutomatDisplayMode = MyResult.rdoColumns("AutomatDisplayMode").Value
        CashDesk.AutomatRestartHour.SQLToVB((MyResult.rdoColumns("AutomatRestartHour").Value))
        CashDesk.AutomatDisplayTermAmount.SQLToVB((MyResult.rdoColumns("AutomatDisplayTermAmount").Value), GGlobal.MDB.BaseType)
        CashDesk.AutomatSendOnDisk.SQLToVB((MyResult.rdoColumns("AutomatSendOnDisk").Value), GGlobal.MDB.BaseType)
        CashDesk.AutomatStartHour.SQLToVB((MyResult.rdoColumns("AutomatStartHour").Value))
        CashDesk.AReloadPGroup_CompanyCode.SQLToVB((MyResult.rdoColumns("AReloadPGroup_CompanyCode").Value))
        CashDesk.AutomatReloadPriceGroupCode.SQLToVB((MyResult.rdoColumns("AutomatReloadPriceGroupCode").Value))
        CashDesk.AExtensionPGroup_CompanyCode.SQLToVB((MyResult.rdoColumns("AExtensionPGroup_CompanyCode").Value))
        CashDesk.AutomatExtensionPriceGroupCode.SQLToVB((MyResult.rdoColumns("AutomatExtensionPriceGroupCode").Value))
        CashDesk.CashDeskType_Code.SQLToVB((MyResult.rdoColumns("CashDeskType_Code").Value))
        ' The COrder column fills the Order property, mirroring insert and update.
        CashDesk.Order.SQLToVB((MyResult.rdoColumns("COrder").Value), GGlobal.MDB.BaseType)
        ' KeepPermissionData is set through its Value property rather than SQLToVB, so the column
        ' value is assigned as is.
        CashDesk.KeepPermissionData.Value = MyResult.rdoColumns("KeepPermissionData").Value
        CashDesk.ExternalRef.SQLToVB((MyResult.rdoColumns("ExternalRef").Value))
        CashDesk.NetworkPath.SQLToVB((MyResult.rdoColumns("NetworkPath").Value))
        CashDesk.SiteProfileCode.SQLToVB((MyResult.rdoColumns("SiteProfileCode").Value))

        CashDesk.AReloadEnabled.SQLToVB((MyResult.rdoColumns("AReloadEnabled").Value))
        CashDesk.AExtensionEnabled.SQLToVB((MyResult.rdoColumns("AExtensionEnabled").Value))
        CashDesk.APayLaterEnabled.SQLToVB((MyResult.rdoColumns("APayLaterEnabled").Value))

        CashDesk.APayLaterFilter_CompanyCode.SQLToVB((MyResult.rdoColumns("APayLaterFilter_CompanyCode").Value))
        CashDesk.APayLaterFilter_GroupType.SQLToVB((MyResult.rdoColumns("APayLaterFilter_GroupType").Value))
        CashDesk.APayLaterFilter_Code.SQLToVB((MyResult.rdoColumns("APayLaterFilter_Code").Value))
        ' These plain flags are decoded by GBBoolean.ConvertFromSQL, the counterpart of
        ' GBBoolean.VBtoSQL used when writing them.
        CashDesk.AutoReceiveInventory = GBasic.GBBoolean.ConvertFromSQL(MyResult.rdoColumns("AutoReceiveInventory").Value)
        CashDesk.AutoSendShift = GBasic.GBBoolean.ConvertFromSQL(MyResult.rdoColumns("AutoSendShift").Value)
        CashDesk.UseFtp = GBasic.GBBoolean.ConvertFromSQL(MyResult.rdoColumns("UseFtp").Value)
    End Sub

#End Region

    '*****************************************************************************************
    'Business objects : CashDeskModel,CashDeskMoelAPrivilege
    '*****************************************************************************************
    Public Function AddNewCashDeskModel(ByVal CashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
        ' Inserts a CashDeskModel row with InsertDate and UpdateDate both set to the current time.
        ' Column and value lists are positional. A new column must also be added to
        ' UpdateCashDeskModel, InitCashDeskModel and the SELECT lists of the model lookups, which
        ' name their columns instead of using *.
        Dim st As String
        Dim bOk As Boolean
        Dim DTmp As GBasic.GBDate

        DTmp = New GBasic.GBDate
        bOk = True

        DTmp.Value = Now
        'creating an insert instruction
        st = " INSERT INTO CashDeskModel (CompanyCode,Code,Label,Password,Valid,InsertDate,UpdateDate,"
        st = st + "Calendar_CompanyCode,Calendar_Code,Calendar_Type,Account_CompanyCode,Account_Code,Geographic,LockContractCustomer,ExternalRef,SortOrder) "

        st = st & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
        st = st & "," & CashDeskModel.Code.VBtoSQL
        st = st & "," & CashDeskModel.Label.VBtoSQL
        st = st & "," & CashDeskModel.Password.VBtoSQL
        st = st & "," & CashDeskModel.Valid.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & DTmp.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & DTmp.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDeskModel.Calendar_CompanyCode.VBtoSQL
        st = st & "," & CashDeskModel.Calendar_Code.VBtoSQL
        st = st & "," & CashDeskModel.Calendar_Type.VBtoSQL
        st = st & "," & CashDeskModel.Account_CompanyCode.VBtoSQL
        st = st & "," & CashDeskModel.Account_Code.VBtoSQL
        st = st & "," & CashDeskModel.Geographic.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDeskModel.LockContractCustomer.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & CashDeskModel.ExternalRef.VBtoSQL
        ' SortOrder is written unquoted through CStr; InitCashDeskModel reads it back by direct
        ' assignment.
        st = st & "," & CStr(CashDeskModel.SortOrder)
        st = st & ")"

        'execute the SQL instruction
        If GCommit Then
            bOk = MDB.BeginTransaction
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "AddNewCashDeskModel"
            GDI.Error.Info = CashDeskModel.CompanyCode.Value & " " & CashDeskModel.Code.Value
        End If

        AddNewCashDeskModel = bOk
    End Function

    ''' <summary>
    ''' Rewrites all non-key model columns and sets UpdateDate to now; InsertDate, CompanyCode and
    ''' Code are left as they are. SortOrder is overwritten with the object's value, so an object
    ''' read before a call to UpdateCashDeskModelSortOrder puts the old position back.
    ''' </summary>
    Public Function UpdateCashDeskModel(ByVal CashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
        Dim st As String
        Dim bOk As Boolean
        Dim DTmp As GBasic.GBDate

        DTmp = New GBasic.GBDate
        bOk = True
        DTmp.Value = Now
        'creating an UPDATE instruction
        st = " UPDATE CashDeskModel SET "
        st = st & " Label = " & CashDeskModel.Label.VBtoSQL
        st = st & ", UpdateDate = " & DTmp.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", Password = " & CashDeskModel.Password.VBtoSQL
        st = st & ", Valid = " & CashDeskModel.Valid.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", Calendar_CompanyCode = " & CashDeskModel.Calendar_CompanyCode.VBtoSQL
        st = st & ", Calendar_Code = " & CashDeskModel.Calendar_Code.VBtoSQL
        st = st & ", Calendar_Type = " & CashDeskModel.Calendar_Type.VBtoSQL
        st = st & ", Account_CompanyCode = " & CashDeskModel.Account_CompanyCode.VBtoSQL
        st = st & ", Account_Code= " & CashDeskModel.Account_Code.VBtoSQL
        st = st & ", Geographic= " & CashDeskModel.Geographic.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ", LockContractCustomer= " & CashDeskModel.LockContractCustomer.VBtoSQL(GGlobal.MDB.BaseType)
        st = st & ",ExternalRef=" & CashDeskModel.ExternalRef.VBtoSQL
        st = st & ",SortOrder=" & CStr(CashDeskModel.SortOrder)
        st = st & " WHERE CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
        st = st & " AND Code" & CashDeskModel.Code.VBtoSQLEgal

        'execute the SQL instruction
        If GCommit Then
            bOk = MDB.BeginTransaction
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "UpdateCashDeskModel"
            GDI.Error.Info = CashDeskModel.CompanyCode.Value & " " & CashDeskModel.Code.Value
        End If

        UpdateCashDeskModel = bOk
    End Function

    ''' <summary>
    ''' Numbers the listed models 1, 2, 3 and so on in list order, then gives every other model of
    ''' the same company one shared next number. Example: company C has models A, B, X and D and the
    ''' list is [X, A]; the reset puts all four at 0, X becomes 1, A becomes 2, and the final UPDATE
    ''' moves B and D, still at 0, to 3.
    ''' </summary>
    Public Function UpdateCashDeskModelSortOrder(ByVal CashDeskModels As List(Of GCashDeskModel), ByVal GCommit As Boolean) As Boolean
        Dim bOk As Boolean = False
        Dim st As String

        ' Long counter starting at 1; after the loop it holds the list count plus 1, the number
        ' given to the models not listed.
        Dim newSortValue As Long = 1
        Dim tmpCompanyCode As GBasic.GBString = New GBasic.GBString

        ' The reset clears SortOrder for every model of the last listed model's company. With
        ' GCommit it commits in its own transaction before the one below opens, so a later failure
        ' leaves those zeros in place.
        If CashDeskModels.Count > 0 Then tmpCompanyCode.Value = CashDeskModels(CashDeskModels.Count - 1).CompanyCode.Value
        ' If the reset fails nothing else runs: bOk stays False and no transaction is opened here.
        If ResetCashDeskModelSortOrder(GCommit, tmpCompanyCode) Then
            bOk = True
            If GCommit Then
                bOk = MDB.BeginTransaction()
            End If

            ' Each UPDATE runs only while every earlier one succeeded; the first failure tags
            ' GDI.Error with that model and leaves the loop.
            For Each model As GCashDeskModel In CashDeskModels
                st = "UPDATE CashDeskModel SET"
                st = st & " SortOrder=" & newSortValue
                st = st & " WHERE CompanyCode" & model.CompanyCode.VBtoSQLEgal
                st = st & " AND Code" & model.Code.VBtoSQLEgal

                If bOk Then
                    bOk = MDB.ExecuteQuery(st)
                End If

                'Get company code for last row
                tmpCompanyCode.Value = model.CompanyCode.Value
                newSortValue = newSortValue + 1

                'Check if the SQL instruction is well done
                If Not bOk Then
                    GDI.Error.Class = "GMCashDesk"
                    GDI.Error.Method = "UpdateCashDeskModelSortOrder"
                    GDI.Error.Info = model.CompanyCode.Value & " " & model.Code.Value
                    Exit For
                End If
            Next

            ' Runs only if every per-model update succeeded; it catches the models of the company
            ' that the caller did not list.
            If bOk Then
                'Then set all rows without sort order
                st = "UPDATE CashDeskModel SET"
                st = st & " SortOrder=" & newSortValue
                ' Only the last listed model's company is used here, the one the reset cleared.
                st = st & " WHERE CompanyCode" & tmpCompanyCode.VBtoSQLEgal
                st = st & " AND SortOrder=0"

                ' Assigned directly because this line is reached only with bOk True.
                bOk = MDB.ExecuteQuery(st)

                If Not bOk Then
                    GDI.Error.Class = "GMCashDesk"
                    GDI.Error.Method = "UpdateCashDeskModelSortOrder"
                    GDI.Error.Info = tmpCompanyCode.Value
                End If
            End If

            If GCommit Then
                MDB.EndTransaction(bOk)
            End If
        End If

        Return bOk
    End Function

    Public Function DeleteCashDeskModel(ByVal CashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
        ' st starts as an empty string so it has a value even when BeginTransaction fails and
        ' every block below is skipped.
        Dim st As String = ""
        Dim bOk As Boolean

        ' Deletes a model after its dependents, in order: sale profiles, groups, price groups,
        ' contract customers, company links, then the CashDeskModel row. Each statement is built
        ' and run only while bOk holds, so the first failure stops the chain, and with GCommit
        ' EndTransaction(bOk) then rolls the finished deletes back. CashDeskModelPaper rows are
        ' not deleted here; DeleteAllLink removes them.
        bOk = True
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        If bOk Then
            'Deleting Sale profile
            st = "DELETE FROM CashDeskSaleProfile"
            ' Sale profiles are matched on the model's columns, so this unlinks the model from
            ' every cash desk that used it.
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        If bOk Then
            'Deleting group
            st = "DELETE FROM CashDeskModelGroup"
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        If bOk Then
            'Deleting price group
            st = "DELETE FROM CashDeskModelPriceGroup "
            st = st & " WHERE CashDeskModel_CompanyCode " & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        If bOk Then
            'Deleting contract customer
            st = "DELETE FROM CashDeskModelContractCustomer"
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'Deleting company links
        If bOk Then
            st = " DELETE FROM CashDeskModelCompany"
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'Deleting cash desk model
        If bOk Then
            st = " DELETE FROM CashDeskModel "
            st = st & " WHERE CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND Code" & CashDeskModel.Code.VBtoSQLEgal
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "DeleteCashDeskModel"
            GDI.Error.Info = CashDeskModel.CompanyCode.Value & " " & CashDeskModel.Code.Value
        End If

        DeleteCashDeskModel = bOk

    End Function

    ''' <summary>
    ''' Without CompanyCode there is no WHERE clause, so every CashDeskModel row in the table gets
    ''' SortOrder 0.
    ''' </summary>
    Public Function ResetCashDeskModelSortOrder(ByVal GCommit As Boolean, Optional ByVal CompanyCode As GBasic.GBString = Nothing) As Boolean
        ' Starts True so that without GCommit the UPDATE runs straight away inside the caller's
        ' transaction.
        Dim bOk As Boolean = True
        Dim st As String

        st = "UPDATE CashDeskModel SET"
        st = st & " SortOrder=0"
        If CompanyCode IsNot Nothing Then st = st & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        ' Info stays empty because the statement may cover one company or the whole table.
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "ResetCashDeskModelSortOrder"
            GDI.Error.Info = String.Empty
        End If

        Return bOk
    End Function

    ''' <summary>
    ''' Opens the shared model cursor on the company's models in the order given by
    ''' GDI.OrderByClause for EDTSaleProfile and fills CashDeskModel from the first row. No rows or
    ''' a failed query log EFindFirstCashDeskModel, set the cursor to Nothing and return False, so a
    ''' following FindNextCashDeskModel returns False too.
    ''' </summary>
    Public Function FindFirstCashDeskModel(ByVal CompanyCode As GBasic.GBString, ByRef CashDeskModel As GCashDeskModel) As Boolean
        Dim st As String
        Dim bOk As Boolean
        Dim nbrRows As Integer

        bOk = True
        'creating a SELECT SQL statement
        st = " SELECT CompanyCode,Code,Label,Password,Valid,InsertDate,UpdateDate,"
        st = st & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,Account_CompanyCode,"
        st = st & "Account_Code,Geographic,LockContractCustomer,ExternalRef,SortOrder"
        st = st & " FROM CashDeskModel "
        st = st & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        ' The ORDER BY text comes from GDI.OrderByClause for this company, so the walk follows the
        ' configured order rather than a fixed column.
        st = st & GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTSaleProfile, "")

        'open another result set
        bOk = MDB.ExecuteQueryWithResult(st, MyCashDeskModels, nbrRows)
        If bOk And Not MyCashDeskModels Is Nothing And nbrRows > 0 Then
            'get the first row
            Call InitCashDeskModel(MyCashDeskModels, CashDeskModel)
        Else
            'error, no row created
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindFirstCashDeskModel, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "FindFirstCashDeskModel", CompanyCode.Value, "", 0, "")
            MyCashDeskModels = Nothing
            bOk = False
        End If

        'check if the SQL instruction is well done
        FindFirstCashDeskModel = bOk
    End Function

    'restore the CashDeskModel for the FindNextCashDeskModel function
    Public Function FindNextCashDeskModel(ByRef CashDeskModel As GCashDeskModel) As Boolean
        ' Same stepping as FindNextCashDesk over MyCashDeskModels: True only when the move lands
        ' on a row, so the call after the last model returns False and leaves the cursor at EOF.
        Dim bOk As Boolean

        bOk = False

        If Not MyCashDeskModels Is Nothing AndAlso Not MyCashDeskModels.EOF Then
            'get the next row on client
            MyCashDeskModels.MoveNext()

            'if no eof
            If Not MyCashDeskModels.EOF Then
                Call InitCashDeskModel(MyCashDeskModels, CashDeskModel)
                bOk = True
            End If
        End If
        'check if the SQL instruction is well done
        FindNextCashDeskModel = bOk
    End Function

    ''' <summary>
    ''' Appends every model of the company, in OrderByClause order, to the caller's list; the list
    ''' is neither created nor cleared here, so it must not be Nothing and earlier entries are kept.
    ''' The Finally block closes the result set even if mapping a row throws.
    ''' </summary>
    Public Function FindAllCashDeskModel(ByVal CompanyCode As GBasic.GBString, ByRef CashDeskModels As List(Of GCashDeskModel)) As Boolean
        Dim MyResult As GBasic.GMDBResultSet = Nothing
        Dim st As String
        Dim bOk As Boolean
        Dim nbrRows As Integer
        Dim cashDeskModel As GCashDeskModel = New GCashDeskModel

        Try
            'open another result set
            st = " SELECT CompanyCode,Code,Label,Password,Valid,InsertDate,UpdateDate,"
            st = st & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,Account_CompanyCode,"
            st = st & "Account_Code,Geographic,LockContractCustomer,ExternalRef,SortOrder"
            st = st & " FROM CashDeskModel "
            st = st & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            st = st & GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTSaleProfile, "")

            bOk = MDB.ExecuteQueryWithResult(st, MyResult, nbrRows)
            If bOk Then
                While Not MyResult.EOF
                    Call InitCashDeskModel(MyResult, cashDeskModel)
                    ' After Add a fresh GCashDeskModel replaces the local, because the list holds
                    ' the reference and reusing it would overwrite the entry just added.
                    CashDeskModels.Add(cashDeskModel)
                    cashDeskModel = Nothing
                    cashDeskModel = New GCashDeskModel

                    'get the next row on client
                    MyResult.MoveNext()
                End While
            End If

            FindAllCashDeskModel = bOk
        Finally
            If Not MyResult Is Nothing Then
                MyResult.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Key lookup on CompanyCode and Code returning the model through InitCashDeskModel; zero or
    ''' several rows log EFindCashDeskModel and return False.
    ''' </summary>
    Public Function FindCashDeskModel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef CashDeskModel As GCashDeskModel) As Boolean
        Dim MyResult As GBasic.GMDBResultSet
        Dim st As String
        Dim bOk As Boolean
        Dim nbrRows As Integer

        bOk = True
        MyResult = Nothing

        st = " SELECT CompanyCode,Code,Label,Password,Valid,InsertDate,UpdateDate,"
        st = st & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,Account_CompanyCode,"
        st = st & "Account_Code,Geographic,LockContractCustomer,ExternalRef,SortOrder"
        st = st & " FROM CashDeskModel "

        st = st & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        st = st & " AND Code" & Code.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResult(st, MyResult, nbrRows)

        If bOk Then
            Select Case nbrRows
                Case 0
                    GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCashDeskModel, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDeskModel", "FindCashDeskModel", CompanyCode.Value & " " & Code.Value, "", 0, "")

                    bOk = False
                Case 1
                    InitCashDeskModel(MyResult, CashDeskModel)
                Case Else
                    GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCashDeskModel, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDeskModel", "FindCashDeskModel", CompanyCode.Value & " " & Code.Value, "", 0, "")

                    bOk = False
            End Select
        End If

        If Not MyResult Is Nothing Then
            MyResult.Close()
        End If

        'check if the SQL instruction is well done
        FindCashDeskModel = bOk
    End Function

    ''' <summary>
    ''' ExternalRef lookup across companies; returns Nothing when the query fails and an empty
    ''' collection when nothing matches.
    ''' </summary>
    Public Function FindCashDeskModelByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GCashDeskModel)
        Dim st As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbr As Integer
        Dim out As GBasic.GGenericCollection(Of GCashDeskModel) = Nothing
        Dim model As GCashDeskModel

        st = " SELECT CompanyCode,Code,Label,Password,Valid,InsertDate,UpdateDate,"
        st &= "Calendar_CompanyCode,Calendar_Code,Calendar_Type,Account_CompanyCode,"
        st &= "Account_Code,Geographic,LockContractCustomer,ExternalRef,SortOrder"
        st &= " FROM CashDeskModel "
        st &= " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal
        If MDB.ExecuteQueryWithResult(st, rs, nbr) Then
            out = New GBasic.GGenericCollection(Of GCashDeskModel)
            While Not rs.EOF
                model = New GCashDeskModel
                InitCashDeskModel(rs, model)
                out.Add(model)
                rs.MoveNext()
            End While
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        Return out
    End Function


#Region "CashDeskModel Privates functions"

    'init a CashDeskModel from a resultset
    Private Sub InitCashDeskModel(ByVal MyResult As GBasic.GMDBResultSet, ByRef CashDeskModel As GCashDeskModel)
        ' Fills a model from the current row only. Every column read here must appear in the
        ' SELECT lists of FindFirstCashDeskModel, FindAllCashDeskModel, FindCashDeskModel and
        ' FindCashDeskModelByExternalRef.
        CashDeskModel.CompanyCode.SQLToVB((MyResult.rdoColumns("CompanyCode").Value))
        CashDeskModel.Code.SQLToVB((MyResult.rdoColumns("Code").Value))
        CashDeskModel.Label.SQLToVB((MyResult.rdoColumns("Label").Value))
        CashDeskModel.Password.SQLToVB((MyResult.rdoColumns("Password").Value))
        CashDeskModel.Valid.SQLToVB((MyResult.rdoColumns("Valid").Value), GGlobal.MDB.BaseType)
        CashDeskModel.Calendar_CompanyCode.SQLToVB((MyResult.rdoColumns("Calendar_CompanyCode").Value))
        CashDeskModel.Calendar_Code.SQLToVB((MyResult.rdoColumns("Calendar_Code").Value))
        CashDeskModel.Calendar_Type.SQLToVB((MyResult.rdoColumns("Calendar_Type").Value))
        CashDeskModel.Account_CompanyCode.SQLToVB((MyResult.rdoColumns("Account_CompanyCode").Value))
        CashDeskModel.Account_Code.SQLToVB((MyResult.rdoColumns("Account_Code").Value))
        CashDeskModel.InsertDate.SQLToVB((MyResult.rdoColumns("InsertDate").Value))
        CashDeskModel.UpdateDate.SQLToVB((MyResult.rdoColumns("UpdateDate").Value))
        CashDeskModel.Geographic.SQLToVB((MyResult.rdoColumns("Geographic").Value), GGlobal.MDB.BaseType)
        CashDeskModel.LockContractCustomer.SQLToVB((MyResult.rdoColumns("LockContractCustomer").Value), GGlobal.MDB.BaseType)
        CashDeskModel.ExternalRef.SQLToVB((MyResult.rdoColumns("ExternalRef").Value))
        ' SortOrder is assigned directly from the column value, the counterpart of the unquoted
        ' CStr write.
        CashDeskModel.SortOrder = MyResult.rdoColumns("SortOrder").Value
    End Sub

    'quote a text value read from a resultset for an SQL statement
    Private Function ToSQLText(ByVal value As Object) As String
        ' Wraps a value in single quotes and doubles each quote inside it, so A'B becomes 'A''B'.
        ' CopyLink uses it for codes read straight from a result set, which have no GBString
        ' wrapper to call VBtoSQL on.
        Return "'" & Replace("" & value, "'", "''") & "'"
    End Function

#End Region

    ''' <summary>
    ''' Adds one CashDeskModelCompany row linking the model to Company with the SaleContractCustomer
    ''' flag. GetPrivileges reads that flag to decide whether all of the company's contract
    ''' customers are offered when the model has no valid contract customer linked. No existing link
    ''' is looked for first.
    ''' </summary>
    Public Function LinkCompany(ByVal CashDeskModel As GCashDeskModel, ByVal Company As GCompany, ByVal SaleContractCustomer As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean
        'Initialisation
        Dim q As String
        Dim bOk As Boolean

        bOk = True
        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If
        'Insert CashDeskModelCompany
        If bOk Then
            q = "Insert Into CashDeskModelCompany (CashDeskModel_CompanyCode,CashDeskModel_Code,Company_Code,SaleContractCustomer)"
            q = q & " values (" & CashDeskModel.CompanyCode.VBtoSQL
            q = q & "," & CashDeskModel.Code.VBtoSQL
            q = q & "," & Company.Code.VBtoSQL
            ' The flag is formatted with BaseType like the other boolean columns.
            q = q & "," & SaleContractCustomer.VBtoSQL(GGlobal.MDB.BaseType)
            q = q & ")"

            bOk = MDB.ExecuteQuery(q)
        End If
        'close transaction
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If
        LinkCompany = bOk
    End Function

    ''' <summary>
    ''' Removes everything tying the model to one company: contract-customer, price-group and group
    ''' links whose linked company is Company.Code, then the CashDeskModelCompany row itself.
    ''' Children go first and each step runs only after the previous one succeeded, so with GCommit
    ''' a failure rolls all of them back.
    ''' </summary>
    Public Function UnLinkCompany(ByVal CashDeskModel As GCashDeskModel, ByVal Company As GCompany, ByVal GCommit As Boolean) As Boolean
        Dim bOk As Boolean
        Dim st As String

        bOk = True

        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        'Delete CashDeskModelContractCustomer
        If bOk Then
            st = "DELETE FROM CashDeskModelContractCustomer"
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal
            ' The company is matched on the linked side, ContractCustomer_CompanyCode, not on the
            ' model's own company column.
            st = st & " AND ContractCustomer_CompanyCode" & Company.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(st)
        End If

        'Delete CashDeskModelPriceGroup
        If bOk Then
            st = "DELETE FROM CashDeskModelPriceGroup"
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
            st = st & " AND PriceGroup_CompanyCode" & Company.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(st)
        End If

        If bOk Then
            'Deleting group
            st = "DELETE FROM CashDeskModelGroup"
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal
            st = st & " AND Group_CompanyCode" & Company.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(st)
        End If

        'Delete CashDeskModelCompany
        If bOk Then
            st = "DELETE FROM CashDeskModelCompany"
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
            st = st & " AND Company_Code" & Company.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(st)
        End If

        'close transaction
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        UnLinkCompany = bOk
    End Function

    ''' <summary>
    ''' Clears all of the model's links whatever the company: contract customers, price groups,
    ''' groups, companies, and finally its paper rows through UnlinkCashDeskModelPaper.
    ''' </summary>
    Public Function DeleteAllLink(ByVal CashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
        Dim bOk As Boolean
        Dim st As String

        bOk = True

        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction
        End If

        If bOk Then
            'Delete CashDeskModelContractCustomer
            st = "DELETE FROM CashDeskModelContractCustomer"
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(st)
        End If

        If bOk Then
            'Delete CashDeskModelPriceGroup
            st = "DELETE FROM CashDeskModelPriceGroup"
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(st)
        End If

        If bOk Then
            'Deleting group
            st = "DELETE FROM CashDeskModelGroup"
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(st)
        End If

        If bOk Then
            'Delete CashDeskModelCompany
            st = "DELETE FROM CashDeskModelCompany"
            st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(st)
        End If

        If bOk Then
            ' GCommit False makes the paper delete run inside the transaction opened here instead
            ' of opening its own.
            bOk = UnlinkCashDeskModelPaper(CashDeskModel, False)
        End If


        'close transaction
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        DeleteAllLink = bOk
    End Function

    ''' <summary>
    ''' Adds one CashDeskModelPriceGroup row. Once a model has any such row, GetPrivileges offers
    ''' only its linked price groups instead of all price groups of its companies.
    ''' </summary>
    Public Function LinkPriceGroup(ByVal CashDeskModel As GCashDeskModel, ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean
        'Initialisation
        Dim q As String
        Dim bOk As Boolean

        bOk = True
        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If
        'Insert CashDeskModelPriceGroup
        If bOk Then
            q = "INSERT INTO CashDeskModelPriceGroup (CashDeskModel_CompanyCode,CashDeskModel_Code,PriceGroup_CompanyCode,PriceGroup_Code)"
            q = q & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
            q = q & "," & CashDeskModel.Code.VBtoSQL
            q = q & "," & PriceGroup.CompanyCode.VBtoSQL
            q = q & "," & PriceGroup.Code.VBtoSQL
            q = q & ")"

            bOk = MDB.ExecuteQuery(q)
        End If

        'close transaction
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If
        LinkPriceGroup = bOk
    End Function

    ''' <summary>
    ''' Removes the one price-group link matching all four key columns.
    ''' </summary>
    Public Function UnLinkPriceGroup(ByVal CashDeskModel As GCashDeskModel, ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean
        Dim bOk As Boolean
        Dim q As String

        bOk = True
        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        'Delete CashDeskModelPriceGroup
        If bOk Then
            q = "DELETE FROM CashDeskModelPriceGroup"
            q = q & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            q = q & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
            q = q & " AND PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
            q = q & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(q)
        End If

        'close transaction
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If
        UnLinkPriceGroup = bOk
    End Function

    ''' <summary>
    ''' Adds one CashDeskModelContractCustomer row; once a model has valid linked contract
    ''' customers, GetPrivileges offers only those.
    ''' </summary>
    Public Function LinkContractCustomer(ByVal CashDeskModel As GCashDeskModel, ByVal ContractCustomer As GContractCustomer, ByVal GCommit As Boolean) As Boolean
        'Initialisation
        Dim q As String
        Dim bOk As Boolean

        bOk = True
        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        'Insert CashDeskModelContractCustomer
        If bOk Then
            q = "INSERT INTO CashDeskModelContractCustomer (CashDeskModel_CompanyCode,CashDeskModel_Code,ContractCustomer_CompanyCode,ContractCustomer_Code)"
            q = q & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
            q = q & "," & CashDeskModel.Code.VBtoSQL
            q = q & "," & ContractCustomer.CompanyCode.VBtoSQL
            q = q & "," & ContractCustomer.Code.VBtoSQL
            q = q & ")"

            bOk = MDB.ExecuteQuery(q)
        End If

        'close transaction
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If
        LinkContractCustomer = bOk
    End Function

    ''' <summary>
    ''' Removes the single contract-customer link matching all four key columns.
    ''' </summary>
    Public Function UnLinkContractCustomer(ByVal CashDeskModel As GCashDeskModel, ByVal ContractCustomer As GContractCustomer, ByVal GCommit As Boolean) As Boolean
        Dim bOk As Boolean
        Dim q As String

        bOk = True

        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        'Delete CashDeskModelContractCustomer
        If bOk Then
            q = "DELETE FROM CashDeskModelContractCustomer"
            q = q & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            q = q & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
            q = q & " AND ContractCustomer_CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            q = q & " AND ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(q)
        End If

        'close transaction
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If
        UnLinkContractCustomer = bOk
    End Function

    ''' <summary>
    ''' Returns True only when exactly one CashDeskModelCompany row links the model to Company; none
    ''' or several log EFindLinkCompany. A failed query returns False without that log entry.
    ''' </summary>
    Public Function FindLinkCompany(ByVal CashDeskModel As GCashDeskModel, ByVal Company As GCompany) As Boolean
        Dim q As String
        Dim bOk As Boolean
        Dim rs As GBasic.GMDBResultSet
        Dim nbr As Integer

        bOk = True
        rs = Nothing

        q = " SELECT * "
        q = q & " FROM CashDeskModelCompany "
        q = q & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
        q = q & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
        q = q & " AND Company_Code" & Company.Code.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResult(q, rs, nbr)

        If bOk Then
            Select Case nbr
                ' An empty Case 1 leaves bOk True; every other count falls to Case Else.
                Case 1
                Case Else
                    GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindLinkCompany, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "FindLinkCompany", CashDeskModel.CompanyCode.Value & " " & CashDeskModel.Code.Value & " " & Company.Code.Value, "", 0, "")
                    bOk = False
            End Select
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        FindLinkCompany = bOk
    End Function

    ''' <summary>
    ''' Adds a CashDeskModelPaper row recording a stock of paper for the model with stock date,
    ''' start and end numbers and quantity. StartNum, EndNum and Quantity are written as given; no
    ''' check ties Quantity to the number range.
    ''' </summary>
    Public Function LinkCashDeskModelPaper(ByVal CashDeskModel As GCashDeskModel, ByVal StockDate As GBasic.GBDate, ByVal StartNum As Integer, ByVal EndNum As Integer, ByVal Quantity As Integer, ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean
        'Initialisation
        Dim q As String
        Dim bOk As Boolean
        Dim NInter As Double

        ' The InternalRef column takes the number returned by
        ' GBasicGBGlobal_definst.GB.InternalRef at call time.
        NInter = GBasicGBGlobal_definst.GB.InternalRef
        bOk = True
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        If bOk Then
            q = "INSERT INTO CashDeskModelPaper (CompanyCode,InternalRef,StockDate,StartNum,"
            q = q & "EndNum,Quantity,CashDeskModel_Code,Paper_CompanyCode,Paper_Code)"
            q = q & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
            q = q & "," & NInter
            ' StockDate goes through DateVBtoSQL, while the other dates in this class use
            ' DateTimeVBtoSQL.
            q = q & "," & StockDate.DateVBtoSQL(GGlobal.MDB.BaseType)
            q = q & "," & StartNum
            q = q & "," & EndNum
            q = q & "," & Quantity
            q = q & "," & CashDeskModel.Code.VBtoSQL
            q = q & "," & Paper.CompanyCode.VBtoSQL
            q = q & "," & Paper.Code.VBtoSQL
            q = q & ")"

            bOk = MDB.ExecuteQuery(q)
        End If

        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        LinkCashDeskModelPaper = bOk
    End Function

    ''' <summary>
    ''' Deletes every paper row of the model. CompanyCode here holds the model's company, as written
    ''' by LinkCashDeskModelPaper.
    ''' </summary>
    Public Function UnlinkCashDeskModelPaper(ByVal CashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
        Dim q As String
        Dim bOk As Boolean

        bOk = True

        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        If bOk Then
            q = "DELETE FROM CashDeskModelPaper"
            q = q & " WHERE CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            q = q & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(q)
        End If

        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        UnlinkCashDeskModelPaper = bOk
    End Function

    ''' <summary>
    ''' Deletes every paper row that refers to Paper, for all models.
    ''' </summary>
    Public Function UnlinkCashDeskModelFromPaper(ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean
        Dim q As String
        Dim bOk As Boolean

        bOk = True

        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        If bOk Then
            q = "DELETE FROM CashDeskModelPaper"
            q = q & " WHERE Paper_CompanyCode" & Paper.CompanyCode.VBtoSQLEgal
            q = q & " AND Paper_Code" & Paper.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(q)
        End If

        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        UnlinkCashDeskModelFromPaper = bOk
    End Function

    ''' <summary>
    ''' Adds a CashDeskModelGroup row. The number of these rows steers GetPrivileges: with none, the
    ''' model sees every ticket of its companies; with some, only tickets reached through the linked
    ''' groups, and price groups tied to a group must share a ticket with them.
    ''' </summary>
    Public Function LinkGroup(ByVal CashDeskModel As GCashDeskModel, ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean
        'Initialisation
        Dim q As String
        Dim bOk As Boolean

        bOk = True
        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If
        'Insert CashDeskModelGroup
        If bOk Then
            q = "INSERT INTO CashDeskModelGroup (CashDeskModel_CompanyCode,CashDeskModel_Code,Group_CompanyCode,Group_Type,Group_Code)"
            q = q & " VALUES (" & CashDeskModel.CompanyCode.VBtoSQL
            q = q & "," & CashDeskModel.Code.VBtoSQL
            q = q & "," & Group.CompanyCode.VBtoSQL
            q = q & "," & Group.GroupType_Code.VBtoSQL
            q = q & "," & Group.Code.VBtoSQL
            q = q & ")"

            bOk = MDB.ExecuteQuery(q)
        End If

        'close transaction
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If
        LinkGroup = bOk
    End Function

    ''' <summary>
    ''' Removes the group link matching all five key columns, including Group_Type.
    ''' </summary>
    Public Function UnLinkGroup(ByVal CashDeskModel As GCashDeskModel, ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean
        Dim bOk As Boolean
        Dim q As String

        bOk = True
        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        'Delete CashDeskModelGroup
        If bOk Then
            q = "DELETE FROM CashDeskModelGroup"
            q = q & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            q = q & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
            q = q & " AND Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
            q = q & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
            q = q & " AND Group_Code" & Group.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(q)
        End If

        'close transaction
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If
        UnLinkGroup = bOk
    End Function

    ''' <summary>
    ''' Sets result True when exactly one CashDeskModelCompany row links the model to LCompany, and
    ''' False for zero or several. The return value only reports whether the query ran; on failure
    ''' result is left unchanged.
    ''' </summary>
    Public Function IsLinkCompany(ByVal CashDeskModel As GCashDeskModel, ByVal LCompany As GBasic.GBString, ByRef result As Boolean) As Boolean
        Dim q As String
        Dim bOk As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbrRows As Integer

        q = " SELECT COUNT(*) AS NBR "
        q = q & " FROM CashDeskModelCompany "
        q = q & " WHERE Company_Code" & LCompany.VBtoSQLEgal
        q = q & " AND CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
        q = q & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResult(q, rs, nbrRows)

        If bOk Then
            ' COUNT(*) yields one row, so the column is read without an EOF test.
            If rs.rdoColumns("NBR").Value <> 1 Then
                result = False
            Else
                result = True
            End If
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        IsLinkCompany = bOk
    End Function

    ''' <summary>
    ''' Copies the links of CopyCashDeskModel, the source, onto CashDeskModel, the target: companies
    ''' with their SaleContractCustomer flag, then groups, price groups and contract customers. Each
    ''' source table is read and each row re-inserted under the target's keys; the first failed read
    ''' or insert stops all further phases. Existing links of the target are kept, nothing is
    ''' deleted first.
    ''' </summary>
    Public Function CopyLink(ByVal CashDeskModel As GCashDeskModel, ByVal CopyCashDeskModel As GCashDeskModel, ByVal GCommit As Boolean) As Boolean
        Dim bOk As Boolean
        Dim st As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbrRows As Integer
        ' The counter is Short, so a phase can step through at most 32767 source rows.
        Dim i As Short
        Dim b As GBasic.GBBoolean = New GBasic.GBBoolean

        bOk = True

        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction
        End If

        'Reading privileges links / company on the network
        If bOk Then
            st = " SELECT Company_Code,SaleContractCustomer"
            st = st & " FROM CashDeskModelCompany "
            st = st & " WHERE CashDeskModel_CompanyCode" & CopyCashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CopyCashDeskModel.Code.VBtoSQLEgal

            ' nbrRows bounds the copy loop below, which does not test EOF.
            bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)
        End If

        If bOk Then
            'Copying link Privileges / Company
            For i = 0 To nbrRows - 1
                ' The source flag is decoded into the reused GBBoolean b and re-encoded with
                ' BaseType, so it is written in the database's boolean form.
                b.SQLToVB(rs.rdoColumns("SaleContractCustomer").Value, GGlobal.MDB.BaseType)
                st = "INSERT INTO CashDeskModelCompany (CashDeskModel_CompanyCode,CashDeskModel_Code,Company_Code,SaleContractCustomer)"
                st = st & " VALUES ("
                st = st & CashDeskModel.CompanyCode.VBtoSQL
                st = st & "," & CashDeskModel.Code.VBtoSQL
                ' Codes read from the result set have no wrapper object, so ToSQLText quotes them.
                st = st & "," & ToSQLText(rs.rdoColumns("Company_Code").Value)
                st = st & "," & b.VBtoSQL(GGlobal.MDB.BaseType)
                st = st & ")"

                bOk = MDB.ExecuteQuery(st)

                ' MoveNext runs after the insert, so the next iteration reads the next source row
                ' even though the loop counts rather than checking EOF.
                rs.MoveNext()

                If Not bOk Then
                    Exit For
                End If
            Next
        End If

        ' Each phase closes and clears rs so a result set from one phase is never left open when
        ' the next query assigns it.
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If

        'Reading Group/CashDeskMode linked on the network
        If bOk Then
            st = "SELECT Group_CompanyCode,Group_Type,Group_Code"
            st = st & " FROM CashDeskModelGroup"
            st = st & " WHERE CashDeskModel_CompanyCode" & CopyCashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CopyCashDeskModel.Code.VBtoSQLEgal

            ' Groups are copied with all three key parts, including Group_Type, matching the
            ' CashDeskModelGroup key used by LinkGroup.
            bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)
        End If

        If bOk Then
            For i = 0 To nbrRows - 1
                st = "INSERT INTO CashDeskModelGroup (CashDeskModel_CompanyCode,CashDeskModel_Code,Group_CompanyCode,Group_Type,Group_Code)"
                st = st & " VALUES ("
                st = st & CashDeskModel.CompanyCode.VBtoSQL
                st = st & "," & CashDeskModel.Code.VBtoSQL
                st = st & "," & ToSQLText(rs.rdoColumns("Group_CompanyCode").Value)
                st = st & "," & ToSQLText(rs.rdoColumns("Group_Type").Value)
                st = st & "," & ToSQLText(rs.rdoColumns("Group_Code").Value)
                st = st & ")"

                bOk = MDB.ExecuteQuery(st)

                rs.MoveNext()

                If Not bOk Then
                    Exit For
                End If
            Next
        End If

        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If

        'Reading PriceGroup / CashDeskMode linked on the network
        If bOk Then
            st = "SELECT PriceGroup_CompanyCode,PriceGroup_Code"
            st = st & " FROM CashDeskModelPriceGroup"
            st = st & " WHERE CashDeskModel_CompanyCode" & CopyCashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CopyCashDeskModel.Code.VBtoSQLEgal

            ' Price groups are copied with their own company and code, so a price group of another
            ' company stays linked to that company.
            bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)
        End If

        If bOk Then
            For i = 0 To nbrRows - 1
                st = "INSERT INTO CashDeskModelPriceGroup (CashDeskModel_CompanyCode,CashDeskModel_Code,PriceGroup_CompanyCode,PriceGroup_Code)"
                st = st & " VALUES ("
                st = st & CashDeskModel.CompanyCode.VBtoSQL
                st = st & "," & CashDeskModel.Code.VBtoSQL
                st = st & "," & ToSQLText(rs.rdoColumns("PriceGroup_CompanyCode").Value)
                st = st & "," & ToSQLText(rs.rdoColumns("PriceGroup_Code").Value)
                st = st & ")"

                bOk = MDB.ExecuteQuery(st)

                rs.MoveNext()

                If Not bOk Then
                    Exit For
                End If
            Next
        End If

        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If

        'Reading contract customer / CashDeskMode linked on the network
        If bOk Then
            st = "SELECT ContractCustomer_CompanyCode,ContractCustomer_Code"
            st = st & " FROM CashDeskModelContractCustomer"
            st = st & " WHERE CashDeskModel_CompanyCode" & CopyCashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModel_Code" & CopyCashDeskModel.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)
        End If

        If bOk Then
            For i = 0 To nbrRows - 1
                st = "INSERT INTO CashDeskModelContractCustomer (CashDeskModel_CompanyCode,CashDeskModel_Code,ContractCustomer_CompanyCode,ContractCustomer_Code)"
                st = st & " VALUES ("
                st = st & CashDeskModel.CompanyCode.VBtoSQL
                st = st & "," & CashDeskModel.Code.VBtoSQL
                st = st & "," & ToSQLText(rs.rdoColumns("ContractCustomer_CompanyCode").Value)
                st = st & "," & ToSQLText(rs.rdoColumns("ContractCustomer_Code").Value)
                st = st & ")"

                bOk = MDB.ExecuteQuery(st)

                rs.MoveNext()

                If Not bOk Then
                    Exit For
                End If
            Next
        End If

        ' The transaction ends before the last result set is closed; the close below only covers
        ' the contract-customer phase.
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'close result set
        If Not rs Is Nothing Then
            rs.Close()
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "CopyLink"
            GDI.Error.Info = CashDeskModel.CompanyCode.Value & " " & CashDeskModel.Code.Value
        End If

        CopyLink = bOk
    End Function

    ''' <summary>
    ''' Finds the period type for DateValidity under the model's calendar: the calendar is loaded
    ''' through GGlobal.MPlanning.FindCalendar with the model's three calendar keys, then asked for
    ''' the period type. If the calendar is not found, PeriodType is not touched.
    ''' </summary>
    Public Function FindPeriodType(ByVal CashDeskModel As GCashDeskModel, ByVal DateValidity As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean
        Dim bOk As Boolean
        Dim Calendar As GCalendar

        Calendar = New GCalendar
        bOk = True
        bOk = GGlobal.MPlanning.FindCalendar(CashDeskModel.Calendar_CompanyCode, CashDeskModel.Calendar_Code, CashDeskModel.Calendar_Type.Value, Calendar)
        If bOk Then
            bOk = Calendar.FindPeriodType(DateValidity, PeriodType)
        End If

        FindPeriodType = bOk
    End Function

    Public Function GetPrivileges(ByVal CashDeskModel As GCashDeskModel, ByVal Companys As GCollectionGCompany, ByRef ContractCustomers As GCollectionGContractCustomer, ByRef PriceGroups As GCollectionGPriceGroup, ByRef Tickets As GCollectionGTicket, ByRef WithInsert As Boolean, ByRef bDeleteBeforeInsert As Boolean, ByRef GCommit As Boolean) As Boolean
        ' Collects what a model grants: its linked companies and the tickets, price groups and
        ' contract customers of those companies, and with WithInsert writes them to the TmpCDM
        ' tables. Each category falls back to a whole-company list when the model has no explicit
        ' links of that kind. Companies left without ticket or price group are dropped from
        ' Companys at the end. The collections are appended to, not cleared, so callers pass new
        ' ones, as ConnectCashDesk does.
        Dim bOk As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim ErrorStr As GBasic.GBString = New GBasic.GBString
        Dim st As String
        Dim i As Short
        Dim j As Short
        Dim nbrCompanys As Integer
        Dim nbrGroups As Integer
        Dim nbrPriceGroups As Integer
        Dim nbrCustomers As Integer
        Dim nbrTickets As Integer
        Dim TComp As GCompany
        Dim ComCode As GBasic.GBString = New GBasic.GBString
        Dim TicketCode As GBasic.GBString = New GBasic.GBString
        Dim TrashCode As GBasic.GBString

        Dim FillTicket As Boolean
        Dim FillPriceGroup As Boolean
        Dim trashCompany As Collection

        Dim SaleCC As GBasic.GCollectionBoolean

        ' SaleCC maps each company code to its SaleContractCustomer flag; it decides later whether
        ' all contract customers of that company are loaded.
        SaleCC = New GBasic.GCollectionBoolean
        trashCompany = New Collection

        bOk = True

        'Reading Company in CashDeskModelCompany
        st = " SELECT Company_Code,SaleContractCustomer "
        st = st & " FROM CashDeskModelCompany "
        st = st & " WHERE CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
        st = st & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrCompanys)
        If bOk Then
            'reading Company
            For i = 0 To nbrCompanys - 1
                ' Each linked company is loaded in full through GGlobal.GDI.FindCompany; the first
                ' one that cannot be found stops the loop with bOk False and every later query
                ' step is skipped.
                TComp = New GCompany
                ComCode.SQLToVB(rs.rdoColumns("Company_Code").Value)

                'Reading the company
                bOk = GGlobal.GDI.FindCompany(ComCode, TComp)
                If Not bOk Then
                    Exit For
                End If

                'Adding the company to the company collection
                Companys.Add(TComp, Trim(CStr(rs.rdoColumns("Company_Code").Value)))
                ' SaleCC is keyed by company code and read back in the contract-customer step with
                ' each loaded company's Code.Value.
                SaleCC.Add(rs.rdoColumns("SaleContractCustomer").Value, ComCode.Value)

                'Getting the next company
                rs.MoveNext()
            Next

            ' Also reached after Exit For, so the company result set is closed even when a company
            ' lookup fails.
            rs.Close()
        End If

        'Reading Group / CashDeskModel
        If bOk And nbrCompanys >= 1 Then
            ' All later reads need at least one company; with none, the four collections stay as
            ' passed in.
            st = "SELECT COUNT(*) AS Nbr FROM CashDeskModelGroup"
            st = st & " WHERE CashDeskModelGroup.CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CashDeskModelGroup.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
            ' nbrGroups first receives the row count of this COUNT query, one row, and is then
            ' replaced by the COUNT value itself; LoadPriceGroup later receives that number.
            bOk = MDB.ExecuteQueryWithResult(st, rs, nbrGroups)

            If bOk Then
                'reading Group/CashDeskModel
                nbrGroups = rs.rdoColumns("Nbr").Value
                rs.Close()

                ' No group link: every ticket of every linked company is offered, company by
                ' company, in the EDTProduct order.
                If nbrGroups = 0 Then
                    'CashDeskModel is not linked with group
                    For i = 0 To nbrCompanys - 1
                        st = " SELECT CompanyCode,Code,MinUnit,MaxUnit,Label,SortOrder FROM Ticket"
                        ' Companys is 1-based, hence Item(i + 1) with a 0-based i.
                        st = st & " WHERE CompanyCode" & Companys.Item(i + 1).Code.VBtoSQLEgal
                        st = st & GDI.OrderByClause(Companys.Item(i + 1).Code, GDeclaration.EDataType.EDTProduct, "")

                        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrTickets)
                        If bOk Then
                            ' LoadTicket reads nbrTickets rows and closes rs, so the next
                            ' iteration can reuse it.
                            bOk = LoadTicket(Tickets, nbrTickets, rs)
                        End If
                        If Not bOk Then
                            Exit For
                        End If
                    Next
                Else
                    'CashDeskModel is linked
                    st = " SELECT DISTINCT Ticket.CompanyCode,Ticket.Code,Ticket.MinUnit,Ticket.MaxUnit,Ticket.Label,Ticket.SortOrder"
                    st = st & " FROM CashDeskModelGroup,GroupTicket,Ticket"
                    st = st & " WHERE CashDeskModelGroup.CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
                    st = st & " AND CashDeskModelGroup.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
                    st = st & " AND CashDeskModelGroup.Group_CompanyCode=GroupTicket.CompanyCode"
                    st = st & " AND CashDeskModelGroup.Group_Type=GroupTicket.Group_Type"
                    st = st & " AND CashDeskModelGroup.Group_Code=GroupTicket.Group_Code"
                    st = st & " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
                    st = st & " AND GroupTicket.Ticket_Code=Ticket.Code"
                    st = st & " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
                    st = st & GDI.OrderByClause(CashDeskModel.CompanyCode, GDeclaration.EDataType.EDTProduct, "Ticket")
                    bOk = MDB.ExecuteQueryWithResult(st, rs, nbrTickets)

                    If bOk Then
                        bOk = LoadTicket(Tickets, nbrTickets, rs)
                    End If
                End If
            End If
        End If

        If bOk And nbrCompanys >= 1 Then
            ' Price groups linked to the model, renamed to CompanyCode and Code so LoadPriceGroup
            ' reads the same column names as in the fallback query.
            st = "SELECT CM.PriceGroup_CompanyCode As CompanyCode,CM.PriceGroup_Code As Code,PG.Label,"
            st = st & "PG.Sale,PG.Loyalty,PG.Group_CompanyCode,PG.Group_Code,PG.Group_Type,PG.SortOrder"
            st = st & " FROM CashDeskModelPriceGroup CM, PriceGroup PG"
            st = st & " WHERE CM.CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CM.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
            st = st & " AND CM.PriceGroup_CompanyCode=PG.CompanyCode"
            st = st & " AND CM.PriceGroup_Code=PG.Code"
            st = st & GDI.OrderByClause(CashDeskModel.CompanyCode, GDeclaration.EDataType.EDTPriceCategory, "PG")

            bOk = MDB.ExecuteQueryWithResult(st, rs, nbrPriceGroups)

            ' No explicit price-group link: fall back to every price group of each linked company,
            ' with Code filtered by GDI.ReservedPriceGroup.VBtoSQLDiff.
            If bOk And nbrPriceGroups = 0 Then
                ' The empty result set is closed before rs is reused by the per-company queries.
                rs.Close()
                For i = 0 To nbrCompanys - 1
                    st = "SELECT CompanyCode,Code,Label,Sale,Loyalty,Group_CompanyCode,Group_Code,Group_Type,SortOrder"
                    st = st & " FROM PriceGroup"
                    st = st & " WHERE CompanyCode" & Companys.Item(i + 1).Code.VBtoSQLEgal
                    st = st & " AND Code" & GDI.ReservedPriceGroup.VBtoSQLDiff
                    st = st & GDI.OrderByClause(Companys.Item(i + 1).Code, GDeclaration.EDataType.EDTPriceCategory, "")

                    bOk = MDB.ExecuteQueryWithResult(st, rs, nbrPriceGroups)
                    If bOk Then
                        ' nbrGroups is passed so LoadPriceGroup applies its ticket-sharing filter
                        ' only when the model has group links.
                        bOk = LoadPriceGroup(CashDeskModel, PriceGroups, nbrPriceGroups, rs, nbrGroups)
                    End If
                    If Not bOk Then
                        Exit For
                    End If
                Next
            ElseIf bOk Then
                bOk = LoadPriceGroup(CashDeskModel, PriceGroups, nbrPriceGroups, rs, nbrGroups)
            End If
        End If

        'Reading CC linked on the network
        If bOk And nbrCompanys >= 1 Then
            ' Contract customers linked to the model, kept only when the ContractCustomer row is
            ' Valid; the True literal is built with BaseType to match the database's boolean form.
            st = "SELECT CMC.ContractCustomer_CompanyCode AS CompanyCode,CMC.ContractCustomer_Code AS Code"
            st = st & " FROM CashDeskModelContractCustomer as CMC, ContractCustomer as B2B"
            st = st & " WHERE CMC.CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
            st = st & " AND CMC.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
            st = st & " AND CMC.ContractCustomer_CompanyCode = B2B.CompanyCode"
            st = st & " AND CMC.ContractCustomer_Code = B2B.Code"
            st = st & " AND B2B.Valid = " & (New GBasic.GBBoolean(True)).VBtoSQL(GGlobal.MDB.BaseType)
            st = st & GDI.OrderByClause(CashDeskModel.CompanyCode, GDeclaration.EDataType.EDTB2BCustomer, "B2B")

            bOk = MDB.ExecuteQueryWithResult(st, rs, nbrCustomers)

            ' No valid linked contract customer: for each company whose SaleContractCustomer flag
            ' is set, every contract customer of that company is read; companies with the flag off
            ' contribute none.
            If bOk And nbrCustomers = 0 Then
                rs.Close()
                For i = 0 To nbrCompanys - 1
                    If SaleCC.Item(Companys.Item(i + 1).Code.Value) Then
                        st = "SELECT CompanyCode,Code FROM ContractCustomer"
                        st = st & " WHERE CompanyCode" & Companys.Item(i + 1).Code.VBtoSQLEgal
                        st = st & GDI.OrderByClause(Companys.Item(i + 1).Code, GDeclaration.EDataType.EDTB2BCustomer, "")

                        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrCustomers)
                        If bOk Then
                            ' LoadContractCustomer checks against PriceGroups, which is why price
                            ' groups are loaded before contract customers.
                            bOk = LoadContractCustomer(PriceGroups, ContractCustomers, nbrCustomers, rs)
                        End If
                        If Not bOk Then
                            Exit For
                        End If
                    End If
                Next
            ElseIf bOk Then
                bOk = LoadContractCustomer(PriceGroups, ContractCustomers, nbrCustomers, rs)
            End If
        End If

        'Check Ticket and priceGroup
        If nbrCompanys >= 1 Then
            ' A company stays in Companys only if at least one price group and one ticket belong
            ' to it. Example: companies A and B, tickets only for A, price groups for both; B goes
            ' to trashCompany and is removed, so only A reaches TmpCDMCompany. This check runs
            ' even after a failed earlier step.
            For i = 1 To Companys.Count
                FillPriceGroup = False
                FillTicket = False

                For j = 1 To PriceGroups.Count
                    If PriceGroups.Item(j).CompanyCode.Value = Companys.Item(i).Code.Value Then
                        FillPriceGroup = True
                    End If
                Next

                For j = 1 To Tickets.Count
                    If Tickets.Item(j).CompanyCode.Value = Companys.Item(i).Code.Value Then
                        FillTicket = True
                    End If
                Next

                If Not FillPriceGroup Or Not FillTicket Then
                    TrashCode = New GBasic.GBString
                    ' TrashCode ends up as the company's own Code object; only its Value is used
                    ' for the removal below.
                    TrashCode = Companys.Item(i).Code
                    trashCompany.Add(TrashCode)
                End If
            Next

            'Delete company I dont have ticket or pricegroup linked
            For Each TrashCode In trashCompany
                ' Removal happens after the scan because removing from Companys inside the indexed
                ' loop would shift the later indices.
                Companys.Remove(TrashCode.Value)
            Next

        End If

        'insertion if necessary
        If WithInsert And bOk Then
            'delete before insertion
            If bDeleteBeforeInsert Then
                ' With bDeleteBeforeInsert the model's earlier rows leave all four TmpCDM tables
                ' first, so the inserts below replace the snapshot instead of adding to it.
                bOk = ResetTmpCDMTables(CashDeskModel.CompanyCode, CashDeskModel.Code, GCommit)
            End If

            'Adding data into TmpCDMCompany
            If bOk Then
                ' Each insert gets its own transaction when GCommit is true, so rows written
                ' before a failure stay committed; ConnectCashDesk passes False and wraps
                ' everything in its single transaction.
                For i = 1 To Companys.Count
                    TComp = Companys.Item(i)
                    'open transaction
                    If GCommit Then
                        bOk = GGlobal.MDB.BeginTransaction
                    End If

                    st = "INSERT INTO TmpCDMCompany (CashDeskModel_CompanyCode,CashDeskModel_Code,Company_Code,Company_Name) values ("
                    st = st & CashDeskModel.CompanyCode.VBtoSQL
                    st = st & ", " & CashDeskModel.Code.VBtoSQL
                    st = st & ", " & TComp.Code.VBtoSQL
                    st = st & ", " & TComp.Name.VBtoSQL
                    st = st & " )"

                    If bOk Then
                        bOk = GGlobal.MDB.ExecuteQuery(st)
                    End If

                    'close transaction
                    If GCommit Then
                        GGlobal.MDB.EndTransaction(bOk)
                    End If

                    If Not bOk Then
                        Exit For
                    End If
                Next
            End If

            'Adding data into TmpCDMContractCustomer
            If bOk Then
                ' Contract customers are written with their own company and code plus their Name.
                For i = 1 To ContractCustomers.Count
                    Dim TContractCustomer As GContractCustomer
                    TContractCustomer = ContractCustomers.Item(i)
                    'open transaction
                    If GCommit Then
                        bOk = GGlobal.MDB.BeginTransaction
                    End If

                    st = "INSERT INTO TmpCDMContractCustomer (CashDeskModel_CompanyCode,CashDeskModel_Code,ContractCustomer_CompanyCode,ContractCustomer_Code,ContractCustomer_Name) values ("
                    st = st & CashDeskModel.CompanyCode.VBtoSQL
                    st = st & ", " & CashDeskModel.Code.VBtoSQL
                    st = st & ", " & TContractCustomer.CompanyCode.VBtoSQL
                    st = st & ", " & TContractCustomer.Code.VBtoSQL
                    st = st & ", " & TContractCustomer.Name.VBtoSQL
                    st = st & " )"

                    If bOk Then
                        bOk = GGlobal.MDB.ExecuteQuery(st)
                    End If

                    'close transaction
                    If GCommit Then
                        GGlobal.MDB.EndTransaction(bOk)
                    End If

                    If Not bOk Then
                        Exit For
                    End If
                Next
            End If

            'Adding data into TmpCDMPriceCategory
            If bOk Then
                For i = 1 To PriceGroups.Count
                    Dim TprcPriceCategory As GPriceGroup
                    TprcPriceCategory = PriceGroups.Item(i)
                    'open transaction
                    If GCommit Then
                        bOk = GGlobal.MDB.BeginTransaction
                    End If

                    ' Price groups are written with label and the two boolean columns Sale and
                    ' Loyalty, formatted with BaseType.
                    st = "INSERT INTO TmpCDMPriceGroup (CashDeskModel_CompanyCode,"
                    st = st & "CashDeskModel_Code,PriceGroup_CompanyCode,"
                    st = st & "PriceGroup_Code,PriceGroup_Label,PriceGroup_Sale,"
                    st = st & "PriceGroup_Loyalty) VALUES ("
                    st = st & CashDeskModel.CompanyCode.VBtoSQL
                    st = st & ", " & CashDeskModel.Code.VBtoSQL
                    st = st & ", " & TprcPriceCategory.CompanyCode.VBtoSQL
                    st = st & ", " & TprcPriceCategory.Code.VBtoSQL
                    st = st & ", " & TprcPriceCategory.Label.VBtoSQL
                    st = st & ", " & TprcPriceCategory.Sale.VBtoSQL(GGlobal.MDB.BaseType)
                    st = st & ", " & TprcPriceCategory.Loyalty.VBtoSQL(GGlobal.MDB.BaseType)
                    st = st & " )"

                    If bOk Then
                        bOk = GGlobal.MDB.ExecuteQuery(st)
                    End If

                    'close transaction
                    If GCommit Then
                        GGlobal.MDB.EndTransaction(bOk)
                    End If

                    If Not bOk Then
                        Exit For
                    End If
                Next
            End If

            'Adding data into TmpCDMTicketLabel
            If bOk Then
                For i = 1 To Tickets.Count
                    Dim TTicket As GTicket
                    TTicket = Tickets.Item(i)
                    ' One TmpCDMTicket row per unit from MinUnit to MaxUnit, with the unit in
                    ' Ticket_Usage. Example: MinUnit 1 and MaxUnit 3 give three rows with usage 1,
                    ' 2 and 3; a MaxUnit below MinUnit gives none.
                    For j = TTicket.MinUnit To Tickets.Item(i).MaxUnit
                        ' The label joins Tabul of code plus unit number (argument 5) with Tabul
                        ' of the ticket label (argument 26). Str puts a leading space before a
                        ' positive number, which Trim removes, so code T with unit 2 passes T2.
                        TicketCode.Value = GBasicGBGlobal_definst.GB.Tabul(TTicket.Code.Value & Trim(Str(j)), 5) & GBasicGBGlobal_definst.GB.Tabul(TTicket.Label.Value, 26)
                        'open transaction
                        If GCommit Then
                            bOk = GGlobal.MDB.BeginTransaction
                        End If
                        st = "Insert into TmpCDMTicket (CashDeskModel_CompanyCode,CashDeskModel_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Ticket_MaxUnit,Ticket_Label, Ticket_Usage) values ("
                        st = st & CashDeskModel.CompanyCode.VBtoSQL
                        st = st & ", " & CashDeskModel.Code.VBtoSQL
                        st = st & ", " & TTicket.CompanyCode.VBtoSQL
                        st = st & ", " & TTicket.Code.VBtoSQL
                        st = st & ", " & TTicket.MinUnit
                        st = st & ", " & TTicket.MaxUnit
                        st = st & ", " & TicketCode.VBtoSQL
                        st = st & ", " & j
                        st = st & " )"

                        If bOk Then
                            bOk = GGlobal.MDB.ExecuteQuery(st)
                        End If

                        'close transaction
                        If GCommit Then
                            GGlobal.MDB.EndTransaction(bOk)
                        End If

                        If Not bOk Then
                            ' Exit For here leaves only the unit loop; the test after Next j then
                            ' leaves the ticket loop too.
                            Exit For
                        End If
                    Next j
                    If Not bOk Then
                        Exit For
                    End If
                Next i
            End If
        End If

        'initialization
        GetPrivileges = bOk
    End Function

    ''' <summary>
    ''' Reads nbrTi rows from the current position into new GTicket objects appended to Tickets,
    ''' then closes the result set. It trusts nbrTi as the row count and never tests EOF, so the
    ''' count must come from the same query. Always returns True.
    ''' </summary>
    Private Function LoadTicket(ByRef Tickets As GCollectionGTicket, ByVal nbrTi As Integer, ByVal MyResult As GBasic.GMDBResultSet) As Boolean
        Dim j As Short
        Dim NewTicket As GTicket
        Dim bOk As Boolean

        bOk = True
        For j = 0 To nbrTi - 1
            'reading Privileges
            NewTicket = New GTicket

            NewTicket.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
            NewTicket.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
            NewTicket.MinUnit = MyResult.rdoColumns("MinUnit").Value
            NewTicket.MaxUnit = MyResult.rdoColumns("MaxUnit").Value
            NewTicket.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
            NewTicket.SortOrder = MyResult.rdoColumns("SortOrder").Value

            'Adding the ticket to the ticket collection
            Tickets.Add(NewTicket)

            'Getting the next ticket
            MyResult.MoveNext()
        Next
        'close the resultset
        If Not MyResult Is Nothing Then
            MyResult.Close()
        End If
        LoadTicket = bOk
    End Function

    ''' <summary>
    ''' Turns nbrPG price-group rows into GPriceGroup objects keyed by trimmed company code plus
    ''' code, so company C1 and code PG7 give key C1PG7, the key LoadContractCustomer looks up. When
    ''' the model has group links and a price group belongs to a group, that group must share a
    ''' ticket with the model's groups, or the price group is skipped. Closes MyResult at the end.
    ''' </summary>
    Private Function LoadPriceGroup(ByVal CashDeskModel As GCashDeskModel, ByRef PriceGroups As GCollectionGPriceGroup, ByVal nbrPG As Integer, ByVal MyResult As GBasic.GMDBResultSet, ByVal NbrGroup As Integer) As Boolean
        Dim j As Short
        Dim NewPriceGroup As GPriceGroup
        Dim bOk, AddPriceCategory As Boolean
        Dim st As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbrRows As Integer

        bOk = True

        'reading Privileges
        For j = 0 To nbrPG - 1
            AddPriceCategory = True
            NewPriceGroup = New GPriceGroup
            NewPriceGroup.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
            NewPriceGroup.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
            NewPriceGroup.Group_CompanyCode.SQLToVB(MyResult.rdoColumns("Group_CompanyCode").Value)
            NewPriceGroup.Group_Code.SQLToVB(MyResult.rdoColumns("Group_Code").Value)
            NewPriceGroup.Group_Type.SQLToVB(MyResult.rdoColumns("Group_Type").Value)
            NewPriceGroup.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
            NewPriceGroup.Sale.SQLToVB(MyResult.rdoColumns("Sale").Value, GGlobal.MDB.BaseType)
            NewPriceGroup.Loyalty.SQLToVB(MyResult.rdoColumns("Loyalty").Value, GGlobal.MDB.BaseType)
            NewPriceGroup.SortOrder = MyResult.rdoColumns("SortOrder").Value

            'we insert the price group only if it use at least one ticket
            'if the CashDeskModel have some link with group
            If NbrGroup <> 0 AndAlso NewPriceGroup.Group_Code.Value <> "" Then
                ' Self-join on GroupTicket: A holds tickets of the model's groups, B tickets of
                ' the price group's group, matched on company, code and MinUnit; any common ticket
                ' gives a count above zero.
                st = "SELECT COUNT(B.Ticket_Code) AS Nbr"
                st = st & " FROM GroupTicket A,GroupTicket B ,CashDeskModelGroup"
                st = st & " WHERE CashDeskModelGroup.CashDeskModel_CompanyCode" & CashDeskModel.CompanyCode.VBtoSQLEgal
                st = st & " AND CashDeskModelGroup.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
                st = st & " AND CashDeskModelGroup.Group_CompanyCode=A.Group_CompanyCode"
                st = st & " AND CashDeskModelGroup.Group_Type=A.Group_Type"
                st = st & " AND CashDeskModelGroup.Group_Code=A.Group_Code"
                st = st & " AND A.Ticket_CompanyCode=B.Ticket_CompanyCode"
                st = st & " AND A.Ticket_Code=B.Ticket_Code"
                st = st & " AND A.Ticket_MinUnit=B.Ticket_MinUnit"
                st = st & " AND B.Group_CompanyCode" & NewPriceGroup.Group_CompanyCode.VBtoSQLEgal
                st = st & " AND B.Group_Type" & NewPriceGroup.Group_Type.VBtoSQLEgal
                st = st & " AND B.Group_Code" & NewPriceGroup.Group_Code.VBtoSQLEgal

                bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)
                If bOk Then
                    If rs.rdoColumns("Nbr").Value = 0 Then
                        AddPriceCategory = False
                    End If
                    ' rs is closed inside the loop so the next price group can reuse it.
                    rs.Close()
                End If
            End If
            If bOk And AddPriceCategory Then
                ' The key is rebuilt from the raw column values with Trim, not taken from
                ' NewPriceGroup.
                PriceGroups.Add(NewPriceGroup, (Trim(CStr(MyResult.rdoColumns("CompanyCode").Value)) & Trim(CStr(MyResult.rdoColumns("Code").Value))))
            ElseIf Not bOk Then
                Exit For
            End If

            'Getting the next price category
            MyResult.MoveNext()
        Next
        'close the resultset
        If Not MyResult Is Nothing Then
            MyResult.Close()
        End If

        LoadPriceGroup = bOk
    End Function

    ''' <summary>
    ''' Keeps a contract customer only if its contract grants a price group present in PriceGroups.
    ''' Each customer is loaded through GGlobal.GDI.FindContractCustomer and handled by contract
    ''' type: standard, block and commercial contracts compare their ContractPriceGroup rows with
    ''' PriceGroups, bed-day and reservation contracts check their single PriceGroup_Code, and other
    ''' types are kept. A customer that cannot be loaded, or a failed query, stops the loop with
    ''' False.
    ''' </summary>
    Private Function LoadContractCustomer(ByRef PriceGroups As GCollectionGPriceGroup, ByRef ContractCustomers As GCollectionGContractCustomer, ByVal nbrCC As Integer, ByVal MyResult As GBasic.GMDBResultSet) As Boolean
        Dim nbrRows As Integer
        Dim j As Short
        Dim NewContractCustomer As GContractCustomer
        Dim CompanyCode As GBasic.GBString = New GBasic.GBString
        Dim ContractCustomerCode As GBasic.GBString = New GBasic.GBString
        Dim bOk, AddContractCustomer, FoundPriceGroup As Boolean
        Dim st As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim i As Short
        Dim TmpPriceGroup As Object
        Dim Contract As GAbstractGContract = Nothing

        ' TmpPriceGroup is an Object used late-bound; once set to GDI.GDCB by a block contract it
        ' keeps that value for later rows.
        TmpPriceGroup = Nothing

        bOk = True

        'reading contract customer
        For j = 0 To nbrCC - 1
            AddContractCustomer = True
            FoundPriceGroup = False

            'reading the contract customer
            NewContractCustomer = New GContractCustomer
            CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
            ContractCustomerCode.SQLToVB(MyResult.rdoColumns("Code").Value)

            'Reading the contract customer
            bOk = GGlobal.GDI.FindContractCustomer(CompanyCode, ContractCustomerCode, NewContractCustomer)

            If bOk Then
                Select Case NewContractCustomer.ContractType
                    Case GDeclaration.EContractCUType.ECCUTContract
                        'Finding the contract
                        Contract = Nothing
                        ' A contract that cannot be found drops the customer but does not fail the
                        ' load.
                        If GGlobal.GDI.FindContract(NewContractCustomer.Contract_CompanyCode, NewContractCustomer.Contract_Code, Contract) Then
                            ' find all pricegroup existant in the contract
                            ' then see if the pricegroup exist in the contractcustomer select column
                            st = "SELECT PriceGroup_CompanyCode as PGCompanyCode,PriceGroup_Code AS Code FROM ContractPriceGroup"
                            st = st & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
                            st = st & " AND Contract_Code" & Contract.Code.VBtoSQLEgal

                            'Execute SQL instruction
                            bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)
                            ' A contract without any price group drops the customer.
                            If nbrRows = 0 Then
                                AddContractCustomer = False
                            Else
                                'Reading each price group link to the contract
                                For i = 0 To nbrRows - 1
                                    ' The key is trimmed company code plus trimmed code, the same
                                    ' form LoadPriceGroup uses; the first hit is enough to keep
                                    ' the customer.
                                    FoundPriceGroup = PriceGroups.ExistItem(Trim(CStr(rs.rdoColumns("PGCompanyCode").Value)) & Trim(CStr(rs.rdoColumns("Code").Value)))
                                    If FoundPriceGroup Then
                                        Exit For
                                    End If
                                    rs.MoveNext()
                                Next
                                If Not FoundPriceGroup Then
                                    AddContractCustomer = False
                                End If
                            End If
                            'close the resultset
                            If Not rs Is Nothing Then
                                rs.Close()
                            End If
                        Else
                            AddContractCustomer = False
                        End If
                    Case GDeclaration.EContractCUType.ECCUTBlockContract
                        Contract = Nothing

                        ' Block contracts are looked up through GDI.GDCB; when it is Nothing and
                        ' no earlier row set TmpPriceGroup, the customer is dropped.
                        If NewContractCustomer.ContractType = GDeclaration.EContractCUType.ECCUTBlockContract AndAlso GDI.GDCB IsNot Nothing Then
                            TmpPriceGroup = GDI.GDCB
                        End If

                        'Finding the contract
                        If Not TmpPriceGroup Is Nothing Then
                            If TmpPriceGroup.FindContract(NewContractCustomer.Contract_CompanyCode, NewContractCustomer.Contract_Code, Contract) Then
                                ' find all pricegroup existant in the contract
                                ' then see if the pricegroup exist in the contractcustomer select column
                                st = "SELECT PriceGroup_CompanyCode as PGCompanyCode,PriceGroup_Code AS Code FROM ContractPriceGroup "
                                st = st & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
                                st = st & " AND Contract_Code" & Contract.Code.VBtoSQLEgal

                                'Execute SQL instruction
                                bOk = TmpPriceGroup.ExecuteQueryWithResult(st, rs, nbrRows)

                                If nbrRows = 0 Then
                                    AddContractCustomer = False
                                Else
                                    'Reading each price group link to the contract
                                    For i = 0 To nbrRows - 1
                                        FoundPriceGroup = PriceGroups.ExistItem(Trim(CStr(rs.rdoColumns("PGCompanyCode").Value)) & Trim(CStr(rs.rdoColumns("Code").Value)))
                                        If FoundPriceGroup Then
                                            Exit For
                                        End If
                                        rs.MoveNext()
                                    Next
                                    If Not FoundPriceGroup Then
                                        AddContractCustomer = False
                                    End If
                                End If
                                'close the resultset
                                If Not rs Is Nothing Then
                                    rs.Close()
                                End If
                            Else
                                AddContractCustomer = False
                            End If
                        Else
                            AddContractCustomer = False
                        End If
                    Case GDeclaration.EContractCUType.ECCUTBedDayContract
                        Contract = Nothing
                        If Not GDI.GDCBedDay Is Nothing Then
                            If GDI.GDCBedDay.FindContract(NewContractCustomer.Contract_CompanyCode, NewContractCustomer.Contract_Code, Contract) Then
                                ' Bed-day contracts carry one price group, read late-bound through
                                ' CObj; an empty code drops the customer.
                                If CObj(Contract).PriceGroup_Code.value = "" Then
                                    AddContractCustomer = False
                                Else
                                    ' This key joins the contract's company and price-group values
                                    ' without Trim.
                                    If Not PriceGroups.ExistItem(Contract.CompanyCode.Value & CObj(Contract).PriceGroup_Code.value) Then
                                        AddContractCustomer = False
                                    End If
                                End If
                            Else
                                AddContractCustomer = False
                            End If
                        Else
                            AddContractCustomer = False
                        End If
                    Case GDeclaration.EContractCUType.ECCUTReservationContract
                        Contract = Nothing
                        If Not GDI.GDCReservation Is Nothing Then
                            ' Reservation contracts follow the same single price-group rule as
                            ' bed-day contracts, through GDI.GDCReservation.
                            If GDI.GDCReservation.FindContract(NewContractCustomer.Contract_CompanyCode, NewContractCustomer.Contract_Code, Contract) Then
                                If CObj(Contract).PriceGroup_Code.value = "" Then
                                    AddContractCustomer = False
                                Else
                                    If Not PriceGroups.ExistItem(Contract.CompanyCode.Value & CObj(Contract).PriceGroup_Code.value) Then
                                        AddContractCustomer = False
                                    End If
                                End If
                            Else
                                AddContractCustomer = False
                            End If
                        Else
                            AddContractCustomer = False
                        End If
                    Case GDeclaration.EContractCUType.ECCUTCommContract
                        Contract = Nothing
                        If Not GDI.GDCComm Is Nothing Then
                            'Find the contract
                            If GDI.GDCComm.FindContract(NewContractCustomer.Contract_CompanyCode, NewContractCustomer.Contract_Code, Contract) Then
                                ' find all pricegroup existant in the contract
                                ' then see if the pricegroup exist in the contractcustomer select column
                                st = "SELECT PriceGroup_CompanyCode as PGCompanyCode,PriceGroup_Code AS Code FROM ContractPriceGroup"
                                st = st & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
                                st = st & " AND Contract_Code" & Contract.Code.VBtoSQLEgal
                                bOk = GDI.GDCComm.ExecuteQueryWithResult(st, rs, nbrRows)
                                If nbrRows = 0 Then
                                    AddContractCustomer = False
                                Else
                                    'Reading each price group link to the contract
                                    For i = 0 To nbrRows - 1
                                        FoundPriceGroup = PriceGroups.ExistItem(Trim(CStr(rs.rdoColumns("PGCompanyCode").Value)) & Trim(CStr(rs.rdoColumns("Code").Value)))
                                        If FoundPriceGroup Then
                                            Exit For
                                        End If
                                        rs.MoveNext()
                                    Next
                                    If Not FoundPriceGroup Then
                                        AddContractCustomer = False
                                    End If
                                End If
                                ' close the resultset
                                If Not rs Is Nothing Then
                                    rs.Close()
                                End If
                            Else
                                AddContractCustomer = False
                            End If
                        Else
                            AddContractCustomer = False
                        End If
                    Case Else
                        ' Contract types not listed above are kept without any check.
                        AddContractCustomer = True
                End Select
            End If

            'we insert the contract customer only if the associated block contract
            'is lnk to a price category and a group not void

            If bOk And AddContractCustomer Then
                ' Customers are added without a key, in result order.
                ContractCustomers.Add(NewContractCustomer)
            ElseIf Not bOk Then
                Exit For
            End If

            'Getting the next contract customer
            MyResult.MoveNext()
        Next

        'close the resultset
        If Not MyResult Is Nothing Then
            MyResult.Close()
        End If

        LoadContractCustomer = bOk
    End Function

    ''' <summary>
    ''' Builds a bit mask of actions allowed on the desk from its Transmission links:
    ''' EAMCashDeskAddNew if it has an internal-download master, EAMCashDeskUpdateMachine if it has
    ''' an internal-upload master, EAMCashDeskModelUpdateHistorical if no internal-download link
    ''' exists anywhere or it is an internal-download master, EAMCashDeskModelDownload if it is an
    ''' internal-upload master. A failed query leaves its bit clear. Example: a desk with a download
    ''' master and no slaves gets only EAMCashDeskAddNew.
    ''' </summary>
    Public Function GetAuthorization(ByVal CashDesk As GCashDesk) As Short
        Dim q As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbr As Integer
        Dim st As Short

        st = 0

        'Read : Send and master of cash desk int
        q = "SELECT Master_Code FROM Transmission"
        q = q & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        q = q & " AND Code" & CashDesk.Code.VBtoSQLEgal
        q = q & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDInternalDownload

        If MDB.ExecuteQueryWithResult(q, rs, nbr) Then
            If nbr <> 0 Then
                st = st Or GDeclaration.EAuthorizationMask.EAMCashDeskAddNew
            End If
        End If

        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If

        'Read : Receive (only internal)
        q = "SELECT Master_Code FROM Transmission"
        q = q & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        q = q & " AND Code" & CashDesk.Code.VBtoSQLEgal
        q = q & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDInternalUpload

        If MDB.ExecuteQueryWithResult(q, rs, nbr) Then
            If nbr <> 0 Then
                st = st Or GDeclaration.EAuthorizationMask.EAMCashDeskUpdateMachine
            End If
        End If

        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If

        'Read : Incoming sale, incoming reception
        q = "SELECT Code FROM Transmission"
        ' No desk filter: this check looks at the whole table, so any download link anywhere
        ' clears the condition.
        q = q & " WHERE TFunction=" & GDeclaration.ETransmissionDirection.ETDInternalDownload

        If MDB.ExecuteQueryWithResult(q, rs, nbr) Then
            If nbr = 0 Then
                ' The same bit can be set by this check or the next one; Or-ing it twice changes
                ' nothing.
                st = st Or GDeclaration.EAuthorizationMask.EAMCashDeskModelUpdateHistorical
            End If
        End If

        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If

        'Read : Income order, Income Inventory
        q = "SELECT Code FROM Transmission"
        ' Here the desk is the master side of download links.
        q = q & " WHERE Master_CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        q = q & " AND Master_Code" & CashDesk.Code.VBtoSQLEgal
        q = q & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDInternalDownload

        If MDB.ExecuteQueryWithResult(q, rs, nbr) Then
            If nbr <> 0 Then
                st = st Or GDeclaration.EAuthorizationMask.EAMCashDeskModelUpdateHistorical
            End If
        End If

        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If

        'Read : Send internal data through ftp
        q = "SELECT Code FROM Transmission"
        q = q & " WHERE Master_CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        q = q & " AND Master_Code" & CashDesk.Code.VBtoSQLEgal
        q = q & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDInternalUpload

        If MDB.ExecuteQueryWithResult(q, rs, nbr) Then
            If nbr <> 0 Then
                st = st Or GDeclaration.EAuthorizationMask.EAMCashDeskModelDownload
            End If
        End If

        'close the resultset
        If Not rs Is Nothing Then
            rs.Close()
        End If

        GetAuthorization = st
    End Function

    ''' <summary>
    ''' Sets pb_result True when any desk of type "2-INT" exists in any company; the return value
    ''' only reports whether the query ran, and pb_result is untouched when it fails.
    ''' </summary>
    Public Function WithAtLeastOneInterCentral(ByRef pb_result As Boolean) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim bOk As Boolean
        Dim nbrCentral As Integer
        Dim st As String
        Dim type As GBasic.GBString = New GBasic.GBString

        type.Value = "2-INT"

        'Search intermediate cash desk
        st = "SELECT CashDeskType_Code FROM CashDesk"
        st = st & " WHERE CashDeskType_Code" & type.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrCentral)

        If bOk Then

            If nbrCentral > 0 Then
                pb_result = True
            Else
                pb_result = False
            End If

            'Close the resulset
            rs.Close()
        End If

        WithAtLeastOneInterCentral = bOk
    End Function

#Region "Code copy"
    ''' <summary>
    ''' True only when CashDesk has the given desk as its internal-download master; a failed query
    ''' also returns False. The result set is closed after the return value is assigned, still
    ''' before the function exits.
    ''' </summary>
    Public Function IsOkToCopyGDFrom(ByVal CashDesk As GCashDesk, ByVal CompanyCode As GBasic.GBString, ByVal CashdeskCode As GBasic.GBString) As Boolean
        Dim st As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbrRows As Integer
        Dim bOk As Boolean

        st = "SELECT Master_Code FROM Transmission"
        st = st & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        st = st & " AND Code" & CashDesk.Code.VBtoSQLEgal
        st = st & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDInternalDownload
        st = st & " AND Master_CompanyCode" & CompanyCode.VBtoSQLEgal
        st = st & " AND Master_Code" & CashdeskCode.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)

        If bOk Then
            If nbrRows <> 0 Then
                bOk = True
            Else
                bOk = False
            End If
        End If

        IsOkToCopyGDFrom = bOk

        If Not rs Is Nothing Then
            rs.Close()
        End If
    End Function

    ''' <summary>
    ''' True only when desk CashdeskCode, in CashDesk's company, has CashDesk as its internal-upload
    ''' master, with the master company taken from CompanyCode. The roles are reversed from
    ''' IsOkToCopyGDFrom: CashDesk is the master here. A failed query returns False.
    ''' </summary>
    Public Function IsOkToCopyCashStateFrom(ByVal CashDesk As GCashDesk, ByVal CompanyCode As GBasic.GBString, ByVal CashdeskCode As GBasic.GBString) As Boolean
        Dim st As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbrRows As Integer
        Dim bOk As Boolean

        st = "SELECT Code FROM Transmission"
        st = st & " WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        st = st & " AND Code" & CashdeskCode.VBtoSQLEgal
        st = st & " AND TFunction=" & GDeclaration.ETransmissionDirection.ETDInternalUpload
        st = st & " AND Master_CompanyCode" & CompanyCode.VBtoSQLEgal
        st = st & " AND Master_Code" & CashDesk.Code.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)

        If bOk Then
            If nbrRows <> 0 Then
                bOk = True
            Else
                bOk = False
            End If
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        IsOkToCopyCashStateFrom = bOk
    End Function

    ''' <summary>
    ''' True when the desk is an internal-upload master of some desk and itself has an
    ''' internal-upload master, so it sits in the middle of an upload chain. A pairs the desk as
    ''' master, B the same desk as slave. A failed query returns False.
    ''' </summary>
    Public Function IsMasterCashDeskForAccounting(ByVal CashDesk As GCashDesk) As Boolean
        Dim m_rs As GBasic.GMDBResultSet = Nothing
        Dim m_st As String
        Dim m_bOk As Boolean
        Dim m_nbrRows As Integer

        m_bOk = False

        m_st = "SELECT count(*) AS NBR FROM Transmission AS A, Transmission AS B"
        m_st = m_st & " WHERE A.Master_CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        m_st = m_st & " AND A.Master_Code" & CashDesk.Code.VBtoSQLEgal
        m_st = m_st & " AND A.TFunction=" & GDeclaration.ETransmissionDirection.ETDInternalUpload
        m_st = m_st & " AND A.Master_CompanyCode=B.CompanyCode"
        m_st = m_st & " AND A.Master_Code=B.Code"
        m_st = m_st & " AND B.TFunction=" & GDeclaration.ETransmissionDirection.ETDInternalUpload

        m_bOk = MDB.ExecuteQueryWithResult(m_st, m_rs, m_nbrRows)

        If m_bOk Then
            If m_rs.rdoColumns("NBR").Value > 0 Then
                m_bOk = True
            Else
                m_bOk = False
            End If
        End If

        'close result set
        If Not m_rs Is Nothing Then
            m_rs.Close()
        End If

        IsMasterCashDeskForAccounting = m_bOk
    End Function

    ''' <summary>
    ''' result comes from the desk's own TypeCodeIs with mask 15; the function itself returns True
    ''' on every call.
    ''' </summary>
    Public Function IsCentral(ByVal CashDesk As GCashDesk, ByRef result As Boolean) As Boolean
        result = CashDesk.TypeCodeIs(15)

        Return True
    End Function

    ''' <summary>
    ''' Tests the desk's type code against a bit mask: 1 "0-CEN", 2 "1-AUX", 4 "2-INT", 8 "3-AIC",
    ''' 16 "4-CDK", 32 "5-SMC". The first branch with its bit set and its code matching returns
    ''' True. Example: mask 6 with "2-INT" fails the first two branches and matches on bit 4; the
    ''' same mask with "0-CEN" gives False. An empty type code always gives False.
    ''' </summary>
    Public Function TypeCodeIs(ByVal p_cashDesk As GCashDesk, ByRef pi_types As Short) As Boolean
        If Not p_cashDesk.CashDeskType_Code.Value = "" Then
            If (pi_types And 1) = 1 And p_cashDesk.CashDeskType_Code.Value = "0-CEN" Then
                TypeCodeIs = True
                Exit Function
            ElseIf (pi_types And 2) = 2 And p_cashDesk.CashDeskType_Code.Value = "1-AUX" Then
                TypeCodeIs = True
                Exit Function
            ElseIf (pi_types And 4) = 4 And p_cashDesk.CashDeskType_Code.Value = "2-INT" Then
                TypeCodeIs = True
                Exit Function
            ElseIf (pi_types And 8) = 8 And p_cashDesk.CashDeskType_Code.Value = "3-AIC" Then
                TypeCodeIs = True
                Exit Function
            ElseIf (pi_types And 16) = 16 And p_cashDesk.CashDeskType_Code.Value = "4-CDK" Then
                TypeCodeIs = True
                Exit Function
            ElseIf (pi_types And 32) = 32 And p_cashDesk.CashDeskType_Code.Value = "5-SMC" Then
                TypeCodeIs = True
                Exit Function
            Else
                TypeCodeIs = False
                Exit Function
            End If
        End If

        TypeCodeIs = False
    End Function

    ''' <summary>
    ''' Checks the company's limit of sale desks: counts the company's other desks with Sale set,
    ''' excluding this desk's code, and fails when that count reaches Company.CashDeskLimit.
    ''' Example: limit 3 with three other sale desks gives False; with two it gives True. The
    ''' company comes from Company.Code, not CashDesk.CompanyCode.
    ''' </summary>
    Public Function SaleCashDeskIsOk(ByVal CashDesk As GCashDesk, ByVal Company As GCompany) As Boolean
        Dim bOk As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim st As String
        Dim nbrRows As Integer
        Dim BoolTrue As GBasic.GBBoolean = New GBasic.GBBoolean

        bOk = True
        BoolTrue.Value = True

        st = " SELECT COUNT(*) AS NBR "
        st = st & " FROM CashDesk "
        st = st & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
        st = st & " AND Code" & CashDesk.Code.VBtoSQLDiff
        st = st & " AND Sale=" & BoolTrue.VBtoSQL(GGlobal.MDB.BaseType)

        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)

        If bOk Then
            If rs.rdoColumns("NBR").Value >= Company.CashDeskLimit Then
                bOk = False
            Else
                bOk = True
            End If
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        SaleCashDeskIsOk = bOk
    End Function

    ''' <summary>
    ''' Same check for order desks against Company.CDKOrderLimit, but with a strict greater-than:
    ''' limit 3 and three other order desks still give True; four give False.
    ''' </summary>
    Public Function OrderCashDeskIsOk(ByVal CashDesk As GCashDesk, ByVal Company As GCompany) As Boolean
        Dim bOk As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim st As String
        Dim nbrRows As Integer
        Dim BoolTrue As GBasic.GBBoolean = New GBasic.GBBoolean

        bOk = True
        BoolTrue.Value = True

        st = " SELECT COUNT(*) AS NBR "
        st = st & " FROM CashDesk "
        st = st & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
        st = st & " AND Code" & CashDesk.Code.VBtoSQLDiff
        st = st & " AND COrder=" & BoolTrue.VBtoSQL(GGlobal.MDB.BaseType)

        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)

        If bOk Then
            If rs.rdoColumns("NBR").Value > Company.CDKOrderLimit Then
                bOk = False
            Else
                bOk = True
            End If
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        OrderCashDeskIsOk = bOk
    End Function

    ''' <summary>
    ''' Registers the desk as open in TmpCashDeskOpen for Mode. A desk already open in that Mode is
    ''' first disconnected. In Mode 1, when no other desk of the model is open and the model's
    ''' TmpCashDeskModelOpen date is missing or older than GGlobal.GDI.LastUpdateDate, Confirm is
    ''' set and the model's TmpCDM snapshot is rebuilt through GetPrivileges. The open row, the
    ''' model date and the snapshot are written in one transaction.
    ''' </summary>
    Public Function ConnectCashDesk(ByVal CashDesk As GCashDesk, ByVal CashDeskModel As GCashDeskModel, ByVal UserCode As GBasic.GBString, ByVal Mode As Byte) As Boolean
        Dim bOk As Boolean
        Dim PriceGroups As GCollectionGPriceGroup = New GCollectionGPriceGroup
        Dim Companys As GCollectionGCompany = New GCollectionGCompany
        Dim ContractCustomers As GCollectionGContractCustomer = New GCollectionGContractCustomer
        Dim Tickets As GCollectionGTicket = New GCollectionGTicket
        Dim OpenCDM As Boolean
        Dim OpenCDMExist As Boolean

        Dim CashDeskModelCode As GBasic.GBString
        Dim CompanyCode As GBasic.GBString
        Dim CashDeskCode As GBasic.GBString
        Dim NbrTmpCD As Integer
        Dim openDateCDM As GBasic.GBDate
        Dim openDateCD As GBasic.GBDate
        Dim Confirm As Boolean

        'Reading the Date selected
        openDateCD = New GBasic.GBDate
        openDateCD.Value = Now

        openDateCDM = New GBasic.GBDate

        ' A missing model is stored as an empty CashDeskModelCode in the open row; Mode 1 reads
        ' CashDeskModel.Code directly, so that mode needs a model.
        If CashDeskModel Is Nothing Then
            CashDeskModelCode = New GBasic.GBString
            CashDeskModelCode.Value = ""
        Else
            CashDeskModelCode = CashDeskModel.Code
        End If

        CompanyCode = CashDesk.CompanyCode
        CashDeskCode = CashDesk.Code
        ' Nothing for the three optional outputs makes FindTmpCashDeskOpen skip copying those
        ' columns; only OpenCDM is used.
        bOk = FindTmpCashDeskOpen(CompanyCode, CashDeskCode, Mode, Nothing, Nothing, Nothing, OpenCDM)

        If bOk Then
            'disconnect the cash desk if cash desk was already open
            If OpenCDM Then
                ' DisconnectCashDesk commits its delete in its own transaction, so it stays even
                ' if the later transaction fails.
                bOk = DisconnectCashDesk(CashDesk, Mode)
            End If

            If bOk Then
                'checking if I must update the cash desk modifications
                If Mode = 1 Then
                    ' Runs after the desk's own row was removed, so NbrTmpCD counts only other
                    ' desks of the model open in this Mode; only when none is open is a refresh
                    ' considered.
                    bOk = GetNbrTmpCashDeskOpen(CashDesk.CompanyCode, CashDeskModel.Code, Mode, NbrTmpCD)
                    ' Exit Function here returns False, the default value of the result.
                    If Not bOk Then Exit Function 'Sortie
                    If NbrTmpCD = 0 Then
                        bOk = FindTmpCashDeskModelOpen(CashDesk.CompanyCode, CashDeskModel.Code, openDateCDM, OpenCDMExist)
                        If Not bOk Then Exit Function 'Sortie
                        ' Example: no TmpCashDeskModelOpen row gives Confirm True; a row whose
                        ' date LastUpdateDate.IsSupTo reports as earlier also gives True;
                        ' otherwise the existing snapshot is kept.
                        Confirm = Not OpenCDMExist Or (GGlobal.GDI.LastUpdateDate.IsSupTo(openDateCDM))
                    End If
                End If

                'Creating some Historic inforamtion
                bOk = GGlobal.MDB.BeginTransaction()

                If bOk Then
                    ' GCommit False: the insert joins the transaction opened just above.
                    bOk = AddNewTmpCashDeskOpen(CashDesk.CompanyCode, CashDesk.Code, Mode, CashDeskModelCode, UserCode, openDateCD, False)
                End If

                If bOk And Confirm Then
                    If OpenCDMExist Then
                        bOk = UpdateTmpCashDeskModelOpen(CashDesk.CompanyCode, CashDeskModel.Code, openDateCD, False)
                    Else
                        bOk = AddNewTmpCashDeskModelOpen(CashDesk.CompanyCode, CashDeskModel.Code, openDateCD, False)
                    End If
                    If bOk Then
                        ' GCommit False with both insert flags True clears and refills the model's
                        ' four TmpCDM tables inside this method's transaction; the collections are
                        ' fresh locals, so only the database writes matter.
                        bOk = Me.GetPrivileges(CashDeskModel, Companys, ContractCustomers, PriceGroups, Tickets, True, True, False)
                    End If
                End If

                'close the transaction with the correct status
                GGlobal.MDB.EndTransaction(bOk)

                'initialization
                ConnectCashDesk = bOk
            End If
        End If
    End Function

    ''' <summary>
    ''' Removes the desk's TmpCashDeskOpen rows for Mode, committing in its own transaction.
    ''' </summary>
    Public Function DisconnectCashDesk(ByVal CashDesk As GCashDesk, ByVal Mode As Byte) As Boolean
        Dim bOk As Boolean

        bOk = DeleteTmpCashDeskOpen(CashDesk.CompanyCode, CashDesk.Code, Mode, True)

        DisconnectCashDesk = bOk
    End Function

    ''' <summary>
    ''' Inserts one TmpCashDeskOpen row; ConnectCashDesk calls it with GCommit False inside its own
    ''' transaction.
    ''' </summary>
    Private Function AddNewTmpCashDeskOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashdeskCode As GBasic.GBString, ByVal Mode As Byte, ByVal CashDeskModelCode As GBasic.GBString, ByVal UserCode As GBasic.GBString, ByVal OpenDate As GBasic.GBDate, ByVal GCommit As Boolean) As Boolean
        Dim st As String
        Dim bOk As Boolean

        bOk = True

        'creating an Insert instruction
        st = "INSERT INTO TmpCashDeskOpen (CompanyCode,CashDeskModelCode,CashDeskCode,UserCode,OpenDate,Mode)"
        st = st & " VALUES (" & CompanyCode.VBtoSQL
        st = st & "," & CashDeskModelCode.VBtoSQL
        st = st & "," & CashdeskCode.VBtoSQL
        st = st & "," & UserCode.VBtoSQL
        st = st & "," & OpenDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & "," & Mode
        st = st & ")"

        'execute the SQL instruction
        If GCommit Then
            bOk = MDB.BeginTransaction
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "AddNewTmpCashDeskOpen"
            GDI.Error.Info = CompanyCode.Value & " " & CashdeskCode.Value & " " & Mode
        End If

        AddNewTmpCashDeskOpen = bOk
    End Function

    ''' <summary>
    ''' Deletes the desk's open rows for one Mode; rows of other modes remain.
    ''' </summary>
    Private Function DeleteTmpCashDeskOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashdeskCode As GBasic.GBString, ByVal Mode As Byte, ByVal GCommit As Boolean) As Boolean
        Dim st As String
        Dim bOk As Boolean

        bOk = True

        st = "DELETE FROM TmpCashDeskOpen WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        st = st & " AND CashDeskCode" & CashdeskCode.VBtoSQLEgal
        st = st & " AND Mode = " & Mode

        'execute the SQL instruction
        If GCommit Then
            bOk = MDB.BeginTransaction
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "DeleteTmpCashDeskOpen"
            GDI.Error.Info = CompanyCode.Value & " " & CashdeskCode.Value & " " & Mode
        End If

        DeleteTmpCashDeskOpen = bOk

    End Function

    ''' <summary>
    ''' Reports through bFound whether the desk has an open row for Mode, and copies the model code,
    ''' user code and open date into whichever outputs are not Nothing. Only the first row is read.
    ''' bFound is reset to False first, so a failed query leaves it False.
    ''' </summary>
    Private Function FindTmpCashDeskOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashdeskCode As GBasic.GBString,
                                         ByVal Mode As Byte, ByRef CashDeskModelCode As GBasic.GBString, ByRef UserCode As GBasic.GBString,
                                         ByRef OpenDate As GBasic.GBDate, ByRef bFound As Boolean) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim bOk As Boolean
        Dim st As String

        bFound = False

        st = "SELECT * FROM TmpCashDeskOpen WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        st = st & " AND CashDeskCode" & CashdeskCode.VBtoSQLEgal
        st = st & " AND Mode=" & Mode

        bOk = MDB.ExecuteQueryWithResultNoNbr(st, rs)

        If bOk Then
            If Not rs.EOF Then
                bFound = True
                If Not CashDeskModelCode Is Nothing Then
                    CashDeskModelCode.SQLToVB((rs.rdoColumns("CashDeskModelCode").Value))
                End If
                If Not UserCode Is Nothing Then
                    UserCode.SQLToVB(rs.rdoColumns("UserCode").Value)
                End If
                If Not OpenDate Is Nothing Then
                    OpenDate.SQLToVB((rs.rdoColumns("OpenDate").Value))
                End If
            End If
        End If

        'close the resultset
        If Not rs Is Nothing Then
            rs.Close()
        End If

        FindTmpCashDeskOpen = bOk
    End Function

    ''' <summary>
    ''' Counts open rows for a model in one Mode; Nbr is left unchanged when the query fails.
    ''' </summary>
    Private Function GetNbrTmpCashDeskOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByVal Mode As Byte, ByRef Nbr As Integer) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim bOk As Boolean
        Dim st As String

        st = "SELECT Count(*) AS Nbr FROM TmpCashDeskOpen WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        st = st & " AND CashDeskModelCode" & CashDeskModelCode.VBtoSQLEgal
        st = st & " AND Mode=" & Mode

        bOk = MDB.ExecuteQueryWithResultNoNbr(st, rs)

        If bOk Then
            Nbr = rs.rdoColumns("Nbr").Value
        End If

        'close the resultset
        If Not rs Is Nothing Then
            rs.Close()
        End If

        GetNbrTmpCashDeskOpen = bOk
    End Function

    ''' <summary>
    ''' Looks for the model's open-date row; bFound False means none exists, and OpenDate is filled
    ''' only when found and not Nothing.
    ''' </summary>
    Private Function FindTmpCashDeskModelOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByRef OpenDate As GBasic.GBDate, ByRef bFound As Boolean) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim bOk As Boolean
        Dim st As String

        bFound = False

        st = "SELECT * FROM TmpCashDeskModelOpen WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        st = st & " AND CashDeskModelCode" & CashDeskModelCode.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResultNoNbr(st, rs)

        If bOk Then
            If Not rs.EOF Then
                bFound = True
                If Not OpenDate Is Nothing Then
                    OpenDate.SQLToVB((rs.rdoColumns("OpenDate").Value))
                End If
            End If
        End If

        'close the resultset
        If Not rs Is Nothing Then
            rs.Close()
        End If

        FindTmpCashDeskModelOpen = bOk
    End Function

    ''' <summary>
    ''' Inserts the model's open-date row; ConnectCashDesk uses it when FindTmpCashDeskModelOpen
    ''' found none.
    ''' </summary>
    Private Function AddNewTmpCashDeskModelOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByVal OpenDate As GBasic.GBDate, ByVal GCommit As Boolean) As Boolean
        Dim st As String
        Dim bOk As Boolean

        bOk = True

        'creating an Insert instruction

        st = "INSERT INTO TmpCashDeskModelOpen (CompanyCode,CashDeskModelCode,OpenDate)"
        st = st & " VALUES (" & CompanyCode.VBtoSQL
        st = st & "," & CashDeskModelCode.VBtoSQL
        st = st & "," & OpenDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & ")"

        'execute the SQL instruction
        If GCommit Then
            bOk = MDB.BeginTransaction
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "AddNewTmpCashDeskModelOpen"
            GDI.Error.Info = CompanyCode.Value & " " & CashDeskModelCode.Value
        End If

        AddNewTmpCashDeskModelOpen = bOk
    End Function

    ''' <summary>
    ''' Moves the model's open date to OpenDate; ConnectCashDesk passes the desk's open time, so a
    ''' later LastUpdateDate is needed before the next rebuild.
    ''' </summary>
    Private Function UpdateTmpCashDeskModelOpen(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByVal OpenDate As GBasic.GBDate, ByVal GCommit As Boolean) As Boolean
        Dim st As String
        Dim bOk As Boolean

        bOk = True

        st = "UPDATE TmpCashDeskModelOpen SET OpenDate = " & OpenDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        st = st & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        st = st & " AND CashDeskModelCode" & CashDeskModelCode.VBtoSQLEgal

        'execute the SQL instruction
        If GCommit Then
            bOk = MDB.BeginTransaction
        End If
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        'check if the SQL instruction is well done
        If Not bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "UpdateTmpCashDeskModelOpen"
            GDI.Error.Info = CompanyCode.Value & " " & CashDeskModelCode.Value
        End If

        UpdateTmpCashDeskModelOpen = bOk
    End Function

    ''' <summary>
    ''' Deletes the model's rows from TmpCDMCompany, TmpCDMContractCustomer, TmpCDMPriceGroup and
    ''' TmpCDMTicket, sharing the WHERE clause built once in q, and stops at the first failure.
    ''' </summary>
    Private Function ResetTmpCDMTables(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Dim bOk As Boolean
        Dim st As String
        Dim q As String

        bOk = True

        q = " WHERE CashDeskModel_CompanyCode" & CompanyCode.VBtoSQLEgal
        q = q & " AND CashDeskModel_Code" & CashDeskModelCode.VBtoSQLEgal

        If GCommit Then
            bOk = MDB.BeginTransaction
        End If

        'updating TmpCDMCompany
        st = " DELETE FROM TmpCDMCompany" & q
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'updating TmpCDMContractCustomer
        st = " DELETE FROM TmpCDMContractCustomer" & q
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'updating TmpCDMPriceGroup
        st = " DELETE FROM TmpCDMPriceGroup" & q
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'updating TmpCDMTicket
        st = " DELETE FROM TmpCDMTicket" & q
        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        ResetTmpCDMTables = bOk
    End Function

    ''' <summary>
    ''' Empties both open tables and all four TmpCDM tables for every company, stopping at the first
    ''' failed delete. No transaction is opened here, so deletes already done stay done unless the
    ''' caller holds a transaction.
    ''' </summary>
    Public Function ResetTmpCashDeskOpen() As Boolean
        Dim st As String
        Dim bOk As Boolean

        'deleting TmpCashDeskOpen and TmpCashDeskModelOpen
        st = "DELETE FROM TmpCashDeskOpen"

        bOk = MDB.ExecuteQuery(st)

        st = "DELETE FROM TmpCashDeskModelOpen"

        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'deleting TmpCDMCompany
        st = "DELETE FROM TmpCDMCompany"

        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'deleting TmpCDMContractCustomer
        st = "DELETE FROM TmpCDMContractCustomer"

        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'deleting TmpCDMPriceGroup
        st = "DELETE FROM TmpCDMPriceGroup"

        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        'deleting TmpCDMTicket
        st = "DELETE FROM TmpCDMTicket"

        If bOk Then
            bOk = MDB.ExecuteQuery(st)
        End If

        ResetTmpCashDeskOpen = bOk
    End Function

#End Region

    ''' <summary>
    ''' Adds every desk of the company, ordered by Code, to p_cashDesks keyed by desk code. Only
    ''' key, label, calendar, model, date, lock key, Sale and TicketMachine columns are mapped;
    ''' other settings keep the defaults of a new GCashDesk. Returns True only when the query
    ''' succeeded and p_cashDesks is non-empty afterwards, so a company without desks gives False.
    ''' </summary>
    Public Function GetAllCashDesks(ByVal p_companyCode As GBasic.GBString, ByRef p_cashDesks As GCollectionGCashDesk) As Boolean
        Dim m_st As String
        Dim m_rs As GBasic.GMDBResultSet = Nothing
        Dim m_nbrRows As Integer
        Dim m_cash As GCashDesk = New GCashDesk
        Dim m_bOk As Boolean

        m_bOk = True

        m_st = "SELECT * "
        m_st = m_st & " FROM CashDesk"
        ' The filter uses = with VBtoSQL rather than VBtoSQLEgal.
        m_st = m_st & " WHERE CompanyCode = " & p_companyCode.VBtoSQL
        m_st = m_st & " ORDER BY Code"

        m_bOk = MDB.ExecuteQueryWithResult(m_st, m_rs, m_nbrRows)

        If m_bOk Then
            If m_nbrRows <> 0 Then
                While Not m_rs.EOF
                    m_cash = New GCashDesk

                    'Init the current cash desk
                    m_cash.Calendar_Code.SQLToVB((m_rs.rdoColumns("Calendar_Code").Value))
                    m_cash.Calendar_CompanyCode.SQLToVB((m_rs.rdoColumns("Calendar_CompanyCode").Value))
                    m_cash.Calendar_Type.SQLToVB((m_rs.rdoColumns("Calendar_Type").Value))
                    m_cash.CashDeskModel_Code.SQLToVB((m_rs.rdoColumns("CashDeskModel_Code").Value))
                    m_cash.CashDeskModel_CompanyCode.SQLToVB((m_rs.rdoColumns("CashDeskModel_CompanyCode").Value))
                    m_cash.Code.SQLToVB((m_rs.rdoColumns("Code").Value))
                    m_cash.CompanyCode.SQLToVB((m_rs.rdoColumns("CompanyCode").Value))
                    m_cash.InsertDate.SQLToVB((m_rs.rdoColumns("InsertDate").Value))
                    m_cash.Label.SQLToVB((m_rs.rdoColumns("Label").Value))
                    m_cash.lockKey.SQLToVB((m_rs.rdoColumns("lockKey").Value))
                    m_cash.Sale.SQLToVB((m_rs.rdoColumns("Sale").Value), GGlobal.MDB.BaseType)
                    m_cash.TicketMachine.SQLToVB((m_rs.rdoColumns("TicketMachine").Value), GGlobal.MDB.BaseType)
                    m_cash.UpdateDate.SQLToVB((m_rs.rdoColumns("UpdateDate").Value))

                    'Add the current cash desk
                    p_cashDesks.Add(m_cash, m_cash.Code.Value)

                    'Get next company result set
                    m_rs.MoveNext()
                End While
            End If
        Else
            ' Error tagging here runs only when the query failed; an empty result is not logged.
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "GetAllCashDesks"
            GDI.Error.Info = p_companyCode.Value
        End If

        'Close the result set
        If Not m_rs Is Nothing Then
            m_rs.Close()
        End If

        If m_bOk And p_cashDesks.Count <> 0 Then
            GetAllCashDesks = True
        Else
            GetAllCashDesks = False
        End If
    End Function

#Region "CashDeskType"
    ''' <summary>
    ''' Inserts a CashDeskType row; types are not tied to a company and Code is their only key.
    ''' </summary>
    Public Function AddNewCashDeskType(ByVal p_cashDeskType As GCashDeskType, ByVal pb_commit As Boolean) As Boolean
        Dim m_st As String
        Dim m_bOk As Boolean

        m_bOk = True
        'creating an insert instruction
        m_st = "INSERT INTO CashDeskType (Code,Label,IsSystem,CDTCodeModel)"
        m_st = m_st & " VALUES("
        m_st = m_st & p_cashDeskType.Code.VBtoSQL
        m_st = m_st & ", " & p_cashDeskType.Label.VBtoSQL
        m_st = m_st & ", " & p_cashDeskType.IsSystem.VBtoSQL(GGlobal.MDB.BaseType)
        m_st = m_st & ", " & p_cashDeskType.CDTCodeModel.VBtoSQL
        m_st = m_st & ")"

        'execute the SQL instruction
        If pb_commit Then
            m_bOk = MDB.BeginTransaction
        End If
        If m_bOk Then
            m_bOk = MDB.ExecuteQuery(m_st)
        End If
        If pb_commit Then
            MDB.EndTransaction(m_bOk)
        End If

        'check if the SQL instruction is well done
        If Not m_bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "AddNewCashDeskType"
            GDI.Error.Info = p_cashDeskType.Code.Value
        End If

        AddNewCashDeskType = m_bOk
    End Function

    ''' <summary>
    ''' Updates label, IsSystem and CDTCodeModel of the type identified by Code.
    ''' </summary>
    Public Function UpdateCashDeskType(ByVal p_cashDeskType As GCashDeskType, ByVal pb_commit As Boolean) As Boolean
        Dim m_st As String
        Dim m_bOk As Boolean

        m_bOk = True
        'creating an Update instruction
        m_st = "UPDATE CashDeskType SET"
        m_st = m_st & " Label=" & p_cashDeskType.Label.VBtoSQL
        m_st = m_st & ", IsSystem = " & p_cashDeskType.IsSystem.VBtoSQL(GGlobal.MDB.BaseType)
        m_st = m_st & ", CDTCodeModel=" & p_cashDeskType.CDTCodeModel.VBtoSQL
        m_st = m_st & " WHERE Code" & p_cashDeskType.Code.VBtoSQLEgal

        'execute the SQL instruction
        If pb_commit Then
            m_bOk = MDB.BeginTransaction
        End If
        If m_bOk Then
            m_bOk = MDB.ExecuteQuery(m_st)
        End If
        If pb_commit Then
            MDB.EndTransaction(m_bOk)
        End If

        'check if the SQL instruction is well done
        If Not m_bOk Then
            GDI.Error.Class = "GMCashDesk"
            GDI.Error.Method = "UpdateCashDeskType"
            GDI.Error.Info = p_cashDeskType.Code.Value
        End If

        UpdateCashDeskType = m_bOk
    End Function

    ''' <summary>
    ''' Deletes every CashDesk row of this type with a plain DELETE, not through DeleteCashDesk, and
    ''' then the type row, inside one bOk chain.
    ''' </summary>
    Public Function DeleteCashDeskType(ByVal p_cashDeskType As GCashDeskType, ByVal pb_commit As Boolean) As Boolean
        Dim m_bOk As Boolean
        Dim m_st As String

        m_bOk = True
        If pb_commit Then
            m_bOk = MDB.BeginTransaction
        End If

        m_st = "DELETE FROM CashDesk"
        m_st = m_st & " WHERE CashDeskType_Code" & p_cashDeskType.Code.VBtoSQLEgal
        If m_bOk Then
            m_bOk = MDB.ExecuteQuery(m_st)
        End If

        m_st = "DELETE FROM CashDeskType"
        m_st = m_st & " WHERE Code" & p_cashDeskType.Code.VBtoSQLEgal
        If m_bOk Then
            m_bOk = MDB.ExecuteQuery(m_st)
        End If

        If pb_commit Then
            MDB.EndTransaction(m_bOk)
        End If
        'check if the SQL instruction is well done
        If Not m_bOk Then
            GGlobal.GDI.Error.Class = "GMCashDesk"
            GGlobal.GDI.Error.Method = "DeleteCashDeskType"
            GGlobal.GDI.Error.Info = p_cashDeskType.Code.Value
        End If

        DeleteCashDeskType = m_bOk
    End Function

    ''' <summary>
    ''' Lookup by code; zero or several rows log EFindCashDeskType and return False, a single row
    ''' fills CashDeskType through InitCashDeskType.
    ''' </summary>
    Public Function FindCashDeskType(ByVal Code As GBasic.GBString, ByRef CashDeskType As GCashDeskType) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim st As String
        Dim bOk As Boolean
        Dim nbrRows As Integer

        bOk = True
        st = "SELECT Code,Label,IsSystem,CDTCodeModel"
        st = st & " FROM CashDeskType "
        st = st & " WHERE Code" & Code.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)

        If bOk Then
            Select Case nbrRows
                Case 0
                    GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCashDeskType, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "FindCashDesk", Code.Value, "", 0, "")

                    bOk = False
                Case 1
                    InitCashDeskType(rs, CashDeskType)
                Case Else
                    GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindCashDeskType, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "FindCashDesk", Code.Value, "", 0, "")

                    bOk = False
            End Select

            'close the resultset
            rs.Close()
        End If

        'check if the SQL instruction is well done
        FindCashDeskType = bOk
    End Function

    ''' <summary>
    ''' Maps the four selected columns; IsSystem uses BaseType like the other booleans.
    ''' </summary>
    Private Sub InitCashDeskType(ByVal MyResult As GBasic.GMDBResultSet, ByRef CashDeskType As GCashDeskType)
        CashDeskType.Code.SQLToVB((MyResult.rdoColumns("Code").Value))
        CashDeskType.Label.SQLToVB((MyResult.rdoColumns("Label").Value))
        CashDeskType.IsSystem.SQLToVB((MyResult.rdoColumns("IsSystem").Value), GGlobal.MDB.BaseType)
        CashDeskType.CDTCodeModel.SQLToVB((MyResult.rdoColumns("CDTCodeModel").Value))
    End Sub

#End Region

    ''' <summary>
    ''' Returns the code of the desk with this lock key in the company. No match logs
    ''' EGetCashdeskCode and returns False; with several matches the first row's code is taken
    ''' without error.
    ''' </summary>
    Public Function GetCashdeskCode(ByVal CompanyCode As GBasic.GBString, ByVal lockKey As GBasic.GBString, ByRef CashdeskCode As GBasic.GBString) As Boolean
        Dim st As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbrRows As Integer
        Dim bOk As Boolean

        st = "SELECT Code FROM CashDesk WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        st = st & " AND LockKey" & lockKey.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResult(st, rs, nbrRows)

        If bOk Then
            If nbrRows = 0 Then
                GDI.Error.Init(MMessage, 11, Error_Renamed.EGetCashdeskCode, GBasic.GDeclaration.EErrorLevel.ELError, "GMCashDesk", "GetCashdeskCode", lockKey.Value, "", 0, "")
                bOk = False
            Else
                CashdeskCode.SQLToVB(rs.rdoColumns("Code").Value)
            End If
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        GetCashdeskCode = bOk
    End Function

    ''' <summary>
    ''' Returns the models linked to the desk as company and code pairs. A failed query returns
    ''' Nothing; no link returns an empty list.
    ''' </summary>
    Public Function GetCashDeskSaleProfiles(ByVal CashDesk As GCashDesk) As List(Of GBasic.GCodeAndCompany)
        Dim res As List(Of GBasic.GCodeAndCompany) = Nothing
        Dim nbrRows As Integer
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim selectQuery As String = "SELECT * FROM CashDeskSaleProfile WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
        selectQuery = selectQuery & " AND CashDesk_Code" & CashDesk.Code.VBtoSQLEgal
        Dim bOk As Boolean = MDB.ExecuteQueryWithResult(selectQuery, rs, nbrRows)
        Dim tmpStr As GBasic.GBString = New GBasic.GBString
        Dim tmp As GBasic.GCodeAndCompany

        If bOk Then
            res = New List(Of GBasic.GCodeAndCompany)

            While Not rs.EOF
                tmp = New GBasic.GCodeAndCompany

                ' tmpStr is reused only to convert column values; each GCodeAndCompany receives
                ' plain strings, so reuse does not share state between entries.
                tmpStr.SQLToVB(rs.rdoColumns("CashDeskModel_CompanyCode").Value)
                tmp.CompanyCode = tmpStr.Value

                tmpStr.SQLToVB(rs.rdoColumns("CashDeskModel_Code").Value)
                tmp.Code = tmpStr.Value

                res.Add(tmp)

                rs.MoveNext()
            End While
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        Return res
    End Function

    ''' <summary>
    ''' Inserts one CashDeskSaleProfile row per entry; once an insert fails the rest are skipped. An
    ''' empty list inserts nothing and returns True unless the transaction failed to open. Existing
    ''' links are kept, so replacing a desk's profiles means calling UnlinkSaleProfiles first.
    ''' </summary>
    Public Function LinkSaleProfiles(ByVal CashDesk As GCashDesk, ByVal SaleProfiles As List(Of GBasic.GCodeAndCompany), ByVal GCommit As Boolean) As Boolean
        Dim bOk As Boolean = True
        Dim insertQuery As String

        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        For Each prof As GBasic.GCodeAndCompany In SaleProfiles
            If bOk Then
                insertQuery = "INSERT INTO CashDeskSaleProfile (CompanyCode,CashDesk_Code,CashDeskModel_CompanyCode,CashDeskModel_Code)"
                insertQuery = insertQuery & " VALUES (" & CashDesk.CompanyCode.VBtoSQL
                insertQuery = insertQuery & "," & CashDesk.Code.VBtoSQL
                insertQuery = insertQuery & "," & (New GBasic.GBString(prof.CompanyCode)).VBtoSQL
                insertQuery = insertQuery & "," & (New GBasic.GBString(prof.Code)).VBtoSQL
                insertQuery = insertQuery & ")"

                bOk = MDB.ExecuteQuery(insertQuery)
            End If
        Next

        'Close transaction
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        Return bOk
    End Function

    ''' <summary>
    ''' Removes every sale-profile link of the desk.
    ''' </summary>
    Public Function UnlinkSaleProfiles(ByVal CashDesk As GCashDesk, ByVal GCommit As Boolean) As Boolean
        Dim bOk As Boolean = True
        Dim deleteQuery As String

        'open transaction
        If GCommit Then
            bOk = MDB.BeginTransaction()
        End If

        If bOk Then
            deleteQuery = "DELETE FROM CashDeskSaleProfile WHERE CompanyCode" & CashDesk.CompanyCode.VBtoSQLEgal
            deleteQuery = deleteQuery & " AND CashDesk_Code" & CashDesk.Code.VBtoSQLEgal

            bOk = MDB.ExecuteQuery(deleteQuery)
        End If
        'Close transaction
        If GCommit Then
            MDB.EndTransaction(bOk)
        End If

        Return bOk
    End Function

    ''' <summary>
    ''' Error codes passed to GDI.Error.Init, one per lookup that reports a wrong row count.
    ''' </summary>
    Private Enum Error_Renamed
        EFindCashDesk = 0
        EFindCashDeskModel = 1
        EFindLinkCompany = 2
        EFindMaster = 3
        EFindCashDeskWithLockKey = 4
        EFindCentral = 5
        EFindCashDeskType = 6
        EGetCashdeskCode = 7
        EFindFirstCashDesk = 8
        EFindFirstCashDeskModel = 9
    End Enum
End Class
