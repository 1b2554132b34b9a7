' Acts as the entry object of the client data layer. It owns the connection (MDB) and wraps each
' query so that a failure with error number 10 clears the connected flag and raises
' ServerStatusChanged, and it forwards client, family, badge, order and payment work to the
' manager objects held in GGlobal. Init does its work only while GGlobal.InitOk is False. Through
' InitBase it reads the ini file and may rebuild the DSN from the till's site profile, then
' connects, recovers the till's last codes, prepares the local offline base and copies the
' criteria and currency caches. The Copy methods and SearchItemList refill the tmp tables that the
' label lookups read. The nested GMCommuteDB switches the process between the server DSN and the
' local Access DSN by rewriting _DSN and swapping GGlobal.GGCI.MDB, and on the way back it copies
' local records up inside one server transaction.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GSale
Imports GData
Imports GData.GData
Imports GBasic.GBasic
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' This is the entry object of the client data layer. It wraps the DallaBex connection, forwards
''' lookups to the GGlobal managers, fills the tmp lookup caches and numbers new codes per till. It
''' also switches between the server and the local offline base.
''' </summary>
Public Class GDallaBex
    Implements IServerManager
    Implements IDatabaseConfigurator

    '------------------------------------------------------------------------
    'déclaration des objets globaux
    '------------------------------------------------------------------------
    Public [Error] As GError
    ''' <summary>
    ''' Name of the local offline DSN, read by InitBase from the LocalDatabase section of the ini.
    ''' IsLocalDB compares it with DSN, and GMCommuteDB points _DSN at it when commuting to local.
    ''' </summary>
    Public LocalDSN As String

    ''' <summary>
    ''' Ini accessor. The constructor gives it a default instance and InitBase replaces it with one
    ''' bound to LocalIni under GLocalPath, so the Last* setters and GMCommuteDB write to the real
    ''' file only after InitBase has run.
    ''' </summary>
    Private Config As GBasic.GConfig

    '------------------------------------------------------------------------
    'déclaration des objets
    '------------------------------------------------------------------------
    Public MMessage As GMMessage

    '------------------------------------------------------------------------
    'déclaration des variables
    '------------------------------------------------------------------------
    Private _GClientPhotoPath As String

    ''' <summary>
    ''' The setter writes every new value to the Parameter section of the ini. FindLastCode reads
    ''' that entry back at start-up and keeps the larger of it and the database maximum, so after a
    ''' restart the counter resumes from whichever is higher.
    ''' </summary>
    Public Property LastClientCode() As Integer
        Get
            LastClientCode = _LastClientCode
        End Get
        Set(ByVal Value As Integer)
            _LastClientCode = Value
            Config.WriteString("Parameter", "LastClientCode", CStr(_LastClientCode))
        End Set
    End Property

    ''' <summary>
    ''' Same persistence as LastClientCode. FindLastCode, however, takes the family counter from the
    ''' database alone and never reads this entry back.
    ''' </summary>
    Public Property LastFamilyCode() As Integer
        Get
            LastFamilyCode = _LastFamilyCode
        End Get
        Set(ByVal Value As Integer)
            _LastFamilyCode = Value
            Config.WriteString("Parameter", "LastFamilyCode", CStr(_LastFamilyCode))
        End Set
    End Property

    ''' <summary>
    ''' Held as a Double and written with CStr. FindLastCode reads it back with ReadLong into an
    ''' Integer, so only whole values within Integer range come back unchanged.
    ''' </summary>
    Public Property LastOrderCode() As Double
        Get
            LastOrderCode = _LastOrderCode
        End Get
        Set(ByVal Value As Double)
            _LastOrderCode = Value
            Config.WriteString("Parameter", "LastOrderCode", CStr(_LastOrderCode))
        End Set
    End Property

    ''' <summary>
    ''' Same persistence and read-back as LastOrderCode, under the LastPayOrderCode key.
    ''' </summary>
    Public Property LastPayOrderCode() As Double
        Get
            LastPayOrderCode = _LastPayOrderCode
        End Get
        Set(ByVal Value As Double)
            _LastPayOrderCode = Value
            Config.WriteString("Parameter", "LastPayOrderCode", CStr(_LastPayOrderCode))
        End Set
    End Property

    ''' <summary>
    ''' Setting this rewrites the GClientPhotoPath entry of the Parameter section. InitBase reads
    ''' the server photo path from the Database section instead, and SetGClientPhotoPath assigns the
    ''' backing field directly without touching the ini.
    ''' </summary>
    Public Property GClientPhotoPath() As String
        Get
            GClientPhotoPath = _GClientPhotoPath
        End Get
        Set(ByVal Value As String)
            _GClientPhotoPath = Value
            Config.WriteString("Parameter", "GClientPhotoPath", _GClientPhotoPath)
        End Set
    End Property
    ''' <summary>
    ''' Read-only view of the same backing field. ResetClients and RenumClient reach it through
    ''' GGlobal.GGCI to locate the client .jpg files.
    ''' </summary>
    ReadOnly Property PathPhoto() As String
        Get
            PathPhoto = _GClientPhotoPath
        End Get
    End Property
    ''' <summary>
    ''' Delegates to the nested switcher. On success DSN equals LocalDSN, so IsLocalDB becomes True
    ''' and the local photo folder is selected.
    ''' </summary>
    Public Function CommuteToLocal(ByRef CompanyCode As GBasic.GBString, ByRef frmMain As Object) As Boolean
        CommuteToLocal = MCommuteDB.CommuteToLocal(CompanyCode, frmMain)
    End Function

    ''' <summary>
    ''' Delegates to the nested switcher. It reconnects to the saved server DSN, copies the local
    ''' records of CompanyCode up, and rebuilds the local file. On failure the process is put back
    ''' on the local DSN.
    ''' </summary>
    Public Function CommuteFromLocal(ByRef CompanyCode As GBasic.GBString, ByRef frmMain As Object) As Boolean
        CommuteFromLocal = MCommuteDB.CommuteFromLocal(CompanyCode, frmMain)
    End Function

    ''' <summary>
    ''' This is True when the active DSN is the local one, compared without case and ignoring
    ''' surrounding spaces, so ' dallabexlocal' equals 'DallaBexLocal'.
    ''' </summary>
    Public Function IsLocalDB() As Boolean
        IsLocalDB = (UCase(Trim(LocalDSN)) = UCase(Trim(DSN)))
    End Function

    ''' <summary>
    ''' Full path of the message resource file. Init reads a relative name from Database/Message in
    ''' the ini and prefixes G7Path before passing it to MMessage.Init.
    ''' </summary>
    Public MDataBaseName As String

    ''' <summary>
    ''' Backing counters of the Last* properties. FindLastCode and RenumClient assign them directly,
    ''' bypassing the setters, so those assignments never rewrite the Parameter section.
    ''' </summary>
    Private _LastFamilyCode As Integer
    Private _LastClientCode As Integer
    Private _LastOrderCode As Double
    Private _LastPayOrderCode As Double

    Public LastOperation As GSOperation

    '------------------------------------------------------------------------
    'Identificateur 
    '------------------------------------------------------------------------
    Public UserCode As GBasic.GBString  ' *** obsolete *** voir CDMCode ***
    ''' <summary>
    ''' Set by FindLastCode from the CashDesk row whose Lockkey matches this machine. The
    ''' FindLast*Code queries filter on it as a code prefix, and RenumClient puts it in front of
    ''' every new client code.
    ''' </summary>
    Public CashDeskCode As GBasic.GBString  'code cash desk
    Public CompanyCode As GBasic.GBString  'code company
    Public CDMCode As GBasic.GBString  'code caissier

    '------------------------------------------------------------------------
    'collection
    '------------------------------------------------------------------------
    Public Client As GClient
    Public Order As GOrder

    Public Family As GFamily
    Public PayOrder As GPaymentOrder

    'Pour gérer l'écran de modification et remise en edit et l'écran de paiement
    Public EditSOOrderList As New GCollectionGSOOrder
    Public ReEditSOOrderList As New GCollectionGSOOrder
    Public CancelOrderList As New GCollectionGOrder
    Public EncashPaymentOrderList As New GCollectionGPaymentOrder
    Public CancelPaymentOrderList As New GCollectionGPaymentOrder
    Public CConfig As GCConfig

    'lors de la suppression d'un Client
    Public DelPrintClient As Boolean, DelPrintOrder As Boolean, DelPrintPay As Boolean

    'Si l'ecran de client, de commande, de paiement sont ouverts
    Public OpenClient As Boolean, OpenOrder As Boolean, OpenPay As Boolean

    'permet ou non la modification
    Public AllowUpd As Boolean, AllowUpdLoyalty As Boolean
    Public AllowBlock As Boolean, AllowDelete As Boolean
    Public AllowCreate As Boolean, AllowClone As Boolean
    Public ByQuery As Boolean
    Public NoMsg As Boolean
    Public collCautions As Collection
    Public NumTicketControl As Integer
    '-----------------------------------------------------------------------------
    Private mvarCallingExe As String
    ''' <summary>
    ''' Single switcher instance. It keeps no DSN of its own and works entirely through
    ''' GGlobal.GGCI, so it acts on whichever GDallaBex is registered there.
    ''' </summary>
    Private MCommuteDB As New GMCommuteDB
    Public Function CallingExe() As String
        CallingExe = mvarCallingExe
    End Function
    '-----------------------------------------------------------------------------
    Public Sub FalseInitOK()
        ' Clearing the flag lets the next Init call run its whole body again: DSN registration,
        ' connection, code recovery and cache copies. InitBase stays done because of its own
        ' Static flag.
        GGlobal.InitOk = False
    End Sub
    '-----------------------------------------------------------------------------
    Public Function BeginTransaction() As Boolean Implements IDatabaseConfigurator.BeginTransaction
        ' Every database wrapper below follows this pattern. It forwards to MDB, and if the call
        ' failed with error number 10 in the shared GError, it sets the connected flag to False.
        ' That raises ServerStatusChanged only on a True-to-False change. Other failures leave the
        ' flag as it is.
        BeginTransaction = MDB.BeginTransaction
        If Not (BeginTransaction) And [Error].ErrNumber = 10 Then
            _isConnectedWithEvt = False
        End If
    End Function
    '-----------------------------------------------------------------------------
    Public Function EndTransaction(ByRef Result As Boolean) As Boolean Implements IDatabaseConfigurator.EndTransaction
        ' Result is handed to MDB to close the transaction. The return value reports only whether
        ' closing succeeded, not the value of Result.
        EndTransaction = MDB.EndTransaction(Result)
        If Not (EndTransaction) And [Error].ErrNumber = 10 Then
            _isConnectedWithEvt = False
        End If
    End Function
    '-----------------------------------------------------------------------------
    Public Function ExecuteQueryWithResult( _
                ByRef Query As String, ByRef Result As GBasic.GMDBResultSet, _
                ByRef nbr As Integer) As Boolean Implements IDatabaseConfigurator.ExecuteQueryWithResult
        ' MDB returns the row count through nbr. Callers in this class test it against 0 or 1
        ' before reading rdoColumns, because rs may hold no current row.
        ExecuteQueryWithResult = MDB.ExecuteQueryWithResult( _
                Query, Result, nbr)
        If Not (ExecuteQueryWithResult) And [Error].ErrNumber = 10 Then
            _isConnectedWithEvt = False
        End If
    End Function

    Public Function ExecuteQueryWithResultNoNbr( _
                ByRef Query As String, ByRef Result As GBasic.GMDBResultSet) As Boolean Implements IDatabaseConfigurator.ExecuteQueryWithResultNoNbr
        ' Overload for callers that need only the result set. Test_tmpCodeLabel uses the success
        ' of its SELECT to learn whether the table exists.
        ExecuteQueryWithResultNoNbr = MDB.ExecuteQueryWithResultNoNbr( _
                Query, Result)
        If Not (ExecuteQueryWithResultNoNbr) And [Error].ErrNumber = 10 Then
            _isConnectedWithEvt = False
        End If
    End Function

    '-----------------------------------------------------------------------------
    Friend Function ExecuteQueryWithResultNoNbr(ByVal query As String, ByRef dt As DataTable) As Boolean
        ' Friend overload that fills a DataTable instead of a GMDBResultSet, with the same
        ' error-10 handling.
        ExecuteQueryWithResultNoNbr = MDB.ExecuteQueryWithResultNoNbr( _
                    query, dt)
        If Not (ExecuteQueryWithResultNoNbr) And [Error].ErrNumber = 10 Then
            _isConnectedWithEvt = False
        End If
    End Function

    '-----------------------------------------------------------------------------
    Friend Function ExecuteQueryWithValues(ByVal Query As String, ByRef Result As GBasic.GMDBResultSet, ByRef nbr As Integer, ByVal ParamArray Values() As Object) As Boolean
        ' Forwards Values to MDB's ExecuteQueryWithResult overload that accepts them. Unlike the
        ' public wrapper, Query is passed ByVal here.
        ExecuteQueryWithValues = MDB.ExecuteQueryWithResult(Query, Result, nbr, Values)
        If Not (ExecuteQueryWithValues) And [Error].ErrNumber = 10 Then
            _isConnectedWithEvt = False
        End If
    End Function

    '-----------------------------------------------------------------------------
    Public Function ExecuteQuery(ByRef Query As String) As Boolean Implements IDatabaseConfigurator.ExecuteQuery
        ' Used for the DELETE, INSERT and DDL strings built throughout this class. No rows come
        ' back, only success.
        ExecuteQuery = MDB.ExecuteQuery(Query)
        If Not (ExecuteQuery) And [Error].ErrNumber = 10 Then
            _isConnectedWithEvt = False
        End If
    End Function

    '-----------------------------------------------------------------------------
    Friend Function UpdateBlob(ByVal tableName As String, ByVal fieldName As String, _
                ByVal whereClause As String, ByVal filePath As String) As Boolean
        ' Passes a file path for MDB to store in fieldName of the rows that whereClause selects.
        ' whereClause is inserted as a raw SQL fragment.
        UpdateBlob = MDB.UpdateBlob(tableName, fieldName, whereClause, filePath)
        If Not UpdateBlob And [Error].ErrNumber = 10 Then
            _isConnectedWithEvt = False
        End If
    End Function

    '-----------------------------------------------------------------------------
    'Client
    '-----------------------------------------------------------------------------
    Public Function FindClient( _
                ByVal CompanyCode As GBasic.GBString, _
                ByVal Code As GBasic.GBString, _
                ByRef Client As GClient) As Boolean
        ' This method and the Find*, IsClone and IsFamilyChef methods below only forward to
        ' GGlobal.MClient or GGlobal.MFamily. GMCommuteDB swaps GGlobal.GGCI.MDB around calls to
        ' these same managers to read the local base.
        FindClient = GGlobal.MClient.FindClient( _
                CompanyCode, Code, Client)
    End Function

    Public Function FindClientFromRef( _
                ByRef CompanyCode As GBasic.GBString, _
                ByRef Ref As GBasic.GBString, _
                ByRef Client As GClient) As Boolean
        FindClientFromRef = GGlobal.MClient _
                .FindClientFromRef( _
                    CompanyCode, Ref, Client)
    End Function

    Public Function FindFamilyFromRef( _
                ByRef CompanyCode As GBasic.GBString, _
                ByRef Ref As GBasic.GBString, _
                ByRef Family As GFamily) As Boolean
        FindFamilyFromRef = GGlobal.MFamily _
                .FindFamilyFromRef( _
                    CompanyCode, Ref, Family)
    End Function

    Public Function FindFamily( _
                ByRef CompanyCode As GBasic.GBString, _
                ByRef Code As GBasic.GBString, _
                ByRef Family As GFamily) As Boolean
        FindFamily = GGlobal.MFamily _
                .FindFamily( _
                        CompanyCode, Code, Family)
    End Function

    Public Function FindMember( _
                ByRef CompanyCode As GBasic.GBString, _
                ByRef Family_Code As GBasic.GBString, _
                ByRef Client_Code As GBasic.GBString, _
                ByRef Member As GMember) As Boolean
        FindMember = GGlobal.MFamily _
                .FindMember( _
                    CompanyCode, Family_Code, Client_Code, Member)
    End Function

    Public Function FindFirstMember( _
                ByRef CompanyCode As GBasic.GBString, _
                ByRef Family_Code As GBasic.GBString, _
                ByRef Member As GMember) As Boolean
        FindFirstMember = GGlobal.MFamily _
                .FindFirstMember( _
                    CompanyCode, Family_Code, Member)
    End Function

    ''' <summary>
    ''' Takes only the member, so it continues from a preceding FindFirstMember call on the same
    ''' manager, as TransfertMemberFromLocal does.
    ''' </summary>
    Public Function FindNextMember( _
                ByRef Member As GMember) As Boolean
        FindNextMember = GGlobal.MFamily _
                .FindNextMember(Member)
    End Function

    ''' <summary>
    ''' Client is optional and defaults to Nothing, so a caller can ask only whether the family has
    ''' a chief.
    ''' </summary>
    Public Function FindOneFamilyChef( _
                ByRef CompanyCode As GBasic.GBString, _
                ByRef Family_Code As GBasic.GBString, _
                Optional ByRef Client As GClient = Nothing) As Boolean

        FindOneFamilyChef = GGlobal.MFamily.FindOneFamilyChef( _
                CompanyCode, Family_Code, Client)
    End Function

    Public Function FindFamilyChef( _
            ByRef CompanyCode As GBasic.GBString, _
            ByRef FamilyCode As GBasic.GBString, _
            ByRef Member As GMember) As Boolean
        FindFamilyChef = GGlobal.MFamily _
                .FindFamilyChef(CompanyCode, FamilyCode, Member)
    End Function
    '------------------
    Public Function FindFamilyFromClient( _
        ByRef CompanyCode As GBasic.GBString, _
        ByRef ClientCode As GBasic.GBString, _
        ByRef Family As GFamily) As Boolean
        FindFamilyFromClient = GGlobal.MFamily _
            .FindFamilyFromClient(CompanyCode, ClientCode, Family)
    End Function

    Public Function UpdateFavouriteBadgesTable(
            ByRef CompanyCode As GBasic.GBString, _
            ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
            ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
            ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
            ByVal isMilesAccountLimitation As Boolean, _
            ByRef table As DataTable) As Boolean

        Return GGlobal.MClient.UpdateFavouriteBadgesTable(CompanyCode, filtersFromString, _
        filtersFromInfoList, _
        filtersFromTimePeriod, _
        sortDirections, familyCodeAndCompany, isMilesAccountLimitation, table)
    End Function

    Public Function UpdateB2CCustomerFamiliesTable(
           ByRef CompanyCode As GBasic.GBString, _
           ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
           ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
           ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
           ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
           ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
           ByRef table As DataTable) As Boolean

        Return GGlobal.MClient.UpdateB2CCustomerFamiliesTable(CompanyCode, filtersFromString, _
        filtersFromInfoList, _
        filtersFromTimePeriod, _
        sortDirections, familyCodeAndCompany, table)
    End Function

    Public Function FindFavouriteBadgeHisto(ByRef Client_CompanyCode As GBasic.GBString, ByRef Client_Code As GBasic.GBString, ByRef BadgeHisto As GBadgeHisto) As Boolean
        FindFavouriteBadgeHisto = GGlobal.MClient.FindFavouriteBadgeHisto(Client_CompanyCode, Client_Code, BadgeHisto)
    End Function

    Public Function FindFirstBadgeHisto(ByRef CompanyCode As GBasic.GBString, ByRef Client_Code As GBasic.GBString, ByRef BadgeHisto As GBadgeHisto) As Boolean
        FindFirstBadgeHisto = GGlobal.MClient.FindFirstBadgeHisto(CompanyCode, Client_Code, BadgeHisto)
    End Function

    Public Function FindNextBadgeHisto(ByRef BadgeHisto As GBadgeHisto) As Boolean
        FindNextBadgeHisto = GGlobal.MClient.FindNextBadgeHisto(BadgeHisto)
    End Function
    Public Function FindLastBadgeHistoBlocked(ByRef CompanyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString, ByRef BadgeHisto As GBadgeHisto) As Boolean
        FindLastBadgeHistoBlocked = GGlobal.MClient.FindLastBadgeHistoBlocked(CompanyCode, ClientCode, BadgeHisto)
    End Function
    Public Function FindBadgeHisto(ByRef CompanyCode As GBasic.GBString, ByRef InternalRef As GBasic.GBString, ByRef BadgeHisto As GBadgeHisto) As Boolean
        FindBadgeHisto = GGlobal.MClient.FindBadgeHisto(CompanyCode, InternalRef, BadgeHisto)
    End Function

    Public Function FindBadgeHistoFromClientAndSerialNumber(ByRef CompanyCode As GBasic.GBString, ByRef SerialNumber As GBasic.GBString, ByRef Client_Code As GBasic.GBString, ByVal IsValid As Boolean, ByRef BadgeHisto As GBadgeHisto) As Boolean
        FindBadgeHistoFromClientAndSerialNumber = GGlobal.MClient.FindBadgeHistoFromClientAndSerialNumber(CompanyCode, SerialNumber, Client_Code, IsValid, BadgeHisto)
    End Function

    Public Function FindClientFromSerialNumber(ByRef CompanyCode As GBasic.GBString, ByRef SerialNumber As GBasic.GBString, ByRef Client_Code As GBasic.GBString, ByRef IsValid As Boolean) As Boolean
        ' Searches by serial number alone by passing Nothing as the client, then copies the client
        ' code from the history row into Client_Code. The copy runs whether or not the search
        ' succeeded, so check the return value before using Client_Code.
        Dim BadgeHisto As New GBadgeHisto
        FindClientFromSerialNumber = GGlobal.MClient.FindBadgeHistoFromClientAndSerialNumber(CompanyCode, SerialNumber, Nothing, IsValid, BadgeHisto)
        Client_Code.Value = BadgeHisto.Client_Code.Value
    End Function

    Public Function FindBadgeHistoFromSerialNumber(ByVal CompanyCode As GBasic.GBString, ByVal SerialNumber As GBasic.GBString, ByVal IsValid As Boolean, ByRef BadgeHisto As GBadgeHisto) As Boolean
        ' Same search as FindClientFromSerialNumber, but it returns the whole history row instead
        ' of only the client code.
        FindBadgeHistoFromSerialNumber = GGlobal.MClient.FindBadgeHistoFromClientAndSerialNumber(CompanyCode, SerialNumber, Nothing, IsValid, BadgeHisto)
    End Function

    Public Function FindSerialNumberFromClient(ByVal CompanyCode As GBasic.GBString, ByVal Client_Code As GBasic.GBString, _
            ByVal OnValidOnly As Boolean, ByRef SerialNumber As GBasic.GBString) As Boolean
        FindSerialNumberFromClient = GGlobal.MClient.FindSerialNumberFromClient(CompanyCode, Client_Code, OnValidOnly, SerialNumber)
    End Function

    Public Function FindClientFromOperationDate(ByRef CompanyCode As GBasic.GBString, _
                                                ByRef NumBadge As GBasic.GBString, _
                                                ByRef OperationDate As GBasic.GBDate, _
                                                ByRef Client_Code As GBasic.GBString) As Boolean
        FindClientFromOperationDate = GGlobal.MClient.FindClientFromOperationDate(CompanyCode, NumBadge, OperationDate, Client_Code)
    End Function
    Public Function BadgeBlocked(ByRef CompanyCode As GBasic.GBString, _
                                ByRef SerialNumber As GBasic.GBString, _
                                ByRef CauseDate As GBasic.GBDate, _
                                ByRef CauseLabel As GBasic.GBString, _
                                ByRef Manual As GBasic.GBBoolean, _
                                ByRef GCommit As Boolean, _
                                Optional ByVal CashState_InternalRef As GBasic.GBString = Nothing) As Boolean
        ' CashState_InternalRef is optional and reaches the manager as Nothing when omitted.
        ' GCommit is passed through unchanged.
        BadgeBlocked = GGlobal.MClient.BadgeBlocked(CompanyCode, SerialNumber, CauseDate, CauseLabel, Manual, GCommit, CashState_InternalRef)
    End Function


    Public Function DeleteAllPicture(ByRef GCommit As Boolean) As Boolean
        DeleteAllPicture = GGlobal.MClient.DeleteAllPicture(GCommit)
    End Function


    Public Function IsClone(ByRef CompanyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString, ByRef SerialNumber As GBasic.GBString) As Boolean
        IsClone = GGlobal.MClient.IsClone(CompanyCode, ClientCode, SerialNumber)
    End Function

    Public Function IsFamilyChef(ByRef CompanyCode As GBasic.GBString, _
                                                        ByRef FamilyCode As GBasic.GBString, _
                                                        ByRef ClientCode As GBasic.GBString) As Boolean
        IsFamilyChef = GGlobal.MFamily.IsFamilyChef(CompanyCode, FamilyCode, ClientCode)
    End Function

    Public Function ResetClients(ByRef All As Boolean) As Boolean
        ' Empties the working tables inside one transaction. The order, payment, sale-operation
        ' and more-info tables and the two tmp caches are always emptied. With All it also empties
        ' criteria, limits, reports, badge history, members, families and clients, deletes the
        ' client photos, and removes the Parameter section of the ini, which resets the stored
        ' code counters.
        Dim FileObject As GBasicFile
        Dim SQL As String
        Dim Result As Boolean

        Dim Tab As String
        Dim ClientOrderMoreInfo As Collection

        ClientOrderMoreInfo = New Collection
        FileObject = New GBasicFile

        ' When the transaction cannot start, nothing is deleted, yet EndTransaction still runs
        ' below with Result False.
        Result = BeginTransaction()

        If Result Then

            ' Tables are deleted in the order they are added, so under All, Member, Family and
            ' Client are emptied after every table that holds client data.
            ClientOrderMoreInfo.Add(Item:="SMICurrentOrder")
            ClientOrderMoreInfo.Add(Item:="SMICancelOrder")
            ClientOrderMoreInfo.Add(Item:="SMIEditOrder")
            ClientOrderMoreInfo.Add(Item:="SMIArchiveOrder")

            ClientOrderMoreInfo.Add(Item:="SOCurrentOrder")
            ClientOrderMoreInfo.Add(Item:="SOCancelOrder")
            ClientOrderMoreInfo.Add(Item:="SOEditOrder")
            ClientOrderMoreInfo.Add(Item:="SOArchiveOrder")

            ClientOrderMoreInfo.Add(Item:="CurrentOrder")
            ClientOrderMoreInfo.Add(Item:="CancelOrder")
            ClientOrderMoreInfo.Add(Item:="EditOrder")
            ClientOrderMoreInfo.Add(Item:="ArchiveOrder")

            ClientOrderMoreInfo.Add(Item:="CurrentPaymentOrder")
            ClientOrderMoreInfo.Add(Item:="CancelPaymentOrder")
            ClientOrderMoreInfo.Add(Item:="EncashPaymentOrder")
            ClientOrderMoreInfo.Add(Item:="ArchivePaymentOrder")

            ClientOrderMoreInfo.Add(Item:="ClientPaymentMoreInfo")
            ClientOrderMoreInfo.Add(Item:="ClientSaleMoreInfo")
            ClientOrderMoreInfo.Add(Item:="ClientPaymentOperation")
            ClientOrderMoreInfo.Add(Item:="ClientSaleOperation")

            If All Then
                ClientOrderMoreInfo.Add(Item:="RefCriteria")
                ClientOrderMoreInfo.Add(Item:="CriteriaType")
                ClientOrderMoreInfo.Add(Item:="Limit")
                ClientOrderMoreInfo.Add(Item:="LimitCriteria")
                ClientOrderMoreInfo.Add(Item:="ReportCriteria")
                ClientOrderMoreInfo.Add(Item:="Report")

                ClientOrderMoreInfo.Add(Item:="BadgeHisto")

                ClientOrderMoreInfo.Add(Item:="Member")
                ClientOrderMoreInfo.Add(Item:="Family")
                ClientOrderMoreInfo.Add(Item:="Client")
            End If

            ClientOrderMoreInfo.Add(Item:="tmpInfoLabel")
            ClientOrderMoreInfo.Add(Item:="tmpUnitValues")

            ' The first DELETE that fails ends the loop with Result False. The remaining tables
            ' are left untouched, and EndTransaction later receives False.
            For Each Tab In ClientOrderMoreInfo
                SQL = "DELETE FROM " & Tab
                Result = ExecuteQuery(SQL)
                If Not Result Then
                    Exit For
                End If
            Next Tab

            ' Photo deletion does not depend on the deletes having succeeded, and files are not
            ' part of the transaction. A failed DeleteSection also makes Result False.
            If All Then
                ' The wildcard path makes GBasicFile delete every .jpg in the current photo folder
                ' in one call.
                FileObject.Path = GGlobal.GGCI.PathPhoto & "\*.jpg"
                FileObject.Delete()
                Result = Config.DeleteSection("Parameter") And Result
            End If
        End If

        ' Result carries the combined outcome of the deletes and the section removal, so
        ' EndTransaction sees False if any of them failed. The photo files are already gone at
        ' this point either way.
        EndTransaction(Result)
        ResetClients = Result

    End Function
    ''' <summary>
    ''' Message identifiers passed to MMessage. Init looks up ERessourceName to get the text that
    ''' the Name property returns.
    ''' </summary>
    Private Enum EGDallaBex
        EFindLastCode
        ERessourceName
    End Enum

    ' Renumérote les clients si possible
    ' Infos utiles :
    '	TransDB = False car on est déja dans une transaction !!
    ' Les photos des clients sont renumérotés 
    Public Function RenumClient(ByRef Clients As Collection) As Boolean
        ' Gives every client of the company whose code lacks this till's two-character prefix a
        ' new code: CashDeskCode followed by a 7-digit counter that continues after the highest
        ' code already carrying the prefix. Example: with prefix 'AB' and highest 'AB0000041', the
        ' first other client becomes 'AB0000042' and the next 'AB0000043'. On success the
        ' in-memory counter is left at the last code used.
        Dim RecClient As GClient     ' Le record client en cours de changement de code
        Dim Phrase As String       ' Requete SQL
        Dim RecCtrRenum As GMDBResultSet
        Dim Saved(,) As String
        Dim Index As Integer

        Dim NewClientCode As GBString ' nouveau code client
        Dim LastClientCode As Integer
        Dim OldClientCode As GBString ' ancien code client
        Dim LastCode As Integer, Result As Boolean
        Dim rs As GBasic.GMDBResultSet


        'initialisations
        rs = Nothing
        RecCtrRenum = Nothing
        RecClient = Nothing
        NewClientCode = New GBString
        OldClientCode = New GBString
        Dim TmpStr As GBString
        TmpStr = New GBString
        Saved = Nothing

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Result = BeginTransaction()

        ' Right(...,7) keeps the 7-digit counter, so 'AB0000041' gives 41. When no client has the
        ' prefix, MAX is NULL and LastClientCode stays 0, so numbering starts at 1.
        Phrase = "SELECT Max(Code) AS MCode FROM Client WHERE LEFT(Code,2)" + CashDeskCode.VBtoSQLEgal
        If Result Then Result = ExecuteQueryWithResult(Phrase, RecCtrRenum, LastCode)
        If Result And LastCode > 0 AndAlso Not IsDBNull(RecCtrRenum.rdoColumns("MCode").Value) Then
            LastClientCode = Right(Trim(RecCtrRenum.rdoColumns("MCode").Value), 7)
        End If
        If RecCtrRenum IsNot Nothing Then
            RecCtrRenum.Close()
            RecCtrRenum = Nothing
        End If

        If Result Then
            ' Selects the company's clients whose code does not start with the prefix. They are
            ' ordered by the numeric value of Code through the SQL converter, so '9' comes before
            ' '10' and the new numbers keep the old numeric order.
            Phrase = "SELECT CompanyCode,Code"
            Phrase = Phrase & " FROM Client"
            Phrase = Phrase & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            Phrase = Phrase & " AND LEFT(Code,2)" & CashDeskCode.VBtoSQLDiff
            ' ATTENTION pour il convertir convenablement chaine en entier
            Phrase = Phrase & " ORDER BY " & GBasicGBGlobal_definst.GB.SQLConverter.GCLng(BaseType, "Code")

            Result = ExecuteQueryWithResult(Phrase, rs, LastCode)
        End If
        If Result Then
            ' Saved holds one column per client: row 0 is the old code and row 1 the new one. It
            ' is sized from the row count of the query and is used afterwards to rename photos
            ' back if anything fails.
            ReDim Saved(1, LastCode - 1)
            ' A placeholder client with code and name 'TMP' is inserted before the loop and
            ' deleted after it, inside the same transaction.
            RecClient = New GClient
            TmpStr.Value = "TMP"
            RecClient.CompanyCode.Value = CompanyCode.Value
            RecClient.Code.Value = TmpStr.Value
            RecClient.Name.Value = TmpStr.Value
            Result = RecClient.AddNew(False)


            ' The counter starts one past the highest prefixed code and goes up after each row. It
            ' therefore ends one past the last code used, which the success branch below corrects.
            LastClientCode = LastClientCode + 1
            While Not rs.EOF And Result
                OldClientCode.SQLToVB(rs.rdoColumns("Code"))
                ' The '000000#' format pads to seven digits, so 42 becomes '0000042', and with
                ' prefix 'AB' the code is 'AB0000042'.
                NewClientCode.Value = CashDeskCode.Value & VB6.Format(LastClientCode, "000000#")
                ' Only a successful change is recorded in Saved, and Index counts those pairs. A
                ' failure ends the loop because Result is False.
                Result = GMClient.ChangeClientCode( _
                    CompanyCode, OldClientCode, NewClientCode, True)
                If Result Then
                    Saved(0, Index) = OldClientCode.Value
                    Saved(1, Index) = NewClientCode.Value
                    Index = Index + 1
                End If
                LastClientCode = LastClientCode + 1
                rs.MoveNext()
            End While
        End If

        If Result Then
            ' The placeholder row is deleted only when every code change succeeded.
            Result = RecClient.Delete(False)
        End If

        EndTransaction(Result)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' Success: the field is set to the last code actually assigned, one below the counter. It
        ' is written directly, so the Parameter entry in the ini is not updated.
        If Result Then
            _LastClientCode = LastClientCode - 1
        Else
            ' Failure: each recorded pair is reversed on disk by renaming NEW.jpg back to OLD.jpg
            ' in the photo folder. Only clients whose change succeeded are touched, and Rename
            ' expects each new-named file to exist.
            For I As Integer = 0 To Index - 1
                Rename(GGlobal.GGCI.PathPhoto & "\" & Saved(1, I) & ".jpg", GGlobal.GGCI.PathPhoto & "\" & Saved(0, I) & ".jpg")
            Next
        End If

        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Refreshes three parts of the lookup caches in sequence and stops at the first failure:
    ''' info-list items for companyCode, then cash desk models, then contract customers (which also
    ''' fill tmpCodeLabel).
    ''' </summary>
    Public Function CopyInfoLabel(companyCode As GBasic.GBString) As Boolean
        Dim Result As Boolean = True

        Result = CopyInfolist(companyCode)

        If Result Then
            Result = CopyCashDeskModel()
        End If

        If Result Then
            Result = CopyB2BCustomer()
        End If

        Return Result
    End Function

    Public Function CopyInfolist(companyCode As GBasic.GBString) As Boolean

        Dim Result As Boolean = True
        Dim SQL As String

        ' Only the list-type rows of this company are deleted first. Rows that SearchItemList adds
        ' under the company codes configured in CConfig, or under the blank company, are not
        ' removed here. SearchItemList's existence check keeps them from being duplicated.
        SQL = "DELETE FROM tmpInfoLabel" & _
            " WHERE InfoType=" & CInt(GDeclaration.EInfoLabelType.EILTList) & _
            " AND CompanyCode" & companyCode.VBtoSQLEgal

        ' The result of the DELETE is not checked. If it fails, old rows stay, and the lists below
        ' are still copied.
        ExecuteQuery(SQL)

        'Recopie de l'InfoList Pays
        If GGlobal.GGCI.CConfig.InfoListCountry.Value <> "" Then
            ' Each configured list is copied even when an earlier one failed. The "And Result"
            ' keeps any earlier failure in the final value, so one False among the lists makes the
            ' whole method return False.
            Result = SearchItemList(GGlobal.GGCI.CConfig.InfoListCountry, GGlobal.GGCI.CConfig.ILCountry_CompanyCode) And Result
        End If

        'Recopie de l'InfoList Nationality
        If GGlobal.GGCI.CConfig.InfoListNationality.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.InfoListNationality, GGlobal.GGCI.CConfig.ILNationality_CompanyCode) And Result
        End If

        'Recopie de l'InfoList Identity
        If GGlobal.GGCI.CConfig.InfoListIdentity.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.InfoListIdentity, GGlobal.GGCI.CConfig.ILIdentity_CompanyCode) And Result
        End If

        'Recopie de l'InfoList Cause
        If GGlobal.GGCI.CConfig.InfoListCause.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.InfoListCause, GGlobal.GGCI.CConfig.ILCause_CompanyCode) And Result
        End If

        'Recopie de l'InfoList Heading
        If GGlobal.GGCI.CConfig.InfoListHeading.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.InfoListHeading, GGlobal.GGCI.CConfig.ILHeading_CompanyCode) And Result
        End If

        ' The CTYPE list is copied under the caller's company code rather than a configured one,
        ' and only when that code is present and non-empty.
        If companyCode IsNot Nothing AndAlso Not String.IsNullOrEmpty(companyCode.Value) Then
            Result = SearchItemList(New GBasic.GBString("CTYPE"), companyCode) And Result
        End If

        'Recopie de l'InfoList Raison d'annulation de commande
        If GGlobal.GGCI.CConfig.OrderCancelReasonList.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.OrderCancelReasonList, GGlobal.GGCI.CConfig.OCancelReason_CompanyCode) And Result
        End If

        'Recopie de l'InfoList Source pour commande
        If GGlobal.GGCI.CConfig.OrderSourceList.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.OrderSourceList, GGlobal.GGCI.CConfig.OSource_CompanyCode) And Result
        End If

        'Recopie de l'InfoList Status pour commande
        If GGlobal.GGCI.CConfig.OrderStatusList.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.OrderStatusList, GGlobal.GGCI.CConfig.OStatus_CompanyCode) And Result
        End If

        'Recopie de l'InfoList FamilyType
        If GGlobal.GGCI.CConfig.FamilyTypeList.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.FamilyTypeList, GGlobal.GGCI.CConfig.FamilyType_CompanyCode) And Result
        End If

        'Recopie de l'InfoList FamilyLink
        If GGlobal.GGCI.CConfig.FamilyLinkList.Value <> "" Then
            Result = SearchItemList(GGlobal.GGCI.CConfig.FamilyLinkList, GGlobal.GGCI.CConfig.FamilyLink_CompanyCode) And Result
        End If

        Return Result

    End Function

    Public Function CopyUnitValues() As Boolean
        ' Rebuilds tmpUnitValues from every Unit row of all companies, one INSERT per row. Rows
        ' are read through GD's connection and inserted through this object's ExecuteQuery.
        Dim Result As Boolean = True, SQL As String
        Dim rs As GBasic.GMDBResultSet = Nothing, CompCode As New GBasic.GBString, UnitCode As New GBasic.GBString
        Dim Nbr As Integer, Value As New GBasic.GBDouble, RefUnit As New GBasic.GBString

        ' Forces a garbage collection and waits for pending finalizers before the bulk copy.
        ' CopyCashDeskModel, CopyB2BCustomer and CopyCurrency start the same way.
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        SQL = "DELETE FROM tmpUnitValues"

        ExecuteQuery(SQL)

        'recopie de la table dans la table temporaire des unités
        SQL = "SELECT CompanyCode,Code,RefUnit,NumberOfRefUnit"
        SQL = SQL & " FROM Unit"

        Result = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, rs, Nbr)

        ' AndAlso keeps rs.EOF from being evaluated when the SELECT failed. A failed INSERT sets
        ' Result False and ends the loop, and rows already inserted stay in the table.
        While Result AndAlso Not rs.EOF

            CompCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
            UnitCode.SQLToVB(rs.rdoColumns("Code").Value)
            Value.SQLToVB(rs.rdoColumns("NumberOfRefUnit"))
            RefUnit.SQLToVB(rs.rdoColumns("RefUnit"))

            SQL = "INSERT INTO tmpUnitValues (CompanyCode,Code,RefUnit,NumberOfRefUnit)"
            SQL = SQL & " VALUES (" & CompCode.VBtoSQL
            SQL = SQL & "," & UnitCode.VBtoSQL
            ' RefUnit is written through VBtoSQL like the other codes.
            SQL = SQL & "," & RefUnit.VBtoSQL
            SQL = SQL & "," & Value.VBtoSQL
            SQL = SQL & ")"

            Result = ExecuteQuery(SQL)

            rs.MoveNext()
        End While
        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If

        Return Result

    End Function

    Private Function CopyCashDeskModel() As Boolean
        Dim SQL As String
        ' Rebuilds the cash-desk-model rows of tmpInfoLabel from CashDeskModel for all companies,
        ' with a single space as InfoList_Code, then makes sure the blank-company '*' row exists.
        Dim Result As Boolean = True
        Dim CompCode As New GBasic.GBString
        Dim CDModelCode As New GBasic.GBString, CDModelLbl As New GBasic.GBString
        Dim rs As GBasic.GMDBResultSet = Nothing, Nbr As Integer, rs2 As GBasic.GMDBResultSet = Nothing

        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        'Suppression de toutes les cash desk model dans tmpInfoLabel
        SQL = "DELETE FROM tmpInfoLabel WHERE InfoType=" & CInt(GDeclaration.EInfoLabelType.EILTCashDeskModel)

        ExecuteQuery(SQL)

        SQL = "SELECT CompanyCode,Code,Label"
        SQL = SQL & " FROM CashDeskModel"

        Result = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, rs, Nbr)

        While Result AndAlso Not rs.EOF

            CompCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
            CDModelCode.SQLToVB(rs.rdoColumns("Code").Value)
            CDModelLbl.SQLToVB(rs.rdoColumns("Label"))

            SQL = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
            SQL = SQL & " VALUES (" & CInt(GDeclaration.EInfoLabelType.EILTCashDeskModel)
            SQL = SQL & "," & CompCode.VBtoSQL
            SQL = SQL & ",' '"
            SQL = SQL & "," & CDModelCode.VBtoSQL
            SQL = SQL & "," & CDModelLbl.VBtoSQL
            SQL = SQL & ")"

            Result = ExecuteQuery(SQL)

            rs.MoveNext()
        End While
        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If

        ' S'il n'existe pas de code TRESO, on le crée
        SQL = "SELECT * FROM tmpInfoLabel "
        SQL = SQL & " WHERE CompanyCode=' '"
        SQL = SQL & " AND Code='*'"
        SQL = SQL & " AND InfoType=" & CInt(GDeclaration.EInfoLabelType.EILTCashDeskModel)
        Result = ExecuteQueryWithResult(SQL, rs2, Nbr)
        If Result And Not (Nbr = 1) Then
            ' rs2 is closed and cleared before the INSERT, so the close below runs only on the
            ' path where no insert was made.
            rs2.Close()
            rs2 = Nothing
            SQL = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
            SQL = SQL & " VALUES (" & CInt(GDeclaration.EInfoLabelType.EILTCashDeskModel)
            SQL = SQL & "," & "' '" & "," & "' '" & "," & "'*','')"
            Result = ExecuteQuery(SQL)
        End If
        If rs2 IsNot Nothing Then
            rs2.Close()
        End If

        'Renvoi du succes ou non de l'opération
        Return Result

    End Function

    Private Function CopyB2BCustomer() As Boolean
        Dim SQL As String
        ' Copies ContractCustomer rows for all companies into tmpInfoLabel as B2B-customer entries
        ' and, row by row, into tmpCodeLabel. The table is created first if it is missing.
        Dim Result As Boolean = True
        Dim CompCode As New GBasic.GBString
        Dim ClientCode As New GBasic.GBString, ClientLabel As New GBasic.GBString
        Dim rs As GBasic.GMDBResultSet = Nothing, Nbr As Integer, rs2 As GBasic.GMDBResultSet = Nothing

        ' Test_tmpCodeLabel creates the table on first use. If it can neither find nor create it,
        ' nothing is deleted or copied.
        If Not Test_tmpCodeLabel() Then
            Return False
        End If

        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        'Suppression de toutes les InfoList temporaires
        SQL = "DELETE FROM tmpInfoLabel WHERE InfoType=" & CInt(GDeclaration.EInfoLabelType.EILTB2BCustomer)

        ExecuteQuery(SQL)

        ' tmpCodeLabel is emptied entirely, while tmpInfoLabel loses only its B2B-customer rows.
        SQL = "DELETE FROM tmpCodeLabel"
        ExecuteQuery(SQL)

        'recopie de la table dans la table temporaire des typeB2BCustomer
        SQL = "SELECT CompanyCode,Code,Name"
        SQL = SQL & " FROM ContractCustomer"

        Result = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, rs, Nbr)

        While Result AndAlso Not rs.EOF

            CompCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
            ClientCode.SQLToVB(rs.rdoColumns("Code").Value)
            ClientLabel.SQLToVB(rs.rdoColumns("Name"))

            SQL = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
            SQL = SQL & " VALUES (" & CInt(GDeclaration.EInfoLabelType.EILTB2BCustomer)
            SQL = SQL & "," & CompCode.VBtoSQL
            SQL = SQL & ",' '"
            SQL = SQL & "," & ClientCode.VBtoSQL
            SQL = SQL & "," & ClientLabel.VBtoSQL
            SQL = SQL & ")"

            Result = ExecuteQuery(SQL)
            ' The second INSERT's result replaces the first's. The loop therefore continues as
            ' long as the tmpCodeLabel insert succeeds.
            SQL = "INSERT INTO tmpCodeLabel (CompanyCode,Code,Label)"
            SQL = SQL & " VALUES (" & CompCode.VBtoSQL
            SQL = SQL & "," & ClientCode.VBtoSQL
            SQL = SQL & "," & ClientLabel.VBtoSQL
            SQL = SQL & ")"
            Result = ExecuteQuery(SQL)

            rs.MoveNext()
        End While
        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If

        ' S'il n'existe pas de code TRESO, on le crée
        SQL = "SELECT * FROM tmpInfoLabel "
        SQL = SQL & " WHERE CompanyCode=' '"
        SQL = SQL & " AND Code=' '"
        SQL = SQL & " AND InfoType=" & CInt(GDeclaration.EInfoLabelType.EILTB2BCustomer)
        Result = ExecuteQueryWithResult(SQL, rs2, Nbr)
        If Result And Not (Nbr = 1) Then
            rs2.Close()
            rs2 = Nothing
            SQL = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
            SQL = SQL & " VALUES (" & CInt(GDeclaration.EInfoLabelType.EILTB2BCustomer)
            SQL = SQL & "," & "' '" & "," & "' '" & "," & "' ','')"
            Result = ExecuteQuery(SQL)
            SQL = "INSERT INTO tmpCodeLabel (CompanyCode,Code,Label) VALUES (' ',' ','')"
            Result = ExecuteQuery(SQL)
        End If
        If rs2 IsNot Nothing Then
            rs2.Close()
        End If

        'Renvoi du succes ou non de l'opération
        Return Result

    End Function

    Private Function CopyCurrency() As Boolean
        ' Rebuilds tmpCurrency from TCurrency and folds the WithBlank flag into CodeAlpha as a
        ' leading space. For example, 'EUR' with WithBlank True is stored as ' EUR'. It then adds
        ' a default row (CompanyCode ' ', Code '*') built from GD.MainCurrency unless exactly one
        ' exists.
        Dim Result As Boolean
        Dim CompCode As New GBasic.GBString, CurCode As New GBasic.GBString
        Dim CurCodeAlpha As New GBasic.GBString, CurFormat As New GBasic.GBString
        Dim rs As GBasic.GMDBResultSet = Nothing, Nbr As Integer
        Dim SQL As String, rsMoncode As GBasic.GMDBResultSet = Nothing
        Dim WithBlank As New GBBoolean

        Result = True

        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        'Creation de la requete sql de la table Tcurrency
        SQL = "SELECT CompanyCode,Code,CodeAlpha,Format,WithBlank"
        SQL = SQL & " FROM TCurrency"

        Result = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, rs, Nbr)

        ' When the SELECT fails, tmpCurrency is left untouched, because the DELETE happens only on
        ' the success branch.
        If Not Result Then
            CopyCurrency = False
            GoTo GetOut
        Else

            ExecuteQuery("DELETE FROM tmpCurrency")

            While Result AndAlso Not rs.EOF

                CompCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
                CurCode.SQLToVB(rs.rdoColumns("Code").Value)
                CurCodeAlpha.SQLToVB(rs.rdoColumns("CodeAlpha"))
                CurFormat.SQLToVB(rs.rdoColumns("Format"))
                WithBlank.SQLToVB(rs.rdoColumns("WithBlank"))
                If WithBlank.Value Then
                    CurCodeAlpha.Value = " " & CurCodeAlpha.Value
                End If

                SQL = "INSERT INTO tmpCurrency (CompanyCode,Code,CodeAlpha,Format)"
                SQL = SQL & " VALUES (" & CompCode.VBtoSQL
                SQL = SQL & "," & CurCode.VBtoSQL
                SQL = SQL & "," & CurCodeAlpha.VBtoSQL
                SQL = SQL & "," & CurFormat.VBtoSQL
                SQL = SQL & ")"

                Result = ExecuteQuery(SQL)

                rs.MoveNext()
            End While
            If rs IsNot Nothing Then
                rs.Close()
                rs = Nothing
            End If

            ' S'il n'existe pas de code Monnaie, on le crée
            SQL = "SELECT * FROM tmpCurrency "
            SQL = SQL & " WHERE CompanyCode=' '"
            SQL = SQL & " AND Code='*'"
            Result = ExecuteQueryWithResult(SQL, rsMoncode, Nbr)
            If Result And Not (Nbr = 1) Then
                rsMoncode.Close()
                rsMoncode = Nothing
                SQL = "INSERT INTO tmpCurrency (CompanyCode,Code,CodeAlpha,Format)"
                SQL = SQL & " VALUES (' ','*'"
                ' The default row follows the same leading-space rule, using the main currency's
                ' own WithBlank flag.
                If GDataGDGlobal_definst.GD.MainCurrency.WithBlank.Value Then
                    SQL = SQL & "," & New GBString(" " & GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.Value).VBtoSQL
                Else
                    SQL = SQL & "," & GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.VBtoSQL
                End If
                SQL = SQL & "," & GDataGDGlobal_definst.GD.MainCurrency.CFormat.VBtoSQL
                SQL = SQL & ")"
                Result = ExecuteQuery(SQL)
            End If
            If rsMoncode IsNot Nothing Then
                rsMoncode.Close()
            End If


        End If

