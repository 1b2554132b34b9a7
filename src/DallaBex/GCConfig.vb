' Holds one company's row of the Config table in memory and moves it between the database and the
' program. Find loads the row into private fields, either the first row returned or the row for a
' given company code, and creates a row when a named company has none. Update writes every field
' back in one UPDATE inside a transaction. The constructor and Class_Initialize_Renamed fill the
' same fields with defaults. A typical sequence is construct, Find, change values through the
' properties, then Update with the same company code; failures come back as False with details
' recorded through GGlobal.GGCI.Error.
Option Strict Off
Option Explicit On
Imports GData.GDeclaration


''' <summary>
''' Every public property exposes its private field directly. The GBString, GBBoolean and GBInteger
''' fields are objects, so a getter hands out the live instance: a caller that changes its Value
''' changes this configuration, and the next Update writes that change. The enum and Integer fields
''' are value types, so a caller only changes them through the setter.
''' </summary>
Public Class GCConfig
    ''' <summary>
    ''' Builds one UPDATE that sets every column Find reads, from the current field values, and runs
    ''' it for the row matching CompanyCode. Returns True only if the transaction started and the
    ''' statement ran. The SET list, both SELECT lists, the INSERT in Find(CompanyCode) and
    ''' Class_Initialize_Renamed must be kept in step when a column is added or removed.
    ''' </summary>
    Public Function Update(ByVal CompanyCode As GBasic.GBString) As Boolean
        Dim lsSQL As String
        Dim lbValidate As Boolean

        ' Each wrapper field renders itself as an SQL literal through its own VBtoSQL, so quoting
        ' and empty handling are left to that wrapper rather than done here.
        lsSQL = "UPDATE Config SET InfoListCountry=" & mvarInfoListCountry.VBtoSQL
        lsSQL = lsSQL & ", ILCountry_CompanyCode=" & mvarILCountry_CompanyCode.VBtoSQL
        lsSQL = lsSQL & ", InfoListNationality=" & mvarInfoListNationality.VBtoSQL
        lsSQL = lsSQL & ", ILNationality_CompanyCode=" & mvarILNationality_CompanyCode.VBtoSQL
        lsSQL = lsSQL & ", InfoListIdentity=" & mvarInfoListIdentity.VBtoSQL
        lsSQL = lsSQL & ", ILIdentity_CompanyCode=" & mvarILIdentity_CompanyCode.VBtoSQL
        lsSQL = lsSQL & ", InfoListCause=" & mvarInfoListCause.VBtoSQL
        lsSQL = lsSQL & ", ILCause_CompanyCode=" & mvarILCause_CompanyCode.VBtoSQL
        lsSQL = lsSQL & ", InfoListHeading=" & mvarInfoListHeading.VBtoSQL
        lsSQL = lsSQL & ", ILHeading_CompanyCode=" & mvarILHeading_CompanyCode.VBtoSQL
        lsSQL = lsSQL & ", CardSystemCode=" & mvarCardSystemCode.VBtoSQL
        ' The Boolean wrappers receive the connection's BaseType so the literal they produce
        ' matches the kind of database in use.
        lsSQL = lsSQL & ", SaleHisto=" & mvarSaleHisto.VBtoSQL(GGlobal.GGCI.BaseType)
        lsSQL = lsSQL & ", NVCClientSelection=" & mvarNVCClientSelection.VBtoSQL(GGlobal.GGCI.BaseType)
        lsSQL = lsSQL & ", WarnIfNotValid=" & mvarWarnIfNotValid.VBtoSQL(GGlobal.GGCI.BaseType)
        ' CStr on an enum gives its underlying number, so IdClient and CardQuantity are stored as
        ' integers, which is the form Find reads back with CInt.
        lsSQL = lsSQL & ", IdClient=" & CStr(mvarIdClient)
        lsSQL = lsSQL & ", CardQuantity=" & CStr(mvarCardQuantity)
        lsSQL = lsSQL & ", OrderEndPaymentType=" & mvarOrderEndPaymentType.VBtoSQL
        lsSQL = lsSQL & ", OEndPayment_CompanyCode=" & mvarOEndPayment_CompanyCode.VBtoSQL
        lsSQL = lsSQL & ", OrderCreditPaymentType=" & mvarOrderCreditPaymentType.VBtoSQL
        lsSQL = lsSQL & ", OCreditPayment_CompanyCode=" & mvarOCreditPayment_CompanyCode.VBtoSQL
        lsSQL = lsSQL & ", OrderCancelReasonList=" & mvarOrderCancelReasonList.VBtoSQL
        lsSQL = lsSQL & ", OCancelReason_CompanyCode=" & mvarOCancelReason_CompanyCode.VBtoSQL
        lsSQL = lsSQL & ", OrderNbDaysBeforeSale=" & mvarOrderNbDaysBeforeSale.VBtoSQL
        lsSQL = lsSQL & ", OrderNbDaysBeforeSending=" & mvarOrderNbDaysBeforeSending.VBtoSQL
        lsSQL = lsSQL & ", OrderSourceList=" & mvarOrderSourceList.VBtoSQL
        lsSQL = lsSQL & ", OSource_CompanyCode=" & mvarOSource_CompanyCode.VBtoSQL
        lsSQL = lsSQL & ", OSourceForQueue=" & mvarOSourceForQueue.VBtoSQL
        lsSQL = lsSQL & ", OrderStatusList=" & mvarOrderStatusList.VBtoSQL
        lsSQL = lsSQL & ", OStatus_CompanyCode=" & mvarOStatus_CompanyCode.VBtoSQL
        lsSQL = lsSQL & ", OrderPrintingSupport=" & mvarOrderPrintingSupport.VBtoSQL
        lsSQL = lsSQL & ", OPrintSupport_CompanyCode=" & mvarOPrintSupport_CompanyCode.VBtoSQL
        ' The invoice enums are written as numbers in the same way; Find reads them back with
        ' CType to the matching enum type.
        lsSQL = lsSQL & ", OrderInvoice=" & CStr(mvarOrderInvoice)
        lsSQL = lsSQL & ", SmallOrderInvoice=" & CStr(mvarSmallOrderInvoice)
        lsSQL = lsSQL & ", BigOrderInvoice=" & CStr(mvarBigOrderInvoice)
        ' A plain Integer concatenated without conversion; Option Strict Off lets it become text
        ' implicitly, so a value of 2 yields "OrderInvoiceCopyQuantity=2".
        lsSQL = lsSQL & ", OrderInvoiceCopyQuantity=" & mvarOrderInvoiceCopyQuantity
        lsSQL = lsSQL & ", OrderInvoiceTitle=" & mvarOrderInvoiceTitle.VBtoSQL
        lsSQL = lsSQL & ", FamilyTypeList=" & mvarFamilyTypeList.VBtoSQL
        lsSQL = lsSQL & ", FamilyType_CompanyCode=" & mvarFamilyType_CompanyCode.VBtoSQL
        lsSQL = lsSQL & ", FamilyLinkList=" & mvarFamilyLinkList.VBtoSQL
        lsSQL = lsSQL & ",  FamilyLink_CompanyCode=" & mvarFamilyLink_CompanyCode.VBtoSQL
        ' The text ends at the column name with no operator, so VBtoSQLEgal supplies both the
        ' comparison and the literal for the company code.
        lsSQL = lsSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal


        ' The statement only runs when BeginTransaction succeeds; otherwise lbValidate is already
        ' False and the query is skipped.
        lbValidate = GGlobal.GGCI.BeginTransaction
        If lbValidate Then lbValidate = GGlobal.GGCI.ExecuteQuery(lsSQL)
        ' EndTransaction is called on every path and receives the outcome, so a failed start or a
        ' failed statement is passed as False and a successful one as True.
        GGlobal.GGCI.EndTransaction(lbValidate)
        Update = lbValidate
    End Function

    ''' <summary>
    ''' Loads a configuration without filtering on company code. TOP 1 with no ORDER BY means that,
    ''' when Config holds several rows, which one is read depends on the database. Returns True only
    ''' when the query ran and returned exactly one row.
    ''' </summary>
    Public Function Find() As Boolean
        Dim lbValidate As Boolean
        Dim lrc As GBasic.GMDBResultSet
        Dim liNbRows As Integer
        Dim lsSQL As String

        lsSQL = "SELECT TOP 1 InfoListCountry,ILCountry_CompanyCode,InfoListNationality,ILNationality_CompanyCode,InfoListIdentity,ILIdentity_CompanyCode,InfoListCause,"
        lsSQL = lsSQL & "ILCause_CompanyCode,InfoListHeading,ILHeading_CompanyCode,CardSystemCode,SaleHisto,IdClient,CardQuantity,NVCClientSelection, WarnIfNotValid,"
        lsSQL = lsSQL & " OrderEndPaymentType,OEndPayment_CompanyCode,OrderCreditPaymentType,OCreditPayment_CompanyCode,"
        lsSQL = lsSQL & "OrderCancelReasonList,OCancelReason_CompanyCode,OrderNbDaysBeforeSale,OrderNbDaysBeforeSending,"
        lsSQL = lsSQL & "OrderSourceList,OSource_CompanyCode,OSourceForQueue,OrderStatusList,OStatus_CompanyCode,OrderPrintingSupport,"
        lsSQL = lsSQL & "OPrintSupport_CompanyCode,OrderInvoice,SmallOrderInvoice,BigOrderInvoice,OrderInvoiceCopyQuantity,OrderInvoiceTitle,"
        lsSQL = lsSQL & "FamilyTypeList,FamilyType_CompanyCode,FamilyLinkList, FamilyLink_CompanyCode"
        lsSQL = lsSQL & " FROM Config"
        ' ExecuteQueryWithResult fills lrc and liNbRows through its arguments; its own result only
        ' says whether the query ran.
        lbValidate = GGlobal.GGCI.ExecuteQueryWithResult(lsSQL, lrc, liNbRows)

        If lbValidate Then
            ' Because of TOP 1 the count can only be 0 or 1, so this branch is the empty-table
            ' case: an EFindConfig error is recorded and the result is turned to False.
            If liNbRows <> 1 Then
                GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFindConfig, GBasic.GDeclaration.EErrorLevel.ELError, "GCConfig", "FindConfig", "", "", 0, "")
                lbValidate = False
            Else
                ' Columns are looked up by name, so the order of the SELECT list does not matter;
                ' each wrapper copies the column's value into itself through SQLToVB.
                mvarInfoListCountry.SQLToVB(lrc.rdoColumns("infolistcountry"))
                mvarILCountry_CompanyCode.SQLToVB(lrc.rdoColumns("ILCountry_CompanyCode"))
                mvarInfoListNationality.SQLToVB(lrc.rdoColumns("InfoListNationality"))
                mvarILNationality_CompanyCode.SQLToVB(lrc.rdoColumns("ILNationality_CompanyCode"))
                mvarInfoListIdentity.SQLToVB(lrc.rdoColumns("InfoListIdentity"))
                mvarILIdentity_CompanyCode.SQLToVB(lrc.rdoColumns("ILIdentity_CompanyCode"))
                mvarInfoListCause.SQLToVB(lrc.rdoColumns("InfoListCause"))
                mvarILCause_CompanyCode.SQLToVB(lrc.rdoColumns("ILCause_CompanyCode"))
                mvarInfoListHeading.SQLToVB(lrc.rdoColumns("InfoListHeading"))
                mvarILHeading_CompanyCode.SQLToVB(lrc.rdoColumns("ILHeading_CompanyCode"))
                mvarCardSystemCode.SQLToVB(lrc.rdoColumns("CardSystemCode"))
                ' Booleans and enums are assigned through casts, which cannot take a database
                ' NULL, so each is guarded by IsDBNull. A NULL leaves the field as it was; after
                ' the constructor, a NULL SaleHisto stays False and a NULL IdClient stays
                ' EIDCCashDesk.
                If Not IsDBNull(lrc.rdoColumns("SaleHisto").Value) Then mvarSaleHisto.Value = CBool(lrc.rdoColumns("SaleHisto").Value)
                If Not IsDBNull(lrc.rdoColumns("IdClient").Value) Then mvarIdClient = CInt(lrc.rdoColumns("IdClient").Value)
                If Not IsDBNull(lrc.rdoColumns("CardQuantity").Value) Then mvarCardQuantity = CInt(lrc.rdoColumns("CardQuantity").Value)
                If Not IsDBNull(lrc.rdoColumns("NVCClientSelection").Value) Then mvarNVCClientSelection.Value = CBool(lrc.rdoColumns("NVCClientSelection").Value)
                If Not IsDBNull(lrc.rdoColumns("WarnIfNotValid").Value) Then mvarWarnIfNotValid.Value = CBool(lrc.rdoColumns("WarnIfNotValid").Value)
                mvarOrderEndPaymentType.SQLToVB(lrc.rdoColumns("OrderEndPaymentType"))
                mvarOEndPayment_CompanyCode.SQLToVB(lrc.rdoColumns("OEndPayment_CompanyCode"))
                mvarOrderCreditPaymentType.SQLToVB(lrc.rdoColumns("OrderCreditPaymentType"))
                mvarOCreditPayment_CompanyCode.SQLToVB(lrc.rdoColumns("OCreditPayment_CompanyCode"))
                mvarOrderCancelReasonList.SQLToVB(lrc.rdoColumns("OrderCancelReasonList"))
                mvarOCancelReason_CompanyCode.SQLToVB(lrc.rdoColumns("OCancelReason_CompanyCode"))
                mvarOrderNbDaysBeforeSale.SQLToVB(lrc.rdoColumns("OrderNbDaysBeforeSale"))
                mvarOrderNbDaysBeforeSending.SQLToVB(lrc.rdoColumns("OrderNbDaysBeforeSending"))
                mvarOrderSourceList.SQLToVB(lrc.rdoColumns("OrderSourceList"))
                mvarOSource_CompanyCode.SQLToVB(lrc.rdoColumns("OSource_CompanyCode"))
                mvarOSourceForQueue.SQLToVB(lrc.rdoColumns("OSourceForQueue").Value)
                mvarOStatus_CompanyCode.SQLToVB(lrc.rdoColumns("OStatus_CompanyCode"))
                mvarOrderStatusList.SQLToVB(lrc.rdoColumns("OrderStatusList"))
                mvarOrderPrintingSupport.SQLToVB(lrc.rdoColumns("OrderPrintingSupport"))
                mvarOPrintSupport_CompanyCode.SQLToVB(lrc.rdoColumns("OPrintSupport_CompanyCode"))
                If Not IsDBNull(lrc.rdoColumns("OrderInvoice").Value) Then mvarOrderInvoice = CType(lrc.rdoColumns("OrderInvoice").Value, GDeclaration.EOrderInvoice)
                ' These three columns are converted without a DBNull check, so reading them relies
                ' on the column holding a value.
                mvarSmallOrderInvoice = CType(lrc.rdoColumns("SmallOrderInvoice").Value, GData.GDeclaration.EDeliveryNoteProperties)
                mvarBigOrderInvoice = CType(lrc.rdoColumns("BigOrderInvoice").Value, GData.GDeclaration.EDeliveryNoteProperties)
                mvarOrderInvoiceCopyQuantity = CInt(lrc.rdoColumns("OrderInvoiceCopyQuantity").Value)
                mvarOrderInvoiceTitle.SQLToVB(lrc.rdoColumns("OrderInvoiceTitle").Value)
                mvarFamilyTypeList.SQLToVB(lrc.rdoColumns("FamilyTypeList"))
                mvarFamilyType_CompanyCode.SQLToVB(lrc.rdoColumns("FamilyType_CompanyCode"))
                mvarFamilyLinkList.SQLToVB(lrc.rdoColumns("FamilyLinkList"))
                mvarFamilyLink_CompanyCode.SQLToVB(lrc.rdoColumns("FamilyLink_CompanyCode"))
            End If
        Else
            ' The query itself failed; lbValidate is already False and only the error is recorded.
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFindConfig, GBasic.GDeclaration.EErrorLevel.ELError, "GCConfig", "FindConfig", "", "", 0, "")
        End If
        ' lrc stays Nothing when no result set was produced, so it is closed only when one exists;
        ' this runs on every path before the result is returned.
        If Not lrc Is Nothing Then lrc.Close()
        Find = lbValidate
    End Function

    ''' <summary>
    ''' Loads the row for CompanyCode. Zero rows with a non-empty code creates a row with default
    ''' values; zero rows with an empty code creates nothing. In both zero-row cases the fields are
    ''' reset to the constructor defaults. One row is loaded as in the unfiltered Find. Any other
    ''' count records an error and leaves the fields as they were.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBasic.GBString) As Boolean
        Dim lbValidate As Boolean
        Dim lrc As GBasic.GMDBResultSet
        Dim liNbRows As Integer
        Dim lsSQL As String

        lsSQL = "SELECT InfoListCountry,ILCountry_CompanyCode,InfoListNationality,ILNationality_CompanyCode,InfoListIdentity,ILIdentity_CompanyCode,InfoListCause,"
        lsSQL = lsSQL & "ILCause_CompanyCode,InfoListHeading,ILHeading_CompanyCode,CardSystemCode,SaleHisto,IdClient,CardQuantity,NVCClientSelection, WarnIfNotValid,"
        lsSQL = lsSQL & " OrderEndPaymentType,OEndPayment_CompanyCode,OrderCreditPaymentType,OCreditPayment_CompanyCode,"
        lsSQL = lsSQL & "OrderCancelReasonList,OCancelReason_CompanyCode,OrderNbDaysBeforeSale,OrderNbDaysBeforeSending,"
        lsSQL = lsSQL & "OrderSourceList,OSource_CompanyCode,OSourceForQueue,OrderStatusList,OStatus_CompanyCode,OrderPrintingSupport,"
        lsSQL = lsSQL & "OPrintSupport_CompanyCode,OrderInvoice,SmallOrderInvoice,BigOrderInvoice,OrderInvoiceCopyQuantity,OrderInvoiceTitle,"
        lsSQL = lsSQL & "FamilyTypeList,FamilyType_CompanyCode,FamilyLinkList, FamilyLink_CompanyCode"
        ' The same column list as the unfiltered Find, restricted to one company; VBtoSQLEgal
        ' again supplies the comparison.
        lsSQL = lsSQL & " FROM Config WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        lbValidate = GGlobal.GGCI.ExecuteQueryWithResult(lsSQL, lrc, liNbRows)

        If lbValidate Then
            ' The row count selects the branch: 0 means no configuration yet, 1 means a normal
            ' load, more than 1 is reported as an error.
            If liNbRows = 0 Then
                ' An empty code is never inserted, so an empty CompanyCode with no matching row
                ' returns True and leaves only defaults in memory.
                If CompanyCode.Value <> "" Then
                    ' The INSERT lists its columns in an order of its own, with NVCClientSelection
                    ' and WarnIfNotValid last, so the literal values after VALUES must follow this
                    ' list, not the SELECT list.
                    lsSQL = "INSERT INTO Config (CompanyCode, InfoListCountry, ILCountry_CompanyCode, InfoListNationality, ILNationality_CompanyCode, InfoListIdentity,"
                    lsSQL = lsSQL & "ILIdentity_CompanyCode, InfoListCause, ILCause_CompanyCode, InfoListHeading, ILHeading_CompanyCode, CardSystemCode, SaleHisto,"
                    lsSQL = lsSQL & "IdClient, CardQuantity, OrderEndPaymentType, OEndPayment_CompanyCode, OrderCreditPaymentType, OCreditPayment_CompanyCode,"
                    lsSQL = lsSQL & "OrderCancelReasonList, OCancelReason_CompanyCode, OrderNbDaysBeforeSale , OrderNbDaysBeforeSending, OrderSourceList,"
                    lsSQL = lsSQL & "OSource_CompanyCode, OSourceForQueue, OrderStatusList, OStatus_CompanyCode, OrderPrintingSupport, OPrintSupport_CompanyCode, "
                    lsSQL = lsSQL & "OrderInvoice, SmallOrderInvoice, BigOrderInvoice, OrderInvoiceCopyQuantity,OrderInvoiceTitle,"
                    lsSQL = lsSQL & "FamilyTypeList, FamilyType_CompanyCode, FamilyLinkList, FamilyLink_CompanyCode, NVCClientSelection, WarnIfNotValid) VALUES (" & CompanyCode.VBtoSQL
                    lsSQL = lsSQL & ",NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,"
                    lsSQL = lsSQL & "-1,1,1,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,0,0,1,NULL,NULL,NULL,NULL,NULL,NULL,NULL)"
                    ' The INSERT's outcome becomes the method's result, so a failed insert makes
                    ' Find return False.
                    lbValidate = GGlobal.GGCI.ExecuteQuery(lsSQL)

                    GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFindConfig, GBasic.GDeclaration.EErrorLevel.ELError, "GCConfig", "FindConfig", "", "", 0, "")
                End If
                ' The fields are reset in memory rather than read back from the new row, so after
                ' an insert the object holds the constructor defaults, not the literals just
                ' written.
                Class_Initialize_Renamed()
            ElseIf liNbRows = 1 Then
                ' Same column-to-field mapping as the unfiltered Find; a change to one block must
                ' be repeated in the other.
                mvarInfoListCountry.SQLToVB(lrc.rdoColumns("infolistcountry"))
                mvarILCountry_CompanyCode.SQLToVB(lrc.rdoColumns("ILCountry_CompanyCode"))
                mvarInfoListNationality.SQLToVB(lrc.rdoColumns("InfoListNationality"))
                mvarILNationality_CompanyCode.SQLToVB(lrc.rdoColumns("ILNationality_CompanyCode"))
                mvarInfoListIdentity.SQLToVB(lrc.rdoColumns("InfoListIdentity"))
                mvarILIdentity_CompanyCode.SQLToVB(lrc.rdoColumns("ILIdentity_CompanyCode"))
                mvarInfoListCause.SQLToVB(lrc.rdoColumns("InfoListCause"))
                mvarILCause_CompanyCode.SQLToVB(lrc.rdoColumns("ILCause_CompanyCode"))
                mvarInfoListHeading.SQLToVB(lrc.rdoColumns("InfoListHeading"))
                mvarILHeading_CompanyCode.SQLToVB(lrc.rdoColumns("ILHeading_CompanyCode"))
                mvarCardSystemCode.SQLToVB(lrc.rdoColumns("CardSystemCode"))
                If Not IsDBNull(lrc.rdoColumns("SaleHisto").Value) Then mvarSaleHisto.Value = CBool(lrc.rdoColumns("SaleHisto").Value)
                If Not IsDBNull(lrc.rdoColumns("IdClient").Value) Then mvarIdClient = CInt(lrc.rdoColumns("IdClient").Value)
                If Not IsDBNull(lrc.rdoColumns("CardQuantity").Value) Then mvarCardQuantity = CInt(lrc.rdoColumns("CardQuantity").Value)
                If Not IsDBNull(lrc.rdoColumns("NVCClientSelection").Value) Then mvarNVCClientSelection.Value = CBool(lrc.rdoColumns("NVCClientSelection").Value)
                If Not IsDBNull(lrc.rdoColumns("WarnIfNotValid").Value) Then mvarWarnIfNotValid.Value = CBool(lrc.rdoColumns("WarnIfNotValid").Value)
                mvarOrderEndPaymentType.SQLToVB(lrc.rdoColumns("OrderEndPaymentType"))
                mvarOEndPayment_CompanyCode.SQLToVB(lrc.rdoColumns("OEndPayment_CompanyCode"))
                mvarOrderCreditPaymentType.SQLToVB(lrc.rdoColumns("OrderCreditPaymentType"))
                mvarOCreditPayment_CompanyCode.SQLToVB(lrc.rdoColumns("OCreditPayment_CompanyCode"))
                mvarOrderCancelReasonList.SQLToVB(lrc.rdoColumns("OrderCancelReasonList"))
                mvarOCancelReason_CompanyCode.SQLToVB(lrc.rdoColumns("OCancelReason_CompanyCode"))
                mvarOrderNbDaysBeforeSale.SQLToVB(lrc.rdoColumns("OrderNbDaysBeforeSale"))
                mvarOrderNbDaysBeforeSending.SQLToVB(lrc.rdoColumns("OrderNbDaysBeforeSending"))
                mvarOrderSourceList.SQLToVB(lrc.rdoColumns("OrderSourceList"))
                mvarOSource_CompanyCode.SQLToVB(lrc.rdoColumns("OSource_CompanyCode"))
                mvarOSourceForQueue.SQLToVB(lrc.rdoColumns("OSourceForQueue").Value)
                mvarOrderStatusList.SQLToVB(lrc.rdoColumns("OrderStatusList"))
                mvarOStatus_CompanyCode.SQLToVB(lrc.rdoColumns("OStatus_CompanyCode"))
                mvarOrderPrintingSupport.SQLToVB(lrc.rdoColumns("OrderPrintingSupport"))
                mvarOPrintSupport_CompanyCode.SQLToVB(lrc.rdoColumns("OPrintSupport_CompanyCode"))
                If Not IsDBNull(lrc.rdoColumns("OrderInvoice").Value) Then mvarOrderInvoice = CType(lrc.rdoColumns("OrderInvoice").Value, GDeclaration.EOrderInvoice)
                mvarSmallOrderInvoice = CType(lrc.rdoColumns("SmallOrderInvoice").Value, GData.GDeclaration.EDeliveryNoteProperties)
                mvarBigOrderInvoice = CType(lrc.rdoColumns("BigOrderInvoice").Value, GData.GDeclaration.EDeliveryNoteProperties)
                mvarOrderInvoiceCopyQuantity = CInt(lrc.rdoColumns("OrderInvoiceCopyQuantity").Value)
                mvarOrderInvoiceTitle.SQLToVB(lrc.rdoColumns("OrderInvoiceTitle").Value)
                mvarFamilyTypeList.SQLToVB(lrc.rdoColumns("FamilyTypeList"))
                mvarFamilyType_CompanyCode.SQLToVB(lrc.rdoColumns("FamilyType_CompanyCode"))
                mvarFamilyLinkList.SQLToVB(lrc.rdoColumns("FamilyLinkList"))
                mvarFamilyLink_CompanyCode.SQLToVB(lrc.rdoColumns("FamilyLink_CompanyCode"))
            Else
                ' More than one row for the company: an error is recorded and no field is loaded.
                GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFindConfig, GBasic.GDeclaration.EErrorLevel.ELError, "GCConfig", "FindConfig", "", "", 0, "")
            End If
        Else
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFindConfig, GBasic.GDeclaration.EErrorLevel.ELError, "GCConfig", "FindConfig", "", "", 0, "")
        End If

        ' The result set is closed on every path once it exists, including after the INSERT
        ' branch.
        If Not lrc Is Nothing Then lrc.Close()
        Find = lbValidate
    End Function

    ''' <summary>
    ''' Created with New at declaration, so the getter never returns Nothing unless a caller assigns
    ''' Nothing through the setter.
    ''' </summary>
    Private mvarInfoListCountry As New GBasic.GBString
    ''' <summary>
    ''' The setter replaces the instance, so a later Find writes into the object the caller supplied
    ''' and any copy the caller kept sees the loaded value.
    ''' </summary>
    Public Property InfoListCountry() As GBasic.GBString
        Get
            InfoListCountry = mvarInfoListCountry
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarInfoListCountry = value
        End Set
    End Property

    ''' <summary>
    ''' Stored and read as its own column next to InfoListCountry; every list field below with a
    ''' _CompanyCode partner is handled the same way in all queries.
    ''' </summary>
    Private mvarILCountry_CompanyCode As New GBasic.GBString
    Public Property ILCountry_CompanyCode() As GBasic.GBString
        Get
            ILCountry_CompanyCode = mvarILCountry_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarILCountry_CompanyCode = value
        End Set
    End Property

    Private mvarInfoListNationality As New GBasic.GBString
    Public Property InfoListNationality() As GBasic.GBString
        Get
            InfoListNationality = mvarInfoListNationality
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarInfoListNationality = value
        End Set
    End Property

    Private mvarILNationality_CompanyCode As New GBasic.GBString
    Public Property ILNationality_CompanyCode() As GBasic.GBString
        Get
            ILNationality_CompanyCode = mvarILNationality_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarILNationality_CompanyCode = value
        End Set
    End Property

    Private mvarInfoListIdentity As New GBasic.GBString
    Public Property InfoListIdentity() As GBasic.GBString
        Get
            InfoListIdentity = mvarInfoListIdentity
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarInfoListIdentity = value
        End Set
    End Property

    Private mvarILIdentity_CompanyCode As New GBasic.GBString
    Public Property ILIdentity_CompanyCode() As GBasic.GBString
        Get
            ILIdentity_CompanyCode = mvarILIdentity_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarILIdentity_CompanyCode = value
        End Set
    End Property

    Private mvarInfoListCause As New GBasic.GBString
    Public Property InfoListCause() As GBasic.GBString
        Get
            InfoListCause = mvarInfoListCause
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarInfoListCause = value
        End Set
    End Property

    Private mvarILCause_CompanyCode As New GBasic.GBString
    Public Property ILCause_CompanyCode() As GBasic.GBString
        Get
            ILCause_CompanyCode = mvarILCause_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarILCause_CompanyCode = value
        End Set
    End Property

    Private mvarInfoListHeading As New GBasic.GBString
    Public Property InfoListHeading() As GBasic.GBString
        Get
            InfoListHeading = mvarInfoListHeading
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarInfoListHeading = value
        End Set
    End Property

    Private mvarILHeading_CompanyCode As New GBasic.GBString
    Public Property ILHeading_CompanyCode() As GBasic.GBString
        Get
            ILHeading_CompanyCode = mvarILHeading_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarILHeading_CompanyCode = value
        End Set
    End Property

    Private mvarCardSystemCode As New GBasic.GBString
    Public Property CardSystemCode() As GBasic.GBString
        Get
            CardSystemCode = mvarCardSystemCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCardSystemCode = value
        End Set
    End Property

    ''' <summary>
    ''' A GBBoolean written with the connection's BaseType in Update and read with an IsDBNull guard
    ''' in Find; defaults to False.
    ''' </summary>
    Private mvarSaleHisto As New GBasic.GBBoolean
    Public Property SaleHisto() As GBasic.GBBoolean
        Get
            SaleHisto = mvarSaleHisto
        End Get
        Set(ByVal value As GBasic.GBBoolean)
            mvarSaleHisto = value
        End Set
    End Property

    ''' <summary>
    ''' Value-type enum, defaults to EIDCCashDesk, stored as its number and read back with CInt; a
    ''' NULL column keeps the current value.
    ''' </summary>
    Private mvarIdClient As GDeclaration.EIDClient
    Public Property IdClient() As GDeclaration.EIDClient
        Get
            IdClient = mvarIdClient
        End Get
        Set(ByVal value As GDeclaration.EIDClient)
            mvarIdClient = value
        End Set
    End Property

    ''' <summary>
    ''' Value-type enum, defaults to ECQOneCard, stored and read as a number in the same way as
    ''' IdClient.
    ''' </summary>
    Private mvarCardQuantity As GDeclaration.ECardQuantity
    Public Property CardQuantity() As GDeclaration.ECardQuantity
        Get
            CardQuantity = mvarCardQuantity
        End Get
        Set(ByVal value As GDeclaration.ECardQuantity)
            mvarCardQuantity = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False; read with an IsDBNull guard and written with BaseType like SaleHisto.
    ''' </summary>
    Private mvarNVCClientSelection As New GBasic.GBBoolean
    Public Property NVCClientSelection() As GBasic.GBBoolean
        Get
            NVCClientSelection = mvarNVCClientSelection
        End Get
        Set(ByVal value As GBasic.GBBoolean)
            mvarNVCClientSelection = value
        End Set
    End Property

    ''' <summary>
    ''' Handled exactly like NVCClientSelection: default False, guarded read, BaseType write.
    ''' </summary>
    Private mvarWarnIfNotValid As New GBasic.GBBoolean
    Public Property WarnIfNotValid() As GBasic.GBBoolean
        Get
            WarnIfNotValid = mvarWarnIfNotValid
        End Get
        Set(ByVal value As GBasic.GBBoolean)
            mvarWarnIfNotValid = value
        End Set
    End Property

    Private mvarOrderEndPaymentType As New GBasic.GBString
    Public Property OrderEndPaymentType() As GBasic.GBString
        Get
            OrderEndPaymentType = mvarOrderEndPaymentType
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOrderEndPaymentType = value
        End Set
    End Property

    Private mvarOEndPayment_CompanyCode As New GBasic.GBString
    Public Property OEndPayment_CompanyCode() As GBasic.GBString
        Get
            OEndPayment_CompanyCode = mvarOEndPayment_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOEndPayment_CompanyCode = value
        End Set
    End Property

    Private mvarOrderCreditPaymentType As New GBasic.GBString
    Public Property OrderCreditPaymentType() As GBasic.GBString
        Get
            OrderCreditPaymentType = mvarOrderCreditPaymentType
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOrderCreditPaymentType = value
        End Set
    End Property

    Private mvarOCreditPayment_CompanyCode As New GBasic.GBString
    Public Property OCreditPayment_CompanyCode() As GBasic.GBString
        Get
            OCreditPayment_CompanyCode = mvarOCreditPayment_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOCreditPayment_CompanyCode = value
        End Set
    End Property

    Private mvarOrderCancelReasonList As New GBasic.GBString
    Public Property OrderCancelReasonList() As GBasic.GBString
        Get
            OrderCancelReasonList = mvarOrderCancelReasonList
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOrderCancelReasonList = value
        End Set
    End Property

    Private mvarOCancelReason_CompanyCode As New GBasic.GBString
    Public Property OCancelReason_CompanyCode() As GBasic.GBString
        Get
            OCancelReason_CompanyCode = mvarOCancelReason_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOCancelReason_CompanyCode = value
        End Set
    End Property

    ''' <summary>
    ''' A GBInteger wrapper, reset to 0 by Class_Initialize_Renamed and converted by its own SQLToVB
    ''' and VBtoSQL.
    ''' </summary>
    Private mvarOrderNbDaysBeforeSale As New GBasic.GBInteger
    Public Property OrderNbDaysBeforeSale() As GBasic.GBInteger
        Get
            OrderNbDaysBeforeSale = mvarOrderNbDaysBeforeSale
        End Get
        Set(ByVal value As GBasic.GBInteger)
            mvarOrderNbDaysBeforeSale = value
        End Set
    End Property


    ''' <summary>
    ''' Same handling as OrderNbDaysBeforeSale: default 0, wrapper conversion both ways.
    ''' </summary>
    Private mvarOrderNbDaysBeforeSending As New GBasic.GBInteger
    Public Property OrderNbDaysBeforeSending() As GBasic.GBInteger
        Get
            OrderNbDaysBeforeSending = mvarOrderNbDaysBeforeSending
        End Get
        Set(ByVal value As GBasic.GBInteger)
            mvarOrderNbDaysBeforeSending = value
        End Set
    End Property

    Private mvarOrderSourceList As New GBasic.GBString
    Public Property OrderSourceList() As GBasic.GBString
        Get
            OrderSourceList = mvarOrderSourceList
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOrderSourceList = value
        End Set
    End Property

    Private mvarOSource_CompanyCode As New GBasic.GBString
    Public Property OSource_CompanyCode() As GBasic.GBString
        Get
            OSource_CompanyCode = mvarOSource_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOSource_CompanyCode = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the list fields around it, this one has no company-code partner column; it is reset
    ''' to String.Empty rather than "".
    ''' </summary>
    Private mvarOSourceForQueue As New GBasic.GBString
    Public Property OSourceForQueue() As GBasic.GBString
        Get
            OSourceForQueue = mvarOSourceForQueue
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOSourceForQueue = value
        End Set
    End Property

    Private mvarOrderStatusList As New GBasic.GBString
    Public Property OrderStatusList() As GBasic.GBString
        Get
            OrderStatusList = mvarOrderStatusList
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOrderStatusList = value
        End Set
    End Property

    Private mvarOStatus_CompanyCode As New GBasic.GBString
    Public Property OStatus_CompanyCode() As GBasic.GBString
        Get
            OStatus_CompanyCode = mvarOStatus_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOStatus_CompanyCode = value
        End Set
    End Property

    Private mvarOrderPrintingSupport As New GBasic.GBString
    Public Property OrderPrintingSupport() As GBasic.GBString
        Get
            OrderPrintingSupport = mvarOrderPrintingSupport
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOrderPrintingSupport = value
        End Set
    End Property

    Private mvarOPrintSupport_CompanyCode As New GBasic.GBString
    Public Property OPrintSupport_CompanyCode() As GBasic.GBString
        Get
            OPrintSupport_CompanyCode = mvarOPrintSupport_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOPrintSupport_CompanyCode = value
        End Set
    End Property

    ''' <summary>
    ''' Value-type enum, defaults to EOIAlways; Find assigns it only when the column is not NULL.
    ''' </summary>
    Private mvarOrderInvoice As GDeclaration.EOrderInvoice
    Public Property OrderInvoice() As GDeclaration.EOrderInvoice
        Get
            OrderInvoice = mvarOrderInvoice
        End Get
        Set(ByVal value As GDeclaration.EOrderInvoice)
            mvarOrderInvoice = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0, written as a number and read back with CType without a DBNull check.
    ''' </summary>
    Private mvarBigOrderInvoice As GData.GDeclaration.EDeliveryNoteProperties
    Public Property BigOrderInvoice() As GData.GDeclaration.EDeliveryNoteProperties
        Get
            BigOrderInvoice = mvarBigOrderInvoice
        End Get
        Set(value As GData.GDeclaration.EDeliveryNoteProperties)
            mvarBigOrderInvoice = value
        End Set
    End Property

    ''' <summary>
    ''' Same handling as BigOrderInvoice: default 0, numeric write, unguarded read.
    ''' </summary>
    Private mvarSmallOrderInvoice As GData.GDeclaration.EDeliveryNoteProperties
    Public Property SmallOrderInvoice() As GData.GDeclaration.EDeliveryNoteProperties
        Get
            SmallOrderInvoice = mvarSmallOrderInvoice
        End Get
        Set(value As GData.GDeclaration.EDeliveryNoteProperties)
            mvarSmallOrderInvoice = value
        End Set
    End Property

    ''' <summary>
    ''' A plain Integer, defaults to 0, written by implicit conversion and read with CInt without a
    ''' DBNull check.
    ''' </summary>
    Private mvarOrderInvoiceCopyQuantity As Integer
    Public Property OrderInvoiceCopyQuantity() As Integer
        Get
            OrderInvoiceCopyQuantity = mvarOrderInvoiceCopyQuantity
        End Get
        Set(ByVal value As Integer)
            mvarOrderInvoiceCopyQuantity = value
        End Set
    End Property

    ''' <summary>
    ''' Reset to String.Empty; Find passes the column's Value to SQLToVB here instead of the column
    ''' object.
    ''' </summary>
    Private mvarOrderInvoiceTitle As New GBasic.GBString
    Public Property OrderInvoiceTitle() As GBasic.GBString
        Get
            OrderInvoiceTitle = mvarOrderInvoiceTitle
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarOrderInvoiceTitle = value
        End Set
    End Property


    ''' <summary>
    ''' Family list and company-code pair, reset to "" and converted by the wrapper in both
    ''' directions like the other list fields.
    ''' </summary>
    Private mvarFamilyTypeList As New GBasic.GBString
    Public Property FamilyTypeList() As GBasic.GBString
        Get
            FamilyTypeList = mvarFamilyTypeList
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarFamilyTypeList = value
        End Set
    End Property

    Private mvarFamilyType_CompanyCode As New GBasic.GBString
    Public Property FamilyType_CompanyCode() As GBasic.GBString
        Get
            FamilyType_CompanyCode = mvarFamilyType_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarFamilyType_CompanyCode = value
        End Set
    End Property

    Private mvarFamilyLinkList As New GBasic.GBString
    Public Property FamilyLinkList() As GBasic.GBString
        Get
            FamilyLinkList = mvarFamilyLinkList
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarFamilyLinkList = value
        End Set
    End Property

    Private mvarFamilyLink_CompanyCode As New GBasic.GBString
    Public Property FamilyLink_CompanyCode() As GBasic.GBString
        Get
            FamilyLink_CompanyCode = mvarFamilyLink_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarFamilyLink_CompanyCode = value
        End Set
    End Property

    ''' <summary>
    ''' Resets every field to its default by setting Value on the existing wrappers rather than
    ''' creating new ones, so wrapper objects a caller obtained earlier see the reset. Called by the
    ''' constructor and by Find(CompanyCode) when no row exists.
    ''' </summary>
    Public Sub Class_Initialize_Renamed()
        mvarInfoListCountry.Value = ""
        mvarILCountry_CompanyCode.Value = ""
        mvarInfoListNationality.Value = ""
        mvarILNationality_CompanyCode.Value = ""
        mvarInfoListIdentity.Value = ""
        mvarILIdentity_CompanyCode.Value = ""
        mvarInfoListCause.Value = ""
        mvarILCause_CompanyCode.Value = ""
        mvarInfoListHeading.Value = ""
        mvarILHeading_CompanyCode.Value = ""
        mvarCardSystemCode.Value = ""
        mvarSaleHisto.Value = False
        ' Enum defaults use named members; these values are what Find keeps when the matching
        ' columns are NULL.
        mvarIdClient = GDeclaration.EIDClient.EIDCCashDesk
        mvarCardQuantity = GDeclaration.ECardQuantity.ECQOneCard
        mvarNVCClientSelection.Value = False
        mvarWarnIfNotValid.Value = False
        mvarOrderEndPaymentType.Value = ""
        mvarOEndPayment_CompanyCode.Value = ""
        mvarOrderCreditPaymentType.Value = ""
        mvarOCreditPayment_CompanyCode.Value = ""
        mvarOrderCancelReasonList.Value = ""
        mvarOCancelReason_CompanyCode.Value = ""
        mvarOrderNbDaysBeforeSale.Value = 0
        mvarOrderNbDaysBeforeSending.Value = 0
        mvarOrderSourceList.Value = ""
        mvarOSource_CompanyCode.Value = ""
        mvarOSourceForQueue.Value = String.Empty
        mvarOrderStatusList.Value = ""
        mvarOStatus_CompanyCode.Value = ""
        mvarOrderPrintingSupport.Value = ""
        mvarOPrintSupport_CompanyCode.Value = ""
        mvarOrderInvoice = GDeclaration.EOrderInvoice.EOIAlways
        ' 0 is assigned to the enum fields through implicit conversion, which Option Strict Off
        ' permits.
        mvarSmallOrderInvoice = 0
        mvarBigOrderInvoice = 0
        mvarOrderInvoiceCopyQuantity = 0
        mvarOrderInvoiceTitle.Value = String.Empty
        mvarFamilyTypeList.Value = ""
        mvarFamilyType_CompanyCode.Value = ""
        mvarFamilyLinkList.Value = ""
        mvarFamilyLink_CompanyCode.Value = ""
    End Sub

    ''' <summary>
    ''' Runs the reset once so every field holds a defined default before any Find or Update.
    ''' </summary>
    Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Returns True only when OrderCreditPaymentType is not empty and a payment type with that code
    ''' exists for OCreditPayment_CompanyCode. Each failing step records its own error through the
    ''' called method.
    ''' </summary>
    Public Function ValidateOrderCreditPaymentType() As Boolean
        Dim lbValidate As Boolean
        Dim lPaymentType As New GData.GPaymentType

        lbValidate = ValidateNotEmpty(mvarOrderCreditPaymentType, EValidateGCConfig.EOrderCreditPaymentType)
        ' Reached only after the empty check passes. FindPaymentType is given the company code and
        ' payment code; lPaymentType receives the match, but only the success flag is used here.
        If lbValidate Then lbValidate = GDataGDGlobal_definst.GD.FindPaymentType(mvarOCreditPayment_CompanyCode, mvarOrderCreditPaymentType, lPaymentType)
        ValidateOrderCreditPaymentType = lbValidate
    End Function

    ''' <summary>
    ''' Returns False and records an EFieldEmpty error when the wrapper's Value is "", otherwise
    ''' True. FieldNameCode names the field in the message; neither ByRef argument is modified.
    ''' </summary>
    Private Function ValidateNotEmpty(ByRef FieldValue As GBasic.GBString, ByRef FieldNameCode As EValidateGCConfig) As Boolean
        Dim lbValidate As Boolean

        lbValidate = True
        If FieldValue.Value = "" Then
            ' FieldNameCode is cast to Short and used as a message key in the same domain to fetch
            ' the field's display text. For example, EOrderCreditPaymentType has value 1, so
            ' message 1 of EGGCValidateGCConfig is inserted into the error.
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCValidateGCConfig, EValidateGCConfig.EFieldEmpty, GBasic.GDeclaration.EErrorLevel.ELError, "GCConfig", "ValidateNotEmpty", GGlobal.MMessage.FindMessage(EGGCDomain.EGGCValidateGCConfig, CShort(FieldNameCode)), "", 0, "")
            lbValidate = False
        End If
        ValidateNotEmpty = lbValidate
    End Function

    ''' <summary>
    ''' The members serve both as error codes passed to Error.Init and as message keys for
    ''' ValidateNotEmpty. Only EFieldEmpty has an explicit value: EOrderCreditPaymentType is 1 and
    ''' EFindConfig is 2, so adding a member before EFindConfig changes its number.
    ''' </summary>
    Private Enum EValidateGCConfig
        EFieldEmpty = 0
        EOrderCreditPaymentType
        EFindConfig
    End Enum

End Class
