' Runs service start-up and shutdown for the hosted applications. Start creates the shared
' LogMaker, then initialises GBasic and GDta, running each step only if the previous one
' succeeded. It then opens one database connection to load company configs into GDataProxy, give
' each partner an anonymous contact, start every IApplication and prune old flow directories. End
' writes a closing audit entry over a new connection of its own. Two shared flags record whether
' Start has been called and whether it ran to the end.
Imports GBasic
Imports GDta

Public Class GApplication
    ''' <summary>
    ''' Set by every Start call, so a second Start after one that did not finish logs a restart
    ''' warning.
    ''' </summary>
    Private Shared _isAlreadyStarted As Boolean = false
    Private Shared _isInitialized As Boolean = false

    Public Shared Sub Start(applications As List(Of IApplication), settings As GSettings)

        ' LogMaker must exist before any Trace below; GetInstance keeps its first instance, so
        ' settings passed to a later Start do not change the log paths.
        LogMaker = GLogMaker.GetInstance(settings)
        If _isAlreadyStarted And Not _isInitialized Then
            LogMaker.Trace(GDeclaration.ELogType.warning, "Application_Start: Restart application")
        End If
        _isAlreadyStarted = True

        Dim ok As Boolean = True

        If ok Then
            ok = GB.InitFromWebService()
            LogMaker.Trace(GDeclaration.ELogType.info, "Application_Start: GBasic = " & ok & IIf(ok, "", " " & GB.Error.ToString()))
        End If

        If ok Then
            ok = GGDta.InitFromWebService(settings.dsn)
            LogMaker.Trace(GDeclaration.ELogType.info, "Application_Start: GDTA = " & ok & IIf(ok, "", " " & GB.Error.ToString()))
            GGDta.DisconnectDB()
        End If

        If ok Then
            Dim mdb As New GMDB()

            ok = GGDta.ConnectDB(mdb)

            If Not ok Then
                LogMaker.Trace(GDeclaration.ELogType.failure, "Application_Start: Init mdb failed")
                Exit Sub
            End If

            ' Configs must be cached here because the loops and the application start-up below
            ' read them back through GetConfigs.
            GDataProxy.Init(mdb)

            For Each config As GConfig In GDataProxy.GetConfigs()
                For Each partner As GPartner In GGDta.GetPartners(config.CompanyCode, mdb)
                    If Not CreateAnonymousContact(partner, mdb) Then
                        Dim msg As String = "Anonymous contact creation failed (partner=" & partner.CompanyCode.Value & "-" & partner.Code.Value & ")"
                        LogMaker.AddNewSystemAuditLog(GDeclaration.ELogType.failure, "Application_Start: " & msg, mdb)
                    End If
                Next
            Next

            If GDataProxy.GetConfigs().Count = 0 Then
                LogMaker.AddNewSystemAuditLog(GDeclaration.ELogType.warning, "Application_Start: No DTA config found", mdb)
            End If

            '#######################
            ' Start hosting objects
            For Each application As IApplication In applications
                ' Each application receives its own list of the configs, the shared connection and
                ' the logger.
                application.Start(GDataProxy.GetConfigs(), mdb, LogMaker)
            Next

            Dim deleted As Integer = LogMaker.CleanFlowDirectories()
            If deleted > 0 Then
                LogMaker.AddNewSystemAuditLog(GDeclaration.ELogType.info, "Application_Start: " & GLogMaker.GetStateWithCount("Clean flow directories", deleted), mdb)
            End If


            mdb.Dispose()

            ' Reached only when every init step and the connection succeeded; a failed anonymous
            ' contact is logged but does not stop this.
            _isInitialized = True
        End If
    End Sub

    Public Shared ReadOnly Property IsInitialized As Boolean
        Get
            Return _isInitialized
        End Get
    End Property

    ''' <summary>
    ''' Returns True without writing when the partner already has an anonymous contact ID. Otherwise
    ''' the contact row and the partner's link to it are written inside one transaction, which is
    ''' ended with the combined result; a failed insert skips the partner update.
    ''' </summary>
    Private Shared Function createAnonymousContact(partner As GPartner, mdb As GBasic.GMDB) As Boolean
        Dim success As Boolean = True

        If partner.Anonymous_ContactID.Value = "" Then
            Dim contactID As String = GSynchronizer.GetNewContactId(partner.CompanyCode, partner.CashDeskCode, mdb)

            mdb.BeginTransaction()

            Dim contact As New GB2CContact()

            With contact
                .CompanyCode.Value = partner.CompanyCode.Value
                .ContactID.Value = contactID
                .LastName.Value = "Anonymous"
            End With

            success = contact.AddNew(mdb, False)

            If success Then
                partner.Anonymous_CompanyCode.Value = partner.CompanyCode.Value
                partner.Anonymous_ContactID.Value = contactID

                success = partner.UpdateAnonymousContact(mdb, False)
            End If

            mdb.EndTransaction(success)
        End If

        createAnonymousContact = success
    End Function

    ''' <summary>
    ''' The connect result is not checked before the audit entry is written.
    ''' </summary>
    Public Shared Sub [End]()
        Dim mdb As New GMDB()

        Call GGDta.ConnectDB(mdb)

        LogMaker.AddNewSystemAuditLog(GDeclaration.ELogType.info, "Application_End", mdb)

        mdb.Dispose()
    End Sub

    Private Sub New()
    End Sub
End Class