' Both paths end here. CopyCurrency takes Result, which is False on the GoTo path.
GetOut:
        CopyCurrency = Result

    End Function

    Public Function ClearEmptyFamilies(ByVal companyCode As GBasic.GBString) As Boolean
        Dim Result As Boolean = True
        Dim SQL As String

        ' Deletes the company's families that are flagged Empty and whose code starts with this
        ' till's prefix. The pattern is CashDeskCode followed by '*', passed through
        ' TranslateLikeCriteria. The boolean literal is built for GGlobal.GGCI.BaseType, and the
        ' query runs through GGlobal.GGCI rather than Me.
        SQL = "DELETE FROM Family WHERE CompanyCode" & companyCode.VBtoSQLEgal
        SQL = SQL & " AND Code LIKE " & New GBString(CashDeskCode.Value & "*").TranslateLikeCriteria(False)
        SQL = SQL & " AND Empty=" & New GBBoolean(True).VBtoSQL(GGlobal.GGCI.BaseType)

        Result = GGlobal.GGCI.ExecuteQuery(SQL)

        Return Result
    End Function

    Private Function SearchItemList(ByVal Code As GBasic.GBString, ByVal CompanyCode As GBasic.GBString) As Boolean
        Dim SQL As String
        ' Copies the items of one info list (Code) for one company from InfoListItem into
        ' tmpInfoLabel, then adds that list's '*' row under the blank company. Source rows are
        ' read through GD, while the checks and inserts use this object's connection.
        Dim Result As Boolean = True
        Dim ILCompanyCode As New GBasic.GBString, Infolist_Code As New GBasic.GBString
        Dim ILCode As New GBasic.GBString, ILLabel As New GBasic.GBString
        Dim rs As GBasic.GMDBResultSet = Nothing, Nbr As Integer, rs2 As GBasic.GMDBResultSet = Nothing

        SQL = "SELECT CompanyCode,Infolist_Code,Code,Label"
        SQL = SQL & " FROM InfoListItem "
        SQL = SQL & " WHERE Infolist_Code" & Code.VBtoSQLEgal
        SQL = SQL & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
        Result = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, rs, Nbr)

        While Result AndAlso Not rs.EOF

            ILCompanyCode.SQLToVB(rs.rdoColumns("Companycode"))
            Infolist_Code.SQLToVB(rs.rdoColumns("InfoList_Code"))
            ILCode.SQLToVB(rs.rdoColumns("Code"))
            ILLabel.SQLToVB(rs.rdoColumns("Label"))

            SQL = "SELECT InfoType,CompanyCode,InfoList_Code,Code,Label"
            SQL = SQL & " FROM tmpInfoLabel "
            SQL = SQL & " WHERE CompanyCode" & ILCompanyCode.VBtoSQLEgal
            SQL = SQL & " AND InfoList_Code" & Infolist_Code.VBtoSQLEgal
            SQL = SQL & " AND Code" & ILCode.VBtoSQLEgal
            SQL = SQL & " AND InfoType=" & CInt(GDeclaration.EInfoLabelType.EILTList)
            Result = ExecuteQueryWithResult(SQL, rs2, Nbr)
            ' An item is inserted only when its company, list and code do not already appear
            ' exactly once. Items copied by an earlier call for the same list and company are
            ' skipped.
            If Result And Not (Nbr = 1) Then
                SQL = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
                SQL = SQL & " VALUES (" & CInt(GDeclaration.EInfoLabelType.EILTList)
                SQL = SQL & "," & ILCompanyCode.VBtoSQL
                SQL = SQL & "," & Infolist_Code.VBtoSQL
                SQL = SQL & "," & ILCode.VBtoSQL
                SQL = SQL & "," & ILLabel.VBtoSQL
                SQL = SQL & ")"
                Result = ExecuteQuery(SQL)
            End If
            ' rs2 is closed inside the loop because the next item reuses it.
            If rs2 IsNot Nothing Then
                rs2.Close()
                rs2 = Nothing
            End If
            rs.MoveNext()
        End While
        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If

        ' S'il n'existe pas de code *, on le crée
        SQL = "SELECT * FROM tmpInfoLabel "
        SQL = SQL & " WHERE CompanyCode=' '"
        SQL = SQL & " AND InfoList_Code" & Code.VBtoSQLEgal
        SQL = SQL & " AND Code='*'"
        SQL = SQL & " AND InfoType=" & CInt(GDeclaration.EInfoLabelType.EILTList)
        Result = ExecuteQueryWithResult(SQL, rs2, Nbr)
        If Result And Not (Nbr = 1) Then
            rs2.Close()
            rs2 = Nothing
            SQL = "INSERT INTO tmpInfoLabel (InfoType,CompanyCode,InfoList_Code,Code,Label)"
            SQL = SQL & " VALUES ( " & CInt(GDeclaration.EInfoLabelType.EILTList)
            SQL = SQL & ",' '," & Code.VBtoSQL() & ",'*', '')"
            Result = ExecuteQuery(SQL)
        End If
        If rs2 IsNot Nothing Then
            rs2.Close()
        End If

        'Renvoi du succes ou non de l'opération
        Return Result

    End Function

    Public Sub UpdateClientInfoToEdit(ByRef CompanyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString)
        ' Loads the client by company and code and pushes its data to the edit fields. It does
        ' nothing when offline or when the client is not found.
        Dim Client As New GClient

        If Not GGlobal.GGCI.IsConnected Then Exit Sub
        If Not GGlobal.GGCI.FindClient(CompanyCode, ClientCode, Client) Then Exit Sub

        UpdateClientInfoToEdit(Client)

    End Sub

    Public Sub UpdateClientInfoToEdit(ByVal Client As GClient)
        ' Collects the client's fields under fixed keys (the second Add argument) and hands them
        ' to GD.SetAllClientValues in one call. The birth date goes in as an ISO 8601 string.
        Dim AllInfoDictionary As New GGenericCollection(Of String)

        AllInfoDictionary.Add(Client.Name.Value, "ClientNameToEdit")
        AllInfoDictionary.Add(Client.SurName.Value, "ClientSurnameToEdit")
        AllInfoDictionary.Add(Client.Identity_ListCode.Value, "ClientGuaranteeTypeToEdit")
        AllInfoDictionary.Add(Client.IdentityNum.Value, "ClientGuaranteeToEdit")
        AllInfoDictionary.Add(Client.ClientType.Value, "ClientTypeListToEdit")
        AllInfoDictionary.Add(Client.Address1.Value, "ClientAddress1")
        AllInfoDictionary.Add(Client.Address2.Value, "ClientAddress2")
        AllInfoDictionary.Add(Client.Address3.Value, "ClientAddress3")
        AllInfoDictionary.Add(Client.Address4.Value, "ClientAddress4")
        AllInfoDictionary.Add(Client.Town.Value, "ClientCity")
        AllInfoDictionary.Add(Client.PostCode.Value, "ClientZipCode")
        AllInfoDictionary.Add(Client.BirthDate.ConvertToISO8601DateTime, "ClientBirthDate")

        ' Title, nationality and country need a lookup in tmpInfoLabel. They are added only while
        ' connected and only when the list code is not the '*' wildcard; otherwise their keys are
        ' absent from the collection.
        If GGlobal.GGCI.IsConnected Then

            If Client.Heading_ListCode.Value <> "*" Then AllInfoDictionary.Add(GetHeadingLabel(Client.Heading_ListCode), "ClientTitle")

            If Client.Nationality_ListCode.Value <> "*" Then AllInfoDictionary.Add(GetNationalityLabel(Client.Nationality_ListCode), "ClientNationality")

            If Client.Country_ListCode.Value <> "*" Then AllInfoDictionary.Add(GetCountryLabel(Client.Country_ListCode), "ClientCountry")

        End If

        GDataGDGlobal_definst.GD.SetAllClientValues(AllInfoDictionary)

    End Sub


    Public Function GetHeadingLabel(ByVal Code As GBasic.GBString) As String

        ' Looks up a heading code's label in tmpInfoLabel using the company and list configured in
        ' CConfig. An empty code returns '' without a query, and a failed query or a missing row
        ' also returns ''. The label is read from the current row of the result set.
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim SQL As String
        Dim HeadingLabel As New GBasic.GBString

        If Code.Value = "" Then
            GetHeadingLabel = ""
            Exit Function
        End If

        SQL = "SELECT Label FROM tmpInfoLabel"
        SQL = SQL & " WHERE CompanyCode" & CConfig.ILHeading_CompanyCode.VBtoSQLEgal
        SQL = SQL & " AND InfoList_Code" & CConfig.InfoListHeading.VBtoSQLEgal
        SQL = SQL & " AND Code" & Code.VBtoSQLEgal
        If Not ExecuteQueryWithResult(SQL, rs, Nbr) OrElse Nbr <= 0 Then
            If rs IsNot Nothing Then rs.Close()
            GetHeadingLabel = ""
            Exit Function
        End If

        HeadingLabel.SQLToVB(rs.rdoColumns("Label").Value)
        GetHeadingLabel = HeadingLabel.Value
        rs.Close()

    End Function

    ''' <summary>
    ''' Same lookup as GetHeadingLabel, using the nationality list and its configured company code.
    ''' </summary>
    Public Function GetNationalityLabel(ByVal Code As GBasic.GBString) As String

        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim SQL As String
        Dim Nationality As New GBasic.GBString

        If Code.Value = "" Then
            GetNationalityLabel = ""
            Exit Function
        End If

        SQL = "SELECT Label FROM tmpInfoLabel"
        SQL = SQL & " WHERE CompanyCode" & CConfig.ILNationality_CompanyCode.VBtoSQLEgal
        SQL = SQL & " AND InfoList_Code" & CConfig.InfoListNationality.VBtoSQLEgal
        SQL = SQL & " AND Code" & Code.VBtoSQLEgal
        If Not ExecuteQueryWithResult(SQL, rs, Nbr) OrElse Nbr <= 0 Then
            If rs IsNot Nothing Then rs.Close()
            GetNationalityLabel = ""
            Exit Function
        End If

        Nationality.SQLToVB(rs.rdoColumns("Label").Value)
        GetNationalityLabel = Nationality.Value
        rs.Close()

    End Function

    ''' <summary>
    ''' Same lookup as GetHeadingLabel, using the country list and its configured company code.
    ''' </summary>
    Public Function GetCountryLabel(ByVal Code As GBasic.GBString) As String

        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim SQL As String
        Dim CountryLabel As New GBasic.GBString

        If Code.Value = "" Then
            GetCountryLabel = ""
            Exit Function
        End If
        'Récupère le label qui correspond au code de la liste de pays
        SQL = "SELECT Label FROM tmpInfoLabel"
        SQL = SQL & " WHERE CompanyCode" & CConfig.ILCountry_CompanyCode.VBtoSQLEgal
        SQL = SQL & " AND InfoList_Code" & CConfig.InfoListCountry.VBtoSQLEgal
        SQL = SQL & " AND Code" & Code.VBtoSQLEgal
        If Not ExecuteQueryWithResult(SQL, rs, Nbr) OrElse Nbr <= 0 Then
            If rs IsNot Nothing Then rs.Close()
            GetCountryLabel = ""
            Exit Function
        End If

        CountryLabel.SQLToVB(rs.rdoColumns("Label").Value)
        GetCountryLabel = CountryLabel.Value
        rs.Close()

    End Function

    ''' <summary>
    ''' Copies the contract code and the creation, delivery and end-of-validity dates into GD's
    ''' loyalty edit fields. Only the values are assigned; GD keeps its own GB objects.
    ''' </summary>
    Public Sub UpdateBadgeHistoInfoToEdit(ByRef BadgeHisto As GBadgeHisto)

        GDataGDGlobal_definst.GD.LoyaltyContractCodeToEdit.Value = BadgeHisto.ContractCode.Value
        GDataGDGlobal_definst.GD.LoyaltyCardCreationToEdit.Value = BadgeHisto.CreationDate.Value
        GDataGDGlobal_definst.GD.LoyaltyCardDeliveryToEdit.Value = BadgeHisto.DeliveryDate.Value
        GDataGDGlobal_definst.GD.LoyaltyCardExpirationToEdit.Value = BadgeHisto.EndValidityDate.Value

    End Sub

    Public Function GetOrderTableName(ByRef WorkTable As GDeclaration.EOrderWorkTable) As String
        ' These three methods turn a work-table enum into a table name through the owning manager.
        ' CalculateSaleBalance and the FindLast*CodeInDB methods build their FROM clause the same
        ' way.
        GetOrderTableName = GGlobal.MOrder.GetTableName(WorkTable)
    End Function

    Public Function GetPaymentTableName(ByRef WorkTable As GDeclaration.EPaymentOrderWorkTable) As String
        GetPaymentTableName = GGlobal.MPaymentOrder.GetTableName(WorkTable)
    End Function


    Public Function GetSaleOrderTableName(ByRef WorkTable As GDeclaration.EOrderWorkTable) As String
        GetSaleOrderTableName = GGlobal.MSOOrder.GetTableName(WorkTable)
    End Function

    ''' <summary>
    ''' Per-list cache for InfoListItemIsEmpty, keyed by the list code string. Entries stay until
    ''' ResetInfoListItemIsEmpty drops the whole cache, so a refill of tmpInfoLabel is not seen
    ''' before that call.
    ''' </summary>
    Private isListItemEmpty As Dictionary(Of String, Boolean)

    Public Function InfoListItemIsEmpty(ByRef Code As GBasic.GBString) As Boolean
        If isListItemEmpty Is Nothing Then
            isListItemEmpty = New Dictionary(Of String, Boolean)
        End If
        If Not isListItemEmpty.ContainsKey(Code.Value) Then
            Dim SQL As String
            Dim rs As GBasic.GMDBResultSet = Nothing
            Dim Nbr As Integer
            Dim Result As Boolean

            ' Counts the list-type rows of tmpInfoLabel for this code across all companies, and
            ' caches True when the count is 0. When no count is read, Result keeps the query's
            ' outcome: a failed query caches False, and a successful query with no row caches
            ' True.
            SQL = "SELECT COUNT(*) AS NBR FROM tmpInfoLabel"
            SQL = SQL & " WHERE InfoList_Code" & Code.VBtoSQLEgal
            SQL = SQL & " AND InfoType=" & CInt(GDeclaration.EInfoLabelType.EILTList)
            Result = ExecuteQueryWithResult(SQL, rs, Nbr)
            If Result AndAlso Nbr > 0 Then
                If rs.rdoColumns("NBR").Value = 0 Then
                    Result = True
                Else
                    Result = False
                End If
            End If
            If rs IsNot Nothing Then
                rs.Close()
            End If
            isListItemEmpty(Code.Value) = Result
        End If
        Return isListItemEmpty(Code.Value)
    End Function
    Public Sub ResetInfoListItemIsEmpty()
        isListItemEmpty = Nothing
    End Sub

    Public Function CalculateSaleBalance(ByRef Client As GClient, ByRef BalWorkTable As GDeclaration.EOrderWorkTable, ByRef ArchiveDate As GBasic.GBDate) As GBasic.GBDouble
        ' Sums Amount over the client's rows in the chosen sale-order work table whose
        ' EndValidityDate is on or before ArchiveDate. A NULL sum (no matching rows) or a failed
        ' query gives a GBDouble set to null rather than 0.
        Dim Result As Boolean, rs As GBasic.GMDBResultSet = Nothing, Nbr As Integer
        Dim SQL As String
        CalculateSaleBalance = New GBasic.GBDouble
        Result = True

        SQL = "SELECT SUM(Amount) AS Balance "
        SQL = SQL & " FROM " & GGlobal.MSOOrder.GetTableName(BalWorkTable)
        ' The sale-order tables name the company column ClientCompanyCode, while the payment
        ' tables in CalculatePaymentBalance use CompanyCode.
        SQL = SQL & " WHERE ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal
        SQL = SQL & " AND Client_Code" & Client.Code.VBtoSQLEgal
        SQL = SQL & " AND EndValidityDate <= " & ArchiveDate.DateTimeVBtoSQL(BaseType)

        Result = ExecuteQueryWithResult(SQL, rs, Nbr)
        If Result AndAlso Not rs Is Nothing AndAlso Not IsDBNull(rs.rdoColumns("Balance").Value) Then
            CalculateSaleBalance.Value = rs.rdoColumns("Balance").Value
        Else
            CalculateSaleBalance.SetNull()
        End If
        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If

    End Function

    ''' <summary>
    ''' Same as CalculateSaleBalance, but over the chosen payment work table, filtered on
    ''' EncashDate. No rows or a failed query gives a null GBDouble.
    ''' </summary>
    Public Function CalculatePaymentBalance(ByRef Client As GClient, ByRef BalWorkTable As GDeclaration.EPaymentOrderWorkTable, ByRef ArchiveDate As GBasic.GBDate) As GBasic.GBDouble
        Dim Result As Boolean, Nbr As Integer, rs As GBasic.GMDBResultSet = Nothing
        Dim SQL As String
        CalculatePaymentBalance = New GBasic.GBDouble
        Result = True

        SQL = "SELECT SUM(Amount) AS Balance "
        SQL = SQL & " FROM " & GGlobal.MPaymentOrder.GetTableName(BalWorkTable)
        SQL = SQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        SQL = SQL & " AND Client_Code" & Client.Code.VBtoSQLEgal
        SQL = SQL & " AND EncashDate <= " & ArchiveDate.DateTimeVBtoSQL(BaseType)

        Result = ExecuteQueryWithResult(SQL, rs, Nbr)
        If Result AndAlso Not rs Is Nothing AndAlso Not IsDBNull(rs.rdoColumns("Balance").Value) Then
            CalculatePaymentBalance.Value = rs.rdoColumns("Balance").Value
        Else
            CalculatePaymentBalance.SetNull()
        End If
        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If

    End Function

    'Suppression du dictionnaire de commentaire MoreInfoAutorise
    Public Function DeleteAllMoreInfoAutorised(ByRef CompanyCode As GBasic.GBString, ByRef GCommit As Boolean) As Boolean
        DeleteAllMoreInfoAutorised = GGlobal.MSaleClient.DeleteAllMoreInfoAutorised(CompanyCode, GCommit)
    End Function

    Public Function FindFirstMoreInfoAutorised(ByVal CompanyCode As GBasic.GBString, ByRef MoreInfoAutorised As GMoreInfoAutorised) As Boolean
        ' FindFirst/FindNext pair on GGlobal.MSaleClient. MakeLocalDB uses it to copy every
        ' MoreInfoAutorised row of the blank company into the local base.
        FindFirstMoreInfoAutorised = GGlobal.MSaleClient.FindFirstMoreInfoAutorised(CompanyCode, MoreInfoAutorised)
    End Function

    Public Function FindNextMoreInfoAutorised(ByRef MoreInfoAutorised As GMoreInfoAutorised) As Boolean
        FindNextMoreInfoAutorised = GGlobal.MSaleClient.FindNextMoreInfoAutorised(MoreInfoAutorised)
    End Function
    Public Function FindInfoClientCorrespondToMI(ByRef CompanyCode As GBasic.GBString, _
                                                 ByRef MoreInfoCode As GBasic.GBString, _
                                                 ByRef InfoClient As GDeclaration.EInfoClient) As Boolean


        FindInfoClientCorrespondToMI = GGlobal.MSaleClient.FindInfoClientCorrespondToMI(CompanyCode, MoreInfoCode, InfoClient)
    End Function

    'recherche du total des commandes de type vente pour un client
    Public Function GetOrderTotal(ByRef Client As GClient, ByRef Edited As Boolean, ByRef Amount As GBasic.GBDouble) As Boolean
        GetOrderTotal = GGlobal.MOrder.GetOrderTotal(Client, Edited, Amount)
    End Function

    Public Function GetPaymentTotal(ByRef Client As GClient, ByRef Encashed As Boolean, ByRef Amount As GBasic.GBDouble) As Boolean
        GetPaymentTotal = GGlobal.MPaymentOrder.GetPaymentTotal(Client, Encashed, Amount)
    End Function

    Public Function FindAllMorenfoNumBadge(ByRef CompanyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString, ByRef NumBadges As Collection) As Boolean
        FindAllMorenfoNumBadge = GGlobal.MSaleClient.FindAllMorenfoNumBadge(CompanyCode, ClientCode, NumBadges)
    End Function

    Public Function SaveInfoClient(ByRef CompanyCode As GBasic.GBString, ByRef MICode As GBasic.GBString) As String
        SaveInfoClient = GGlobal.MSaleClient.SaveInfoClient(CompanyCode, MICode)
    End Function

    Public Function MapMoreInfoOnClient(MICompanyCode As GBasic.GBString, _
                                        MICode As GBasic.GBString, Client As GClient) As String
        MapMoreInfoOnClient = GGlobal.MSaleClient.MapMoreInfoOnClient(MICompanyCode, MICode, Client)
    End Function

    '------------------------------------------------------------------------------
    'GFLimit
    '------------------------------------------------------------------------------


    Public Function DeleteAllCriteriaFromLimit(ByRef Limit As GLimit, ByRef GCommit As Boolean) As Boolean
        DeleteAllCriteriaFromLimit = GGlobal.MLimitCriteria.DeleteAllCriteriaFromLimit(Limit, GCommit)
    End Function
    Public Function AddNewLimitCriteria(ByRef LimitCriteria As GLimitCriteria, ByRef GCommit As Boolean) As Boolean
        AddNewLimitCriteria = GGlobal.MLimitCriteria.AddNew(LimitCriteria, GCommit)
    End Function

    'gestion des FlexTranslation

    Public Function FindClientSaleOperation( _
                ByVal CompanyCode As GBasic.GBString, _
                ByVal CashStateRef As GBasic.GBString, _
                ByVal InternalRef As Double, _
                ByRef ClientSaleOperation As GClientSaleOperation) As Boolean
        FindClientSaleOperation = GGlobal.MSaleClient.FindClientSaleOperation( _
            CompanyCode, CashStateRef, InternalRef, _
            ClientSaleOperation)
    End Function

    Public Function GetReportSListSaleOperations(
           ByVal CompanyCode As GBasic.GBString,
           ByVal Code As GBasic.GBString,
           ByRef ListSaleOperations As List(Of GClientSaleOperation)) As Boolean

        Return GGlobal.MSaleClient.GetReportSListSaleOperations(CompanyCode, Code, ListSaleOperations)
    End Function

    Public Function FindAllFlex2DTATranslation(ByVal CompanyCode As GBasic.GBString, ByVal ListCode As GBasic.GBString, ByRef DTATranslations As GBasic.GGenericCollection(Of GDTATranslater)) As Boolean

        Return GGlobal.MSaleClient.FindAllFlex2DTATranslation(CompanyCode, ListCode, DTATranslations)

    End Function

    Public Function DeleteAllFlex2DTATranslation(ByVal CompanyCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MSaleClient.DeleteAllFlex2DTATranslation(CompanyCode, GCommit)
    End Function

    Public Function FindAllDTA2FlexTranslation(ByVal ListType As GBasic.GBString, ByRef FlexTranslations As GBasic.GGenericCollection(Of GFlexTranslater)) As Boolean

        Return GGlobal.MSaleClient.FindAllDTA2FlexTranslation(ListType, FlexTranslations)

    End Function

    Public Function DeleteAllDTA2FlexTranslation(ByVal ListType As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MSaleClient.DeleteAllDTA2FlexTranslation(ListType, GCommit)
    End Function

    'fin gestion FlexTranslation

    '------------------------------------------------------------------------------
    'Initialisation de la connexion à la base de données DallaBex
    '----------------------------------------------------------------------------------
    Private Function InitBase() As Boolean
        ' Sets up the globals and the DSN once per object. The Static InitDone flag makes later
        ' calls from Init and GetDSN return True at once. A failure of GB.Init, GD.Init or a DSN
        ' save returns False and leaves InitDone False, so the next call tries again.
        Dim Site As GData.GSiteProfile
        Dim CahierChargesItem As GData.GSiteProfileItem
        Dim d As GBasic.GDsn
        Static InitDone As Boolean

        'initialisé ?
        If InitDone Then
            InitBase = True
            Exit Function
        End If

        ' [Error] is bound to GB's shared error object. The wrappers above read ErrNumber from it
        ' after each MDB call.
        [Error] = GBasicGBGlobal_definst.GB.Error


        If Not GBasicGBGlobal_definst.GB.Init(True, "", "") Then
            Return False
        End If

        If Not GDataGDGlobal_definst.GD.Init Then
            Return False
        End If

        '  * Traitement du fichier d'entrée *
        Config = New GBasic.GConfig(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\DallaBex.ini"))

        ' Reads the server DSN, the local DSN and the server photo path, each with its default: a
        ' default DSN name, a default local DSN name, and GPath\Photo\Client.
        Config.ReadString("Database", "DallaBex", "DallaBex", _DSN, False)
        Config.ReadString("LocalDatabase", "DallaBexLocal", "DallaBexLocal", LocalDSN, False)
        Config.ReadString("Database", "GClientPhotoPath", GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GPath, "Photo\Client"), _normalPhotoPath, False)

        ' The site profile is consulted only when running on the server DSN. An enabled DallaBex
        ' item gives a SQL Server DSN and the site's photo path. Otherwise an Access file under
        ' GPath\DB is used with the local photo folder. With no site profile, the DSN and photo
        ' path stay as read from the ini.
        If Not IsLocalDB() Then
            Dim FileName As String
            Dim ModelDBFileName As String, DBFileName As String
            Site = GData.GSiteProfile.FindProfileOfCurrentCashDesk()
            If Site IsNot Nothing Then
                CahierChargesItem = Site.FindItem(GData.GDeclaration.EDatabaseDescriptor.DallaBex)
                If Not CahierChargesItem Is Nothing AndAlso CahierChargesItem.Enabled Then 'SQL Server
                    _normalPhotoPath = Site.CRMPhotoPath
                    ' The SQL Server DSN is built under the current DSN name, on the server of the
                    ' profile item, with the fixed database name from SQLServerDBName.
                    d = GBasic.GDsn.MakeDsnSQLServer(_DSN, CahierChargesItem.ServerName, SQLServerDBName)
                    If Not d.Save(False) Then
                        Return False
                    End If
                Else

                    FileName = "DallaBex.mdb"
                    ModelDBFileName = System.IO.Path.Combine(GBasicGBGlobal_definst.GB.G7Path, "ModelDB\" & FileName)
                    DBFileName = System.IO.Path.Combine(GBasicGBGlobal_definst.GB.GPath, "DB\" & FileName)
                    ' - Si la Bd n'existe pas, on la copie
                    If Not System.IO.File.Exists(DBFileName) Then
                        ' The model database is copied only when the file is missing, so existing
                        ' data in DB\DallaBex.mdb is never replaced here.
                        System.IO.File.Copy(ModelDBFileName, DBFileName)
                    End If
                    ' - Creation du DSN DallaBex
                    d = GBasic.GDsn.MakeDsnAccess(_DSN, DBFileName)
                    If Not d.Save(False) Then
                        Return False
                    End If
                    ' In the Access case the server DSN points at a file under GPath, but the
                    ' photo folder is the local one under GLocalPath.
                    _normalPhotoPath = MCommuteDB.GClientPhotoPathLocal
                End If
            End If
        End If

        ' La base est initialisée !!!
        InitDone = True
        Return True

    End Function
    '--------------------------------------------------------------------------
    'Initialisation DallaBex
    '--------------------------------------------------------------------------
    Public Function Init(ByRef initByQuery As Boolean, ByRef CallingExe As String) As Boolean

        ' Runs only while GGlobal.InitOk is False; otherwise it returns True at once. The steps
        ' run in order: InitBase, the optional query layer, the message file and server name, DSN
        ' registration and connection, CConfig and last codes, the local DSN and local base, the
        ' photo path, then the criteria and currency copies. A connection failure is reported, but
        ' Res is reset to True, so start-up continues offline and InitOk can still become True.
        Dim Res As Boolean = True
        Dim DBJobType As GBasic.GDeclaration.EDBDriverType
        Dim MessageName As New GBasic.GBString
        Dim d As GBasic.GDsn
        Dim FileObject As GBasicFile

        d = New GBasic.GDsn
        FileObject = New GBasicFile

        If Not GGlobal.InitOk Then

            ' Stored before InitBase, so CallingExe() returns it even when initialisation fails.
            mvarCallingExe = CallingExe

            ByQuery = initByQuery

            If Not InitBase() Then
                GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasicGBGlobal_definst.GB.Error.ToString, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
                Return False
            End If
            ' The query layer is initialised only on request. ByQuery keeps the flag for other
            ' callers.
            If initByQuery Then
                Res = GGQueryGGQGlobal_definst.GGQ.Init()
            Else
                Res = True
            End If

            If Res Then
                ' The ini holds a path relative to G7Path; it is made absolute before
                ' MMessage.Init opens it.
                Res = Config.ReadString("Database", "Message", "", MDataBaseName, False)
                MDataBaseName = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, MDataBaseName)
                If Not Res Then
                    GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMConfigError) & " DallaBex.ini", Me.GetType().Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
                End If

                If Res Then
                    Res = MMessage.Init(MDataBaseName)
                    If Not Res Then
                        GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMInitError) & " DallaBex", Me.GetType().Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
                    End If
                End If
                If Res Then
                    ' Name reads this text. _serverName is Shared, so every instance reports the
                    ' last name loaded.
                    _serverName = MMessage.FindMessage(EGDallaBex.ERessourceName, 1)
                End If

            End If

            'initialisation de l'objet Database DallaBex
            If Res Then
                ' When the DSN is not registered, it is created as an Access DSN on
                ' DB\DallaBex.MDB under GPath.
                Res = d.Find(DSN, GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess)
                If Not Res Then
                    d.InitAccess(DSN, GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GPath, "DB\DallaBex.MDB"))
                    Res = d.AddNew(False)
                End If
                If Res Then
                    Res = ConnectDB()
                End If
                ' A failure to register the DSN or to connect is shown as a config error, then Res
                ' is reset so start-up goes on. IsConnected stays False and the server-only steps
                ' below are skipped.
                If Not Res Then
                    If Not Res Then
                        GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMConfigError) & " DallaBex", Me.GetType().Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
                    End If

                    Res = True
                End If
            End If

            Dim Found As Boolean

            If Res And IsConnected Then

                ' Only FindLastCode's result decides whether Init continues. FindLastCode also
                ' sets CashDeskCode, which the code prefixes depend on afterwards.
                Found = CConfig.Find()

                Res = FindLastCode()

            End If

            If Res Then
                ' When missing, the local DSN is registered as an Access DSN on
                ' LocalDB\DallaBex.MDB under GLocalPath.
                Found = d.Find(LocalDSN, DBJobType)
                If Not Found Then
                    d.InitAccess(LocalDSN, GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalDB\DallaBex.MDB"))
                    Found = d.AddNew(False)
                End If


                'Creation de la base de données locale **
                If Not IsLocalDB() And IsConnected Then
                    ' The local base is rebuilt from the model only while on the server DSN and
                    ' connected; when running local, the existing local file is kept.
                    ' MakeLocalDB's result goes to Found and does not affect Res.
                    Found = MCommuteDB.MakeLocalDB()
                End If
            End If

            If Res Then
                ' Chooses the local or the server photo folder according to the active DSN.
                SetGClientPhotoPath()
            End If

            ' The criteria copy and the currency cache need the server. The currency copy is also
            ' skipped when GD has no company code, and its failure is written to DallaBex.log as
            ' well as reported.
            If IsConnected Then
                'Duplication de Critères***
                If Res Then
                    Res = GGlobal.MRefCriteria.InitRefCriteria()
                    If Not Res Then
                        GBasicGBGlobal_definst.GB.ErrorInitMessage("Error during Criteria copy", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
                    End If
                End If

                If Res And GDataGDGlobal_definst.GD.CompanyCode.Value <> "" Then
                    Res = CopyCurrency()
                    If Not Res Then
                        Dim lf As New GBasic.GLogFile
                        lf.Init("DallaBex.log")
                        lf.Log(GBasicGBGlobal_definst.GB.Error.ToString, False, True)
                        lf.CloseLog()
                        GBasicGBGlobal_definst.GB.ErrorInitMessage("Error during currency copy", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
                    End If
                End If
            End If

            ' InitOk is set only when every step succeeded, so a failed Init runs its whole body
            ' again on the next call.
            If Res Then
                GGlobal.InitOk = True
            End If
        End If

        Return Res

    End Function

    Public Function FindLastClientCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Integer) As Boolean

        ' Gives the counter after the two-character prefix of the highest client code matching
        ' CashDeskCode; for example, 'AB0000042' gives 42. MAX compares strings, which follows
        ' numeric order only because counters are zero-padded to the same width. LastCode is 0
        ' when nothing matches or the query fails.
        Dim SQL As String
        Dim Result As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer

        LastCode = 0

        SQL = "SELECT MAX(Code) AS CCode"
        SQL = SQL & " FROM Client"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)

        Result = ExecuteQueryWithResult(SQL, rs, Nbr)

        If Result Then
            If Nbr = 1 And Not IsDBNull(rs.rdoColumns("CCode").Value) Then
                LastCode = Mid(rs.rdoColumns("CCode").Value, 3)
            End If
            rs.Close()
        End If

        Return Result

    End Function

    Public Function FindLastOrderCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Long) As Boolean

        ' Takes the largest counter across the archive, cancel, current and edit order tables; for
        ' example, 120, 95, 131 and 0 give 131. Each call overwrites Result, so the return value
        ' is the outcome of the edit-table query.
        Dim Result As Boolean
        Dim LastCodeA As Long = 0
        Dim LastCodeC As Long = 0
        Dim LastCodeP As Long = 0
        Dim LastCodeE As Long = 0

        Result = FindLastOrderCodeInDB(CashDeskCode, GDeclaration.EOrderWorkTable.EOWTArchive, LastCodeA)
        Result = FindLastOrderCodeInDB(CashDeskCode, GDeclaration.EOrderWorkTable.EOWTCancel, LastCodeC)
        Result = FindLastOrderCodeInDB(CashDeskCode, GDeclaration.EOrderWorkTable.EOWTCurrent, LastCodeP)
        Result = FindLastOrderCodeInDB(CashDeskCode, GDeclaration.EOrderWorkTable.EOWTEdit, LastCodeE)

        '----------------------------------------------------------------
        'On recherche le max des 4
        '----------------------------------------------------------------
        LastCode = FindMaxCode(LastCodeA, LastCodeC, LastCodeP, LastCodeE)
        'On renvoi le Resultat
        FindLastOrderCodeInDB = Result

    End Function

    ''' <summary>
    ''' Single-table version. Trim runs before Mid(...,3), so trailing spaces do not reach the Long
    ''' conversion.
    ''' </summary>
    Public Function FindLastOrderCodeInDB( _
            ByVal CashDeskCode As GBasic.GBString, _
            ByVal WorkTable As GDeclaration.EOrderWorkTable, _
            ByRef LastCode As Long) As Boolean

        Dim SQL As String
        Dim Result As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer

        LastCode = 0

        SQL = "SELECT MAX(Code) AS CCode"
        SQL = SQL & " FROM " & GGlobal.MOrder.GetTableName(WorkTable)
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)

        Result = ExecuteQueryWithResult(SQL, rs, Nbr)

        If Result Then
            If Nbr = 1 And Not IsDBNull(rs.rdoColumns("CCode").Value) Then
                LastCode = Mid(Trim(rs.rdoColumns("CCode").Value), 3)
            End If
            rs.Close()
        End If

        Return Result

    End Function

    ''' <summary>
    ''' This works like the order version over the four payment tables and logs each maximum to
    ''' log\dallabex.log under GPath.
    ''' </summary>
    Public Function FindLastPaymentOrderCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Long) As Boolean
        ' The log file is opened on first use and shared through the log field with the
        ' single-table overload and the Long FindMaxCode.
        If log Is Nothing Then

            log = New GBasic.GLogFile
            log.Init(GBasicGBGlobal_definst.GB.GPath & "\log\dallabex.log")

        End If

        Dim Result As Boolean
        Dim LastCodeA As Long = 0
        Dim LastCodeC As Long = 0
        Dim LastCodeP As Long = 0
        Dim LastCodeE As Long = 0

        Result = FindLastPaymentOrderCodeInDB(CashDeskCode, GDeclaration.EPaymentOrderWorkTable.EPOWTArchive, LastCodeA)
        log.Log(GGlobal.MPaymentOrder.GetTableName(GDeclaration.EPaymentOrderWorkTable.EPOWTArchive) & " dernier num : " & LastCodeA.ToString, True, True)

        Result = FindLastPaymentOrderCodeInDB(CashDeskCode, GDeclaration.EPaymentOrderWorkTable.EPOWTCancel, LastCodeC)
        log.Log(GGlobal.MPaymentOrder.GetTableName(GDeclaration.EPaymentOrderWorkTable.EPOWTCancel) & " dernier num : " & LastCodeC.ToString, True, True)

        Result = FindLastPaymentOrderCodeInDB(CashDeskCode, GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent, LastCodeP)
        log.Log(GGlobal.MPaymentOrder.GetTableName(GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent) & " dernier num : " & LastCodeP.ToString, True, True)

        ' The fourth payment table is the encash table, where the order version uses the edit
        ' table. Result again reflects only this last query.
        Result = FindLastPaymentOrderCodeInDB(CashDeskCode, GDeclaration.EPaymentOrderWorkTable.EPOWTEncash, LastCodeE)
        log.Log(GGlobal.MPaymentOrder.GetTableName(GDeclaration.EPaymentOrderWorkTable.EPOWTEncash) & " dernier num : " & LastCodeE.ToString, True, True)


        '----------------------------------------------------------------
        'On recherche le max des 4
        '----------------------------------------------------------------
        LastCode = FindMaxCode(LastCodeA, LastCodeC, LastCodeP, LastCodeE)
        'On renvoi le Resultat
        FindLastPaymentOrderCodeInDB = Result

    End Function

    Public Function FindLastPaymentOrderCodeInDB( _
            ByVal CashDeskCode As GBasic.GBString, _
            ByVal WorkTable As GDeclaration.EPaymentOrderWorkTable, _
            ByRef LastCode As Long) As Boolean

        Dim SQL As String
        Dim Result As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        ' Logs the SQL and its outcome, then either the raw maximum or the row count with a note
        ' when MAX is NULL.
        If log Is Nothing Then
            log = New GBasic.GLogFile
            log.Init(GBasicGBGlobal_definst.GB.GPath & "\log\dallabex.log")
        End If
        LastCode = 0

        SQL = "SELECT MAX(Code) AS CCode"
        SQL = SQL & " FROM " & GGlobal.MPaymentOrder.GetTableName(WorkTable)
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)

        Result = ExecuteQueryWithResult(SQL, rs, Nbr)
        log.Log(SQL & "  ==> resultat : " & Result.ToString, True, True)
        If Result Then
            If Nbr = 1 And Not IsDBNull(rs.rdoColumns("CCode").Value) Then
                log.Log("CCode = " & Trim(rs.rdoColumns("CCode").Value), True, True)
                LastCode = Mid(Trim(rs.rdoColumns("CCode").Value), 3)
            Else
                log.Log("nombre d'enregistrements = " & Nbr.ToString, True, True)
                If IsDBNull(rs.rdoColumns("CCode").Value) Then
                    log.Log("resultat null", True, True)
                End If
            End If
            rs.Close()
        End If

        FindLastPaymentOrderCodeInDB = Result

    End Function

    Public Function FindLastFamilyCodeInDB(ByVal CashDeskCode As GBasic.GBString, ByRef LastCode As Integer) As Boolean

        Dim SQL As String
        Dim Result As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer

        ' Same parsing as the client version, applied to Family, with an explicit CLng on the
        ' trimmed counter.
        LastCode = 0

        SQL = "SELECT MAX(Code) AS CCode"
        SQL = SQL & " FROM Family"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)

        Result = ExecuteQueryWithResult(SQL, rs, Nbr)

        If Result Then
            If Nbr = 1 And Not IsDBNull(rs.rdoColumns("CCode").Value) Then
                LastCode = CLng(Mid(Trim(rs.rdoColumns("CCode").Value), 3))
            End If
            rs.Close()
        End If

        Return Result

    End Function


    Private Function FindLastCode() As Boolean
        ' Recovers this till's code counters at start-up. It finds the till from the CashDesk row
        ' whose Lockkey equals GB.LockKey. For families, clients, orders and payment orders it
        ' takes the counter after the two-character prefix of the highest matching code, and then
        ' raises the last three to the Parameter value in the ini when that is larger. The fields
        ' are written directly, so nothing is written back to the ini.
        Dim SQL As String
        Dim Result As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim LockKeyString As New GBasic.GBString

        ' If the lock key cannot be read or no CashDesk row matches, CashDeskCode keeps its
        ' previous value (empty at first) and the queries below still run with it.
        Result = GBasicGBGlobal_definst.GB.LockKey(LockKeyString)
        If Result Then
            SQL = "SELECT Code FROM CashDesk WHERE Lockkey" & LockKeyString.VBtoSQLEgal()
            ' The CashDesk lookup goes through GD's connection; the code queries below go through
            ' this object's connection.
            Result = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, rs, Nbr)
        End If
        If Result And Nbr > 0 Then
            CashDeskCode.Value = Trim(rs.rdoColumns("Code").Value)
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        '----------------------------------------------------------------
        'Recupere le dernier code famille de la cash desk
        '----------------------------------------------------------------
        SQL = "SELECT MAX(Code) AS FCode FROM Family"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
        Result = ExecuteQueryWithResult(SQL, rs, Nbr)
        If Result And Nbr > 0 Then
            If Not IsDBNull(rs.rdoColumns("FCode").Value) Then
                ' The family counter comes from the database only; unlike the other three
                ' counters, there is no ini comparison.
                _LastFamilyCode = Mid(rs.rdoColumns("FCode").Value, 3)
            End If
        End If
        If rs IsNot Nothing Then
            rs.Close()
        End If

        '----------------------------------------------------------------
        'Recupere le dernier code client de la cash desk
        '----------------------------------------------------------------
        Dim ACode As Double = 0.0
        Dim BCode As Double = 0.0
        Dim CCode As Double = 0.0
        Dim DCode As Double = 0.0
        SQL = "SELECT MAX(Code) AS CCode FROM Client"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
        Result = ExecuteQueryWithResult(SQL, rs, Nbr)
        If Result And Nbr > 0 Then
            If Not IsDBNull(rs.rdoColumns("CCode").Value) Then
                ACode = Mid(rs.rdoColumns("CCode").Value, 3)
            End If
        End If
        ' ReadLong reuses Nbr as its output, so Nbr now holds the stored counter instead of a row
        ' count. Example: a database maximum of 'AB0000120' gives 120 and the ini holds 150, so
        ' _LastClientCode becomes 150.
        Result = Config.ReadLong("parameter", "LastClientCode", 0, Nbr)
        BCode = Nbr
        _LastClientCode = IIf((ACode >= BCode), ACode, BCode)
        If rs IsNot Nothing Then
            rs.Close()
        End If

        '----------------------------------------------------------------
        'Recupere le dernier code commande de la cash desk
        '----------------------------------------------------------------
        ACode = 0.0
        BCode = 0.0
        CCode = 0.0
        DCode = 0.0

        ' Order counter: the same prefix parse over CurrentOrder, EditOrder, CancelOrder and
        ' ArchiveOrder, reduced with FindMaxCode, then compared with LastOrderCode from the ini.
        SQL = "SELECT MAX(Code) AS OCode FROM CurrentOrder"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
        Result = ExecuteQueryWithResult(SQL, rs, Nbr)

        If Result And Nbr > 0 Then
            If Not IsDBNull(rs.rdoColumns("OCode").Value) Then
                ACode = Mid(rs.rdoColumns("OCode").Value, 3)
            End If
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        SQL = "SELECT MAX(Code) AS OCode FROM EditOrder"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
        Result = ExecuteQueryWithResult(SQL, rs, Nbr)

        If Result And Nbr > 0 Then
            If Not IsDBNull(rs.rdoColumns("OCode").Value) Then
                BCode = Mid(rs.rdoColumns("OCode").Value, 3)
            End If
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        SQL = "SELECT MAX(Code) AS OCode FROM CancelOrder"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)

        Result = ExecuteQueryWithResult(SQL, rs, Nbr)

        If Result And Nbr > 0 Then
            If Not IsDBNull(rs.rdoColumns("OCode").Value) Then
                CCode = Mid(rs.rdoColumns("OCode").Value, 3)
            End If
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        SQL = "SELECT MAX(Code) AS OCode FROM ArchiveOrder"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)

        Result = ExecuteQueryWithResult(SQL, rs, Nbr)

        If Result And Nbr > 0 Then
            If Not IsDBNull(rs.rdoColumns("OCode").Value) Then
                DCode = Mid(rs.rdoColumns("OCode").Value, 3)
            End If
        End If

        ' Example: maxima of 40, 55, 12 and 0 give 55. An ini value of 50 leaves 55, and an ini
        ' value of 60 replaces it.
        _LastOrderCode = FindMaxCode(ACode, BCode, CCode, DCode)

        Result = Config.ReadLong("parameter", "LastOrderCode", 0, Nbr)
        ACode = Nbr

        _LastOrderCode = IIf((ACode >= _LastOrderCode), ACode, _LastOrderCode)
        If rs IsNot Nothing Then
            rs.Close()
        End If

        '----------------------------------------------------------------
        'Recupere le dernier code commande de paiement de la cash desk
        '----------------------------------------------------------------
        ACode = 0.0
        BCode = 0.0
        CCode = 0.0
        DCode = 0.0

        ' Payment counter: the same procedure over the current, encash, cancel and archive payment
        ' tables, compared with LastPayOrderCode from the ini.
        SQL = "SELECT MAX(Code) AS PCode FROM CurrentPaymentOrder"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
        Result = ExecuteQueryWithResult(SQL, rs, Nbr)

        If Result And Nbr > 0 Then
            If Not IsDBNull(rs.rdoColumns("PCode").Value) Then
                ACode = Mid(rs.rdoColumns("PCode").Value, 3)
            End If
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        SQL = "SELECT MAX(Code) AS PCode FROM EncashPaymentOrder"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)
        Result = ExecuteQueryWithResult(SQL, rs, Nbr)

        If Result And Nbr > 0 Then
            If Not IsDBNull(rs.rdoColumns("PCode").Value) Then
                BCode = Mid(rs.rdoColumns("PCode").Value, 3)
            End If
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        SQL = "SELECT MAX(Code) AS PCode FROM CancelPaymentOrder"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)

        Result = ExecuteQueryWithResult(SQL, rs, Nbr)

        If Result And Nbr > 0 Then
            If Not IsDBNull(rs.rdoColumns("PCode").Value) Then
                CCode = Mid(rs.rdoColumns("PCode").Value, 3)
            End If
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        SQL = "SELECT MAX(Code) AS PCode FROM ArchivePaymentOrder"
        SQL = SQL & " WHERE Code LIKE " & CashDeskCode.TranslateLikeCriteria(True)

        Result = ExecuteQueryWithResult(SQL, rs, Nbr)

        If Result And Nbr > 0 Then
            If Not IsDBNull(rs.rdoColumns("PCode").Value) Then
                DCode = Mid(rs.rdoColumns("PCode").Value, 3)
            End If
        End If

        _LastPayOrderCode = FindMaxCode(ACode, BCode, CCode, DCode)

        Result = Config.ReadLong("parameter", "LastPayOrderCode", 0, Nbr)
        ACode = Nbr

        _LastPayOrderCode = IIf((ACode >= _LastPayOrderCode), ACode, _LastPayOrderCode)

        ' Result here is the outcome of the last ReadLong. An error is recorded in GError only
        ' when that read failed and a till code is known, and this Result is what FindLastCode
        ' returns.
        If Not CashDeskCode.Value = "" Then
            If Not Result Then Call GGlobal.GGCI.Error.Init(MMessage, EGGCDomain.EGGCGDallaBex, 0, GBasic.GDeclaration.EErrorLevel.ELError, "GDallaBex", "FindLastCode", "", "", 0, "")
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        FindLastCode = Result
    End Function
    '------------------------------------------------------------------------------
    '   Private FindMaxCode (MaxCode1)
    '   
    '------------------------------------------------------------------------------
    Private Function FindMaxCode(ByRef MaxCode1 As Double, ByRef MaxCode2 As Double, ByRef MaxCode3 As Double, ByRef MaxCode4 As Double) As Double
        ' Returns the largest of four values by testing each one against the other three. When
        ' values tie, a later argument also passes the test, but the value is the same. Example:
        ' 5, 9, 9 and 2 pass at the second and third arguments and give 9.
        Dim MaxCode As Double
        MaxCode = 0
        'Recherche du max
        If MaxCode1 >= MaxCode2 And MaxCode1 >= MaxCode3 And MaxCode1 >= MaxCode4 Then
            MaxCode = MaxCode1
        End If
        If MaxCode2 >= MaxCode1 And MaxCode2 >= MaxCode3 And MaxCode2 >= MaxCode4 Then
            MaxCode = MaxCode2
        End If
        If MaxCode3 >= MaxCode1 And MaxCode3 >= MaxCode2 And MaxCode3 >= MaxCode4 Then
            MaxCode = MaxCode3
        End If
        If MaxCode4 >= MaxCode1 And MaxCode4 >= MaxCode2 And MaxCode4 >= MaxCode3 Then
            MaxCode = MaxCode4
        End If
        FindMaxCode = MaxCode

    End Function

    ''' <summary>
    ''' Log file shared by the payment-code searches and the Long FindMaxCode. It is opened on first
    ''' use at GPath\log\dallabex.log.
    ''' </summary>
    Private log As GBasic.GLogFile = Nothing

    ''' <summary>
    ''' Same selection as the Double overload, for the Long counters of the Find*CodeInDB methods.
    ''' It also logs the four inputs and the chosen maximum.
    ''' </summary>
    Private Function FindMaxCode(ByVal MaxCode1 As Long, ByVal MaxCode2 As Long, ByVal MaxCode3 As Long, ByVal MaxCode4 As Long) As Long

        If log Is Nothing Then

            log = New GBasic.GLogFile
            log.Init(GBasicGBGlobal_definst.GB.GPath & "\log\dallabex.log")

        End If
        Dim MaxCode As Long
        log.Log("code1 = " & MaxCode1.ToString & _
                ", code2 = " & MaxCode2.ToString & _
                ", code3 = " & MaxCode3.ToString & _
                " et code4 = " & MaxCode4.ToString, True, True)
        'Recherche du max
        If MaxCode1 >= MaxCode2 And MaxCode1 >= MaxCode3 And MaxCode1 >= MaxCode4 Then
            MaxCode = MaxCode1
        End If
        If MaxCode2 >= MaxCode1 And MaxCode2 >= MaxCode3 And MaxCode2 >= MaxCode4 Then
            MaxCode = MaxCode2
        End If
        If MaxCode3 >= MaxCode1 And MaxCode3 >= MaxCode2 And MaxCode3 >= MaxCode4 Then
            MaxCode = MaxCode3
        End If
        If MaxCode4 >= MaxCode1 And MaxCode4 >= MaxCode2 And MaxCode4 >= MaxCode3 Then
            MaxCode = MaxCode4
        End If

        log.Log("le plus grand est : " & MaxCode, True, True)
        FindMaxCode = MaxCode

    End Function

    '------------------------------------------------------------------------------
    '   Public Function separeVal (val1 , val2)
    '   Effectue la separation de deux valeurs en les stockant dans Val1 et Val2
    '------------------------------------------------------------------------------
    '
    Public Sub separeVal(ByRef Val_Renamed As String, ByRef val1 As String, ByRef val2 As String)
        ' Splits at the first comma; for example, 'AB,CD,EF' gives val1 'AB' and val2 'CD,EF'.
        ' Without a comma, neither output is changed.
        Dim iPosVal As Integer
        iPosVal = InStr(Val_Renamed, ",")
        'Test pour savoir si le séparateur est là
        If iPosVal > 0 Then
            'extractione de la chaine avant le separateur
            val1 = Mid(Val_Renamed, 1, iPosVal - 1)
            'Extraction de la sous chaine apres le separateur
            val2 = Mid(Val_Renamed, iPosVal + 1, Len(Val_Renamed))
        End If
    End Sub

    '------------------------------------------------------------------------------
    'Initialisation de la classe 
    '------------------------------------------------------------------------------
    Private Sub Class_Initialize_Renamed()
        'Instanciation des variables
        Config = New GBasic.GConfig
        ' Every new instance replaces the message object and all managers held in GGlobal, so
        ' those globals belong to the last instance created. MMessage here is the same object as
        ' GGlobal.MMessage, and Config stays a default instance until InitBase binds it to the ini
        ' file.
        GGlobal.MMessage = New GBasic.GMMessage
        MMessage = GGlobal.MMessage


        'Instanciation de MClient
        GGlobal.MClient = New GMClient
        GGlobal.MSaleClient = New GMSaleClient
        GGlobal.MPaymentClient = New GMPaymentClient

        'Instancie les variables
        UserCode = New GBasic.GBString
        CashDeskCode = New GBasic.GBString
        CompanyCode = New GBasic.GBString
        CDMCode = New GBasic.GBString

        CConfig = New GCConfig

        ' The current-record fields start as Nothing; callers assign them.
        Client = Nothing
        Order = Nothing
        Family = Nothing
        PayOrder = Nothing

        GGlobal.MOrder = New GMOrder
        GGlobal.MPaymentOrder = New GMPaymentOrder
        GGlobal.MSOOrder = New GMSOOrder
        GGlobal.MSMIOrder = New GMSMIOrder
        GGlobal.MFamily = New GMFamily
        GGlobal.MRefCriteria = New GMRefCriteria
        GGlobal.MLimit = New GMLimit
        GGlobal.MLimitCriteria = New GMLimitCriteria

    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

#Region "IcicaronnetDfaitpasdeseaux"
#Region " copie Gd "

    ''' <summary>
    ''' Backed by the Friend _DSN field, which InitBase and GMCommuteDB rewrite. ConnectDB opens
    ''' whatever this returns at the moment it is called.
    ''' </summary>
    Public ReadOnly Property DSN() As String _
    Implements IServerManager.DSN, IDatabaseConfigurator.DSN
        Get
            DSN = _DSN
        End Get
    End Property

    ''' <summary>
    ''' Falls back to Access while no connection object exists, so SQL built before ConnectDB uses
    ''' the Access form.
    ''' </summary>
    ReadOnly Property BaseType() As GBasic.GDeclaration.EDBDriverType _
    Implements IServerManager.BaseType, IDatabaseConfigurator.BaseType
        Get
            If Not MDB Is Nothing Then
                BaseType = MDB.BaseType
            Else
                BaseType = GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess
            End If
        End Get
    End Property

    ''' <summary>
    ''' Without a connection object, the query is returned unchanged.
    ''' </summary>
    Public Function MakeQueryUnicode(ByVal query As String) As String Implements IDatabaseConfigurator.MakeQueryUnicode
        If Not MDB Is Nothing Then
            MakeQueryUnicode = MDB.MakeQueryUnicode(query)
        Else
            MakeQueryUnicode = query
        End If
    End Function

#End Region

#Region " copie erGd "

    ''' <summary>
    ''' The live connection. GMCommuteDB replaces it with the local connection around selected
    ''' manager calls, so any code run in between uses that connection.
    ''' </summary>
    Private MDB As GMDB
    ''' <summary>
    ''' Server photo folder. It is set by InitBase (from the ini, the site profile or the local
    ''' folder) or through PhotoPath, and SetGClientPhotoPath copies it into _GClientPhotoPath when
    ''' not running local.
    ''' </summary>
    Private _normalPhotoPath As String
    Friend _DSN As String

    ''' <summary>
    ''' Creates a new read-write GMDB on the current DSN and sets the connected flag from the
    ''' outcome, raising ServerStatusChanged when the flag changes. Reconnect and GMCommuteDB call
    ''' DisconnectDB before it.
    ''' </summary>
    Public Function ConnectDB() As Boolean Implements IDatabaseConfigurator.ConnectDB
        MDB = New GMDB
        ConnectDB = MDB.Init(DSN, GBasic.GDeclaration.EDBJob.EDBJobRW, True, False)
        _isConnectedWithEvt = ConnectDB
    End Function

    ''' <summary>
    ''' Disposes the connection when there is one, and always clears the connected flag.
    ''' </summary>
    Public Sub DisconnectDB() Implements IDatabaseConfigurator.DisconnectDB
        If Not MDB Is Nothing Then
            MDB.Dispose()
            MDB = Nothing
        End If
        _isConnectedWithEvt = False
    End Sub

    Public Event ServerStatusChanged() Implements IServerManager.ServerStatusChanged
    Public ReadOnly Property IsConnected() As Boolean Implements IServerManager.IsConnected
        Get
            Return _isConnectedWithEvt
        End Get
    End Property


#Region "implémente events via friend et public"
    ''' <summary>
    ''' Every write to the connection flag goes through this setter, which raises
    ''' ServerStatusChanged only on a real change. For example, False followed by False raises
    ''' nothing, and True followed by False raises once.
    ''' </summary>
    Private Property _isConnectedWithEvt() As Boolean

        Get
            Return __isConnected
        End Get

        Set(ByVal value As Boolean)

            Dim shouldSendEvent As Boolean = (value <> __isConnected)
            __isConnected = value
            If shouldSendEvent Then
                RaiseEvent ServerStatusChanged()
            End If
        End Set


    End Property
#End Region


    ''' <summary>
    ''' Raw flag behind _isConnectedWithEvt. Writing it directly would skip the event.
    ''' </summary>
    Dim __isConnected As Boolean = False

    Private Shared _serverName As String = String.Empty

    Public ReadOnly Property Name() As String Implements IServerManager.Name, IDatabaseConfigurator.Name
        Get
            Return _serverName

        End Get
    End Property
    Public Function Reconnect() As Boolean Implements IServerManager.Reconnect
        DisconnectDB()
        Return ConnectDB()
    End Function


    ''' <summary>
    ''' Returns False without testing when this object has no connection. The test itself runs on
    ''' GGlobal.GGCI.MDB. With UpdateStatus, the result also becomes the connected flag, which may
    ''' raise ServerStatusChanged.
    ''' </summary>
    Public Function TestConnection(ByVal UpdateStatus As Boolean) As Boolean Implements IServerManager.TestConnection
        TestConnection = False

        If Not MDB Is Nothing Then
            TestConnection = GGlobal.GGCI.MDB.TestConnection()
        End If
        If UpdateStatus Then
            _isConnectedWithEvt = TestConnection
        End If

    End Function

    ''' <summary>
    ''' Always read-write, matching the mode ConnectDB opens with.
    ''' </summary>
    ReadOnly Property JobType() As GBasic.GDeclaration.EDBJob Implements IServerManager.JobType, IDatabaseConfigurator.JobType
        Get
            JobType = GBasic.GDeclaration.EDBJob.EDBJobRW
        End Get
    End Property

    ''' <summary>
    ''' Makes sure InitBase has run, then returns the registered DSN named by DSN. It returns
    ''' Nothing if InitBase fails.
    ''' </summary>
    Public Function GetDSN(ByVal CompanyCode As String) As GBasic.GDsn Implements IServerManager.GetDSN, IDatabaseConfigurator.GetDSN

        If Not InitBase() Then
            GetDSN = Nothing
            Exit Function
        End If

        Return GBasic.GDsn.GetDSN(DSN)
    End Function
    ReadOnly Property DataTransfertScriptName() As String Implements IDatabaseConfigurator.DataTransfertScriptName
        Get
            Return "CDallaBex.G7"
        End Get
    End Property

    ReadOnly Property ScriptName() As String Implements IDatabaseConfigurator.ScriptName

        Get
            Return "CDallaBex.JPA"
        End Get
    End Property

    ''' <summary>
    ''' Returns the fixed name from the private property, whatever company and season are given.
    ''' </summary>
    ReadOnly Property SQLServerDBName(ByVal CompanyCode As String, ByVal SeasonCode As String) As String Implements IDatabaseConfigurator.SQLServerDBName
        Get
            SQLServerDBName = Me.SQLServerDBName
        End Get
    End Property

    Private ReadOnly Property SQLServerDBName() As String
        Get
            SQLServerDBName = "DallaBex"
        End Get
    End Property

    ReadOnly Property HasPhotoPath() As Boolean Implements IDatabaseConfigurator.HasPhotoPath
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Setting it changes only the server photo folder; _GClientPhotoPath follows at the next
    ''' SetGClientPhotoPath call.
    ''' </summary>
    Property PhotoPath() As String Implements IDatabaseConfigurator.PhotoPath
        Get
            Return _normalPhotoPath
        End Get
        Set(ByVal value As String)
            _normalPhotoPath = value
        End Set
    End Property

    ''' <summary>
    ''' False while no connection object exists.
    ''' </summary>
    Function IsDataBaseUnicode() As Boolean Implements IDatabaseConfigurator.IsDataBaseUnicode
        IsDataBaseUnicode = Not MDB Is Nothing AndAlso MDB.IsSQLServerUnicode
    End Function

    ''' <summary>
    ''' These four lock calls forward to MDB without checking for Nothing, so they need an open
    ''' connection.
    ''' </summary>
    Public Function LockDatabase() As Boolean Implements IDatabaseConfigurator.LockDatabase
        Return MDB.LockDatabase
    End Function

    Public Function UnLockDatabase() As Boolean Implements IDatabaseConfigurator.UnLockDatabase
        Return MDB.UnLockDatabase
    End Function

    Public Function LockTable(ByRef table As String) As Boolean Implements IDatabaseConfigurator.LockTable
        Return MDB.LockTable(table)
    End Function

    Public Function UnLockTable(ByRef table As String) As Boolean Implements IDatabaseConfigurator.UnLockTable
        Return MDB.UnLockTable(table)
    End Function

    ''' <summary>
    ''' Access clears the Server entry of DallaBex.ini; the value returned is that of the last write.
    ''' </summary>
    Public Function WriteDriverTypeInConfig(ByRef BaseType As GBasic.GDeclaration.EDBDriverType, ByRef Server As String) As Boolean Implements IDatabaseConfigurator.WriteDriverTypeInConfig
        Select Case BaseType
            Case GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess
                WriteDriverTypeInConfig = Config.WriteString("Database", "DriverType", "ACCESS")
                WriteDriverTypeInConfig = Config.WriteString("Database", "Server", "")
            Case GBasic.GDeclaration.EDBDriverType.GDBOSQLServer
                WriteDriverTypeInConfig = Config.WriteString("Database", "DriverType", "SQL")
                WriteDriverTypeInConfig = Config.WriteString("Database", "Server", Server)
        End Select
    End Function
#End Region
#End Region

    '------------------------------------------------------------------------------
    'Pads
    '------------------------------------------------------------------------------
    Public Function UpdateClientsPadTable(ByVal companyCode As GBasic.GBString, _
            ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
            ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
            ByVal currentPageNumber As Integer, _
            ByRef table As DataTable, _
            ByRef filteredObjectsNumber As Integer, _
            ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
            ByVal isMilesAccountLimitation As Boolean) As Boolean
        ' The pad methods below forward filtered, sorted and paged table fills, totals and page
        ' lookups for clients, orders and families to their managers without changing any
        ' argument.
        Return GGlobal.MClient.UpdateObjectsPadTable(companyCode, filtersFromString, filtersFromInfoList, filtersFromTimePeriod, _
            sortDirections, currentPageNumber, table, filteredObjectsNumber, familyCodeAndCompany, isMilesAccountLimitation)
    End Function

    Public Function GetTotalClientsNumber(ByVal companyCode As GBasic.GBString, _
            ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
            ByVal isMilesAccountLimitation As Boolean) As Integer
        Return GGlobal.MClient.GetTotalObjectsNumber(companyCode, familyCodeAndCompany, isMilesAccountLimitation)
    End Function

    Public Function GetClientsPadPage(ByVal companyCode As GBasic.GBString, _
            ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
            ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
            ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
            ByVal isMilesAccountLimitation As Boolean, _
            ByVal id As String) As Integer
        Return GGlobal.MClient.GetObjectsPadPage(companyCode, filtersFromString, filtersFromInfoList, filtersFromTimePeriod, _
            sortDirections, familyCodeAndCompany, isMilesAccountLimitation, id)
    End Function

    Public Function UpdateOrdersPadTable(ByVal companyCode As GBasic.GBString, _
            ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
            ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
            ByVal currentPageNumber As Integer, _
            ByRef table As DataTable, _
            ByRef filteredObjectsNumber As Integer) As Boolean
        Return GGlobal.MOrder.UpdateOrdersPadTable(companyCode, filtersFromString, filtersFromInfoList, filtersFromTimePeriod, _
            sortDirections, currentPageNumber, table, filteredObjectsNumber)
    End Function

    Public Function GetTotalOrdersNumber(ByVal companyCode As GBasic.GBString) As Integer
        Return GGlobal.MOrder.GetTotalObjectsNumber(companyCode)
    End Function

    Public Function GetOrdersPadPage(ByVal companyCode As GBasic.GBString, _
            ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
            ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
            ByVal id As String) As Integer
        Return GGlobal.MOrder.GetObjectsPadPage(companyCode, filtersFromString, filtersFromInfoList, filtersFromTimePeriod, sortDirections, id)
    End Function

    Public Function UpdateOrdersTableForB2CCustomer(ByVal companyCode As GBasic.GBString, ByVal client As GClient, ByRef table As DataTable) As Boolean
        Return GGlobal.MOrder.UpdateOrdersTableForB2CCustomer(companyCode, client, table)
    End Function

    Public Function UpdateFamiliesPadTable(ByVal companyCode As GBasic.GBString, _
            ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
            ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
            ByVal currentPageNumber As Integer, _
            ByRef table As DataTable, _
            ByRef filteredObjectsNumber As Integer) As Boolean
        Return GGlobal.MFamily.UpdateObjectsPadTable(companyCode, filtersFromString, filtersFromInfoList, sortDirections, _
            currentPageNumber, table, filteredObjectsNumber)
    End Function

    Public Function GetTotalFamiliesNumber(ByVal companyCode As GBasic.GBString) As Integer
        Return GGlobal.MFamily.GetTotalObjectsNumber(companyCode)
    End Function

    Public Function GetFamiliesPadPage(ByVal companyCode As GBasic.GBString, _
            ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
            ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
            ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
            ByVal id As String) As Integer
        Return GGlobal.MFamily.GetObjectsPadPage(companyCode, filtersFromString, filtersFromInfoList, sortDirections, id)
    End Function

    ''' <summary>
    ''' Writes the field of GGlobal.GGCI rather than Me's, and bypasses the GClientPhotoPath setter,
    ''' so the ini is not touched. The local DSN uses GLocalPath\Photo\Client; otherwise this
    ''' instance's _normalPhotoPath is used.
    ''' </summary>
    Friend Sub SetGClientPhotoPath()
        If GGlobal.GGCI.IsLocalDB() Then
            GGlobal.GGCI._GClientPhotoPath = MCommuteDB.GClientPhotoPathLocal
        Else
            GGlobal.GGCI._GClientPhotoPath = _normalPhotoPath
        End If
    End Sub

    Private Function Test_tmpCodeLabel() As Boolean
        ' Treats a successful SELECT on tmpCodeLabel as proof that the table exists. Otherwise it
        ' creates the table with 5, 5 and 64 character columns and a (CompanyCode, Code) primary
        ' key, using nchar/nvarchar on a Unicode SQL Server and char/varchar elsewhere.
        Dim Result As Boolean
        Dim SQL As String
        Dim rs As GBasic.GMDBResultSet = Nothing

        Result = False
        Result = ExecuteQueryWithResultNoNbr("SELECT * FROM tmpCodeLabel", rs)
        If Result Then
            If rs IsNot Nothing Then rs.Close()
            Return True
        End If

        If BaseType = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer AndAlso MDB.IsSQLServerUnicode Then
            SQL = "CREATE TABLE tmpCodeLabel ( CompanyCode nchar(5) not null, Code nchar(5) not null, Label nvarchar(64) not null)"
        Else
            SQL = "CREATE TABLE tmpCodeLabel ( CompanyCode char(5) not null, Code char(5) not null, Label varchar(64) not null)"
        End If
        Result = ExecuteQuery(SQL)
        If Result Then
            SQL = "ALTER TABLE TmpCodeLabel ADD CONSTRAINT CodeLabel_PK PRIMARY KEY (CompanyCode,Code)"
            Result = ExecuteQuery(SQL)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' The orders of the external reference that were already produced (moved to the edited
    ''' orders); Nothing when there is none or the query fails.
    ''' </summary>
    Public Function GetProducedOrdersFromRef(ByVal CompanyCode As GBasic.GBString, ByVal ExternalRef As GBasic.GBString) As List(Of GOrder)
        Return GGlobal.MOrder.GetAllFromRef(GDeclaration.EOrderWorkTable.EOWTEdit, CompanyCode, ExternalRef)
    End Function

    '------------------------------------------------------------------------------
    'Compactage des commandes DTA annulées
    '------------------------------------------------------------------------------
    Public Function CompactOrderOfDTA(ByVal CompCode As GBasic.GBString) As Boolean
        ' For each external reference that has cancelled orders in the current table, merges that
        ' reference's current orders. A False from MergeOrders does not stop the loop, and the
        ' method returns True; an empty or Nothing list returns True at once.
        Dim ExternalRefs As List(Of GBasic.GBString) = GGlobal.MOrder.FindExternalRefOfCancelledOrderFromDTA(GDeclaration.EOrderWorkTable.EOWTCurrent, CompCode)
        Dim ExternalRef As GBasic.GBString
        Dim Orders As List(Of GOrder)

        If ExternalRefs Is Nothing OrElse ExternalRefs.Count = 0 Then
            Return True
        End If

        For Each ExternalRef In ExternalRefs
            Orders = GGlobal.MOrder.GetAllFromRef(GDeclaration.EOrderWorkTable.EOWTCurrent, CompCode, ExternalRef)
            MergeOrders(Orders)
        Next

        Return True
    End Function

    Private Function MergeOrders(ByVal orders As List(Of GOrder)) As Boolean
        If orders Is Nothing OrElse orders.Count = 0 Then
            Return True
        End If

        ' Splits one reference's orders into the original, whose total is positive, and
        ' corrections, whose zero or negative totals add up in NegativeTotal. If several orders
        ' are positive, the last one is taken. With no positive order, the method returns False
        ' and nothing moves.
        Dim NegativeTotal As Double
        Dim OrigOrder As GOrder = Nothing
        NegativeTotal = 0
        Dim OrigSOOrders As List(Of GSOOrder)

        For Each CurOrder As GOrder In orders
            If CurOrder.TotalAmount.Value > 0 Then
                OrigOrder = CurOrder
            Else
                NegativeTotal += CurOrder.TotalAmount.Value
            End If
        Next

        If OrigOrder Is Nothing Then
            Return False
        End If

        OrigSOOrders = GGlobal.MSOOrder.GetAllSOOrderFromOrder(OrigOrder)

        ' Full cancellation. All orders of the reference move to the cancel table when the
        ' corrections exactly offset the original (for example 30 against -10 and -20), or when
        ' the original has no lines.
        If OrigOrder Is Nothing OrElse Math.Abs(NegativeTotal) = OrigOrder.TotalAmount.Value _
                OrElse OrigSOOrders Is Nothing OrElse OrigSOOrders.Count = 0 Then
            'Annulation de toutes les commandes
            For Each CurOrder As GOrder In orders
                CurOrder.Transfer(GDeclaration.EOrderWorkTable.EOWTCancel, False)
            Next
            Return True
        End If

        ' Otherwise each correction's lines are applied to the original's lines, and the
        ' correction moves to the cancel table. The first correction that cannot be applied stops
        ' the merge with False, and corrections already moved stay moved.
        For Each CurOrder As GOrder In orders
            If CurOrder.Code.Value <> OrigOrder.Code.Value Then
                Dim CorrSOOrders As List(Of GSOOrder) = GGlobal.MSOOrder.GetAllSOOrderFromOrder(CurOrder)
                If MergeSoOrders(OrigSOOrders, CorrSOOrders) Then
                    CurOrder.Transfer(GDeclaration.EOrderWorkTable.EOWTCancel, False)
                Else
                    Return False
                End If
            End If
        Next

        ' Writes the adjusted lines and the new total of the original order.
        Return UpdateOrigOrder(OrigOrder, OrigSOOrders)
    End Function

    ''' <summary>
    ''' Applies correction lines one by one to the in-memory original lines. It stops at the first
    ''' line that finds no match or would push a quantity below zero.
    ''' </summary>
    Private Function MergeSoOrders(ByRef origSoOrds As List(Of GSOOrder), ByVal soOrds As List(Of GSOOrder)) As Boolean
        If soOrds Is Nothing OrElse soOrds.Count = 0 Then
            Return True
        End If

        For Each correc As GSOOrder In soOrds
            If Not ChangeOriginalSoOrder(correc, origSoOrds) Then
                Return False
            End If
        Next

        Return True
    End Function

    Private Function ChangeOriginalSoOrder(ByVal correc As GSOOrder, ByRef origSoOrds As List(Of GSOOrder)) As Boolean
        ' The first original line with the same client, ticket, minimum unit and price group
        ' receives the correction's quantity. For example, 5 with -2 gives 3, while -6 on 5 fails.
        ' Only that first matching line is tried.
        For Each OrigSOOrder As GSOOrder In origSoOrds
            If OrigSOOrder.Client_Code.Value = correc.Client_Code.Value _
                    AndAlso OrigSOOrder.TicketCode.Value = correc.TicketCode.Value _
                    AndAlso OrigSOOrder.TicketMinUnit = correc.TicketMinUnit _
                    AndAlso OrigSOOrder.PriceGroupCode.Value = correc.PriceGroupCode.Value Then
                If OrigSOOrder.Quantity >= Math.Abs(correc.Quantity) Then
                    OrigSOOrder.Quantity += correc.Quantity
                    Return True
                End If
                Return False
            End If
        Next

        Return False
    End Function

    Private Function UpdateOrigOrder(ByVal ord As GOrder, ByVal soOrd As List(Of GSOOrder)) As Boolean
        Dim Total As Double = 0
        Dim Result As Boolean
        Dim Line As GSOOrder

        ' Lines left with a positive quantity get Amount = Quantity × TicketPrice and are updated;
        ' lines at zero or below are deleted. For example, quantities 3 and 0 at price 10 leave
        ' one line of 30 and a total of 30. A total of 0 moves the order to the cancel table
        ' instead of updating it.
        For Each Line In soOrd
            If Line.Quantity > 0 Then
                Line.Amount.Value = Line.Quantity * Line.TicketPrice.Value
                Line.Update(False)
                Total += Line.Amount.Value
            Else
                Line.Delete(False)
            End If
        Next

        If Total > 0 Then
            ord.TotalAmount.Value = Total
            Result = ord.Update(False)
        Else
            Result = ord.Transfer(GDeclaration.EOrderWorkTable.EOWTCancel, False)
        End If

        Return Result
    End Function

    '------------------------------------------------------------------------------
    'Bascule entre la base standard et la base locale
    '------------------------------------------------------------------------------
    Private Class GMCommuteDB
        ''' <summary>
        ''' Switches the process between the server DSN and the local Access DSN and brings offline
        ''' data back. It acts only through GGlobal.GGCI, whose _DSN, MDB and photo path it
        ''' rewrites. These fields hold the form, the two connections and the company for the
        ''' duration of one TransfertDataFromLocal call.
        ''' </summary>
        Private frmMain As Object
        Private localMDB As GBasic.GMDB
        Private stdMDB As GBasic.GMDB
        Private CompanyCode As GBasic.GBString

        Public Sub New()
        End Sub

        Public ReadOnly Property GClientPhotoPathLocal() As String
            Get
                ' GLocalPath\Photo\Client. It is the photo folder while the local DSN is active
                ' and the source of the photos copied back to the server.
                Return GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "Photo\Client")
            End Get
        End Property

        Public Function CommuteToLocal(ByVal CompanyCode As GBasic.GBString, ByRef frmMain As Object) As Boolean
            ' No data is copied in this direction. The method rewrites the ini, reconnects on the
            ' local DSN and switches the photo folder.
            Dim Result As Boolean = True

            If Result Then
                ' The server DSN is saved first under LocalDataBase/DallaBex, which is where
                ' CommuteFromLocal reads it back. Only then is Database/DallaBex pointed at the
                ' local DSN, so the next start also opens the local base.
                Result = GGlobal.GGCI.Config.WriteString("LocalDataBase", "DallaBex", GGlobal.GGCI.DSN)
            End If
            If Result Then
                Result = GGlobal.GGCI.Config.WriteString("Database", "DallaBex", GGlobal.GGCI.LocalDSN)
                ' _DSN switches in the same step as the ini write, whatever that write returned.
                GGlobal.GGCI._DSN = GGlobal.GGCI.LocalDSN
            End If
            If Result Then
                GGlobal.GGCI.DisconnectDB()
                ' The reconnect result is the method's result. After a failure the process is on
                ' the local DSN without a connection.
                Result = GGlobal.GGCI.ConnectDB()
                GGlobal.GGCI.SetGClientPhotoPath()
            End If

            Return Result
        End Function

        Public Function CommuteFromLocal(ByRef CompanyCode As GBasic.GBString, ByRef frmMain As Object) As Boolean
            Dim DriverType As GBasic.GDeclaration.EDBDriverType
            Dim FileObject As GBasic.GBasicFile
            Dim d As GBasic.GDsn
            Dim Ok As Boolean, Result As Boolean
            ' Steps in order: read back the server DSN, reconnect to it, copy the local data up in
            ' one transaction, point the ini back at the server, then rename the local file with a
            ' yyyymmddhhmmss suffix and rebuild it from the model. A failure at any step before
            ' the ini rewrite puts the process back on the local DSN.
            Dim StandardDSN As String = ""

            FileObject = New GBasic.GBasicFile
            d = New GBasic.GDsn
            Result = True

            If Result Then
                ' This reads back the server DSN that CommuteToLocal saved. The LocalDatabase
                ' section also holds DallaBexLocal, the local DSN read by InitBase.
                Result = GGlobal.GGCI.Config.ReadString("LocalDatabase", "DallaBex", "DallaBex", StandardDSN, False)
            End If

            If Result Then
                GGlobal.GGCI._DSN = StandardDSN
                GGlobal.GGCI.DisconnectDB()
                GGlobal.GGCI.SetGClientPhotoPath()
                If Result Then
                    ' Checks that the server DSN is still registered before connecting to it.
                    Result = d.Find(StandardDSN, DriverType)
                End If
                If Result Then
                    Result = GGlobal.GGCI.ConnectDB()
                End If
            End If

            If Result Then
                Result = TransfertDataFromLocal(CompanyCode, frmMain)
            End If

            If Result Then
                Ok = GGlobal.GGCI.Config.WriteString("Database", "DallaBex", StandardDSN)
                GGlobal.GGCI._DSN = StandardDSN
            End If

            If Result Then
                FileObject.Path = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\DallaBex.MDB"
                ' The rename and rebuild results go to Ok and do not change Result, so the return
                ' counts as successful even if the local file was not reset.
                Ok = FileObject.Rename("DallaBex " & VB6.Format(Now, "yyyymmddhhmmss") & ".BAK")
                Ok = MakeLocalDB()
            End If

            ' Fallback: reconnect on the local DSN and restore the local photo folder. The
            ' reconnect result is not part of the return value.
            If Not Result Then
                GGlobal.GGCI._DSN = GGlobal.GGCI.LocalDSN
                GGlobal.GGCI.DisconnectDB()
                Ok = GGlobal.GGCI.ConnectDB()
                GGlobal.GGCI.SetGClientPhotoPath()
            End If

            Return Result
        End Function

        Public Function MakeLocalDB() As Boolean
            Dim FileObject As New GBasic.GBasicFile
            Dim EmptyCompanyCode As GBasic.GBString
            Dim Found As Boolean, Result As Boolean
            Dim NewMDB As New GBasic.GMDB
            EmptyCompanyCode = New GBasic.GBString
            Dim MoreInfoAutorised As New GMoreInfoAutorised
            Dim SavedMDB As GBasic.GMDB
            Dim Ok As Boolean

            ' The local file is always rebuilt from ModelDB\DallaBex.MDB under G7Path. Then the
            ' config for the empty company code and the MoreInfoAutorised rows are copied into it.
            FileObject.Path = GBasicGBGlobal_definst.GB.G7Path & "\ModelDB\DallaBex.MDB"
            Result = FileObject.Copy(GBasicGBGlobal_definst.GB.GLocalPath & "\LocalDB\DallaBex.MDB", True)
            ' The current connection is saved, and GGlobal.GGCI.MDB is pointed at the new local
            ' connection only around the writes. CConfig.Update and MoreInfoAutorised.AddNew
            ' therefore go to the local file, while FindFirstMoreInfoAutorised runs with the saved
            ' connection.
            SavedMDB = GGlobal.GGCI.MDB

            If Result Then
                Result = NewMDB.Init(GGlobal.GGCI.LocalDSN)
            End If

            If Result Then
                GGlobal.GGCI.MDB = NewMDB
                Result = GGlobal.GGCI.CConfig.Update(EmptyCompanyCode)
                GGlobal.GGCI.MDB = SavedMDB
            End If

            If Result Then
                ' FindFirst runs with the saved connection restored; AddNew and FindNext inside
                ' the loop run with the local connection set.
                Found = GGlobal.MSaleClient.FindFirstMoreInfoAutorised(EmptyCompanyCode, MoreInfoAutorised)
                GGlobal.GGCI.MDB = NewMDB
                While Found
                    ' Individual AddNew failures go to Ok and neither stop the copy nor change
                    ' Result.
                    Ok = MoreInfoAutorised.AddNew(True)
                    Found = GGlobal.MSaleClient.FindNextMoreInfoAutorised(MoreInfoAutorised)
                End While
                GGlobal.GGCI.MDB = SavedMDB
            End If

            ' NewMDB is disposed on every path, after MDB has been restored.
            NewMDB.Dispose()
            Return Result
        End Function

        Private Function TransfertDataFromLocal(ByRef pCompanyCode As GBasic.GBString, ByRef pfrmMain As Object) As Boolean
            ' Copies CompanyCode's local records into the server inside one server transaction, in
            ' a fixed order. Clients (with photos), badge history, families and members come
            ' first, then payment orders, orders, sale-order lines and SMI order lines for each of
            ' the four work tables. The first failure skips the rest, and EndTransaction receives
            ' False.
            localMDB = New GBasic.GMDB
            frmMain = pfrmMain
            stdMDB = GGlobal.GGCI.MDB
            CompanyCode = pCompanyCode

            ' The transaction is opened directly on the server GMDB, not through the wrappers,
            ' even when the local connection failed to open. In that case nothing is copied and
            ' EndTransaction receives False.
            Dim Result As Boolean = localMDB.Init(GGlobal.GGCI.LocalDSN)
            stdMDB.BeginTransaction()

            If Result Then
                Result = TransfertClientFromLocal()
            End If
            If Result Then
                Result = TransfertBadgeHistoFromLocal()
            End If
            If Result Then
                Result = TransfertFamilyFromLocal()
            End If
            If Result Then
                Result = TransfertMemberFromLocal()
            End If

            If Result Then
                Result = TransfertPaymentOrderFromLocal(GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent)
            End If
            If Result Then
                Result = TransfertPaymentOrderFromLocal(GDeclaration.EPaymentOrderWorkTable.EPOWTEncash)
            End If
            If Result Then
                Result = TransfertPaymentOrderFromLocal(GDeclaration.EPaymentOrderWorkTable.EPOWTCancel)
            End If
            If Result Then
                Result = TransfertPaymentOrderFromLocal(GDeclaration.EPaymentOrderWorkTable.EPOWTArchive)
            End If

            If Result Then
                Result = TransfertOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCurrent)
            End If
            If Result Then
                Result = TransfertOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTEdit)
            End If
            If Result Then
                Result = TransfertOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCancel)
            End If
            If Result Then
                Result = TransfertOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTArchive)
            End If

            If Result Then
                Result = TransfertSOOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCurrent)
            End If
            If Result Then
                Result = TransfertSOOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTEdit)
            End If
            If Result Then
                Result = TransfertSOOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCancel)
            End If
            If Result Then
                Result = TransfertSOOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTArchive)
            End If

            If Result Then
                Result = TransfertSMIOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCurrent)
            End If
            If Result Then
                Result = TransfertSMIOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTEdit)
            End If
            If Result Then
                Result = TransfertSMIOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTCancel)
            End If
            If Result Then
                Result = TransfertSMIOrderFromLocal(GDeclaration.EOrderWorkTable.EOWTArchive)
            End If

            ' Cleanup runs on every path: the status text is cleared, the form and company are
            ' released, and the local connection is disposed.
            stdMDB.EndTransaction(Result)
            DisplayStatus(frmMain, "")
            frmMain = Nothing
            localMDB.Dispose()
            localMDB = Nothing
            CompanyCode = Nothing

            Return Result
        End Function

        Private Function TransfertClientFromLocal() As Boolean
            Dim FileObject As GBasic.GBasicFile
            Dim Client As New GClient
            FileObject = New GBasic.GBasicFile
            Dim Found As Boolean
            Dim Result As Boolean = True

            ' Pattern of every Transfert method: MDB points at the local connection only for the
            ' FindFirst call. The server connection is then restored, and the loop runs AddNew and
            ' FindNext with it set.
            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MClient.FindFirstClient(CompanyCode, Client)
            GGlobal.GGCI.MDB = stdMDB

            While Found
                DisplayStatus(frmMain, "Client : " & Client.Code.Value)
                ' The insert runs inside the transaction that TransfertDataFromLocal opened. A
                ' failure ends this loop, and Result False stops the remaining transfers.
                Result = Client.AddNew(False)
                If Not Result Then
                    Exit While
                End If
                FileObject.Path = GClientPhotoPathLocal & "\" & Client.Code.Value & ".jpg"
                ' When the client has a local photo, it is copied over any file of the same name
                ' in _GClientPhotoPath, which CommuteFromLocal has already pointed at the server
                ' folder. Found briefly holds the copy result but is replaced by FindNextClient.
                If Dir(FileObject.Path, FileAttribute.Normal) <> "" Then
                    Found = FileObject.Copy(GGlobal.GGCI._GClientPhotoPath & "\" & Client.Code.Value & ".jpg", True)
                End If
                Found = GGlobal.MClient.FindNextClient(Client)
            End While

            Return Result
        End Function

        Private Function TransfertFamilyFromLocal() As Boolean
            Dim Family As New GFamily
            Dim Found As Boolean
            Dim Result As Boolean = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MFamily.FindFirstFamily(CompanyCode, Family)
            GGlobal.GGCI.MDB = stdMDB

            While Found
                DisplayStatus(frmMain, "Family : " & Family.Code.Value)
                Result = Family.AddNew(False)
                If Not Result Then
                    Exit While
                End If
                Found = GGlobal.MFamily.FindNextFamily(Family)
            End While

            Return Result
        End Function

        Private Function TransfertMemberFromLocal() As Boolean
            Dim FamilyCode As GBasic.GBString
            Dim Found As Boolean, Result As Boolean
            Dim Member As New GMember
            FamilyCode = New GBasic.GBString
            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MFamily.FindFirstMember(CompanyCode, FamilyCode, Member)
            GGlobal.GGCI.MDB = stdMDB

            While Found
                DisplayStatus(frmMain, "Member : " & Member.Family_Code.Value)
                Result = Member.AddNew(False)
                If Not Result Then
                    Exit While
                End If
                Found = GGlobal.MFamily.FindNextMember(Member)
            End While

            Return Result
        End Function

        Private Function TransfertBadgeHistoFromLocal() As Boolean
            Dim BadgeHisto As GBadgeHisto
            Dim Found As Boolean, Result As Boolean
            Dim ClientCode As New GBasic.GBString
            BadgeHisto = New GBadgeHisto
            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MClient.FindFirstBadgeHisto(CompanyCode, ClientCode, BadgeHisto)
            GGlobal.GGCI.MDB = stdMDB

            While Found
                DisplayStatus(frmMain, "BadgeHisto : " & BadgeHisto.InternalRef.Value)
                Result = BadgeHisto.AddNew(False)
                If Not Result Then
                    Exit While
                End If
                Found = GGlobal.MClient.FindNextBadgeHisto(BadgeHisto)
            End While

            Return Result
        End Function

        Private Function TransfertPaymentOrderFromLocal(ByRef WorkTable As GDeclaration.EPaymentOrderWorkTable) As Boolean
            Dim Found As Boolean, Result As Boolean
            Dim PaymentOrder As New GPaymentOrder
            Result = True

            GGlobal.GGCI.MDB = localMDB
            ' Called once per payment work table; each call reads only that table's local rows and
            ' inserts them into the same server table.
            Found = GGlobal.MPaymentOrder.FindFirstPaymentOrder(CompanyCode, WorkTable, PaymentOrder)
            GGlobal.GGCI.MDB = stdMDB

            While Found
                DisplayStatus(frmMain, "PaymentOrder : " & PaymentOrder.Code.Value)
                Result = PaymentOrder.AddNew(False)
                If Not Result Then
                    Exit While
                End If
                Found = GGlobal.MPaymentOrder.FindNextPaymentOrder(PaymentOrder)
            End While

            Return Result
        End Function

        Private Function TransfertOrderFromLocal(ByRef WorkTable As GDeclaration.EOrderWorkTable) As Boolean
            Dim Found As Boolean, Result As Boolean
            Dim Order As New GOrder
            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MOrder.FindFirstOrder(CompanyCode, WorkTable, Order)
            GGlobal.GGCI.MDB = stdMDB

            While Found
                DisplayStatus(frmMain, "Order : " & Order.Code.Value)
                Result = Order.AddNew(False)
                If Not Result Then
                    Exit While
                End If
                Found = GGlobal.MOrder.FindNextOrder(Order)
            End While

            Return Result
        End Function

        Private Function TransfertSOOrderFromLocal(ByRef WorkTable As GDeclaration.EOrderWorkTable) As Boolean
            Dim Found As Boolean, Result As Boolean
            Dim SOOrder As New GSOOrder
            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MSOOrder.FindFirstSOOrder(CompanyCode, WorkTable, SOOrder)
            GGlobal.GGCI.MDB = stdMDB

            While Found
                DisplayStatus(frmMain, "SOOrder : " & CStr(SOOrder.InternalRef))
                Result = SOOrder.AddNew(False)
                If Not Result Then
                    Exit While
                End If
                Found = GGlobal.MSOOrder.FindNextSOOrder(SOOrder)
            End While

            Return Result
        End Function

        Private Function TransfertSMIOrderFromLocal(ByRef WorkTable As GDeclaration.EOrderWorkTable) As Boolean
            Dim Found As Boolean, Result As Boolean
            Dim SMIOrder As New GSMIOrder
            Result = True

            GGlobal.GGCI.MDB = localMDB
            Found = GGlobal.MSMIOrder.FindFirstSMIOrder(CompanyCode, WorkTable, SMIOrder)
            GGlobal.GGCI.MDB = stdMDB

            While Found
                DisplayStatus(frmMain, "SMIOrder : " & CStr(SMIOrder.InternalRef))
                Result = SMIOrder.AddNew(False)
                If Not Result Then
                    Exit While
                End If
                Found = GGlobal.MSMIOrder.FindNextSMIOrder(SMIOrder)
            End While

            Return Result
        End Function

        Private Sub DisplayStatus(ByVal frmMain As Object, ByVal Status As String)
            ' frmMain is late-bound under Option Strict Off. On Error Resume Next means a Nothing
            ' form, or one without DisplayStatus, is skipped silently.
            On Error Resume Next
            frmMain.DisplayStatus(Status)
            On Error GoTo 0
        End Sub
    End Class

End Class
