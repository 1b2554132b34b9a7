' Starts and stops the service. Start creates the shared log writer and initializes the GBasic and
' GDta layers from their web services. It then loads the per-company configs into GDataProxy,
' gives every partner of each config an anonymous contact, and starts each IApplication with those
' configs, one database connection and the log writer. The connection opened for startup is
' disposed however Start returns. IsInitialized becomes True only when Start reaches its end, and
' GSession reads it to choose between the config cache and the database.
Imports GBasic, GDta, GDta.GDTAPersist

Public Class GApplication
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Set on the first Start call; together with _isInitialized it marks a Start that runs again
    ''' after an earlier one did not finish.
    ''' </summary>
    Private Shared _isAlreadyStarted As Boolean = False
    Private Shared _isInitialized As Boolean = False

    Public Shared Sub Start(applications As List(Of IApplication), settings As GSettings)
        ' GetInstance keeps the first instance, so settings passed to a later Start do not change
        ' the log writer.
        LogMaker = GLogMaker.GetInstance(settings)

        If _isAlreadyStarted And Not _isInitialized Then
            LogMaker.Trace(LogLevel.Warning, "Application_Start: Restart application")
        End If

        _isAlreadyStarted = True

        Dim success As Boolean = True

        If success Then
            success = GB.InitFromWebService()
            LogMaker.Trace(LogLevel.Info, "Application_Start: GBasic = " & success & IIf(success, "", " " & GB.Error.ToString))
        End If

        If success Then
            success = GGDta.InitFromWebService(settings.dsn)
            LogMaker.Trace(LogLevel.Info, "Application_Start: GDTA = " & success & IIf(success, "", " " & GB.Error.ToString))
            ' Initialization is followed by DisconnectDB; the steps below connect their own GMDB.
            GGDta.DisconnectDB()
        End If

        If success Then
            Dim mdb As GMDB = New GMDB()
            Try

            success = GGDta.ConnectDB(mdb)

            If Not success Then
                LogMaker.Trace(LogLevel.Error, "Application_Start: Init mdb failed")
                ' Exit Sub still runs the Finally block, so mdb is disposed and _isInitialized
                ' stays False.
                Exit Sub
            End If

            ' Check Config
            If Not GDataProxy.GetConfigs().Any() Then
                ' Init is skipped when configs are already cached, because a second Init would Add
                ' the same company codes again and the dictionary would throw.
                GDataProxy.Init(mdb)
            End If

            For Each config As Config In GDataProxy.GetConfigs()
                For Each partner As GPartner In GGDta.GetPartners(New GBString(config.CompanyCode), mdb)
                    ' A failed creation is audited for that partner, and startup goes on with the
                    ' next one.
                    If Not CreateAnonymousContact(partner, mdb) Then
                        Dim state As String = "Anonymous contact creation failed" &
                                              " (partner=" & partner.CompanyCode.Value & "-" & partner.Code.Value & ")"

                        LogMaker.AddNewSystemAuditLog(LogLevel.Error, "Application_Start: " & state, mdb)
                    End If
                Next
            Next

            If Not GDataProxy.GetConfigs().Any() Then
                LogMaker.AddNewSystemAuditLog(LogLevel.Warning, "Application_Start: No DTA config found", mdb)
            End If

            For Each app As IApplication In applications
                app.Start(GDataProxy.GetConfigs(), mdb, LogMaker)
            Next

            Dim archivedDirectoryCount As Integer = LogMaker.CleanFlowDirectories()

            If archivedDirectoryCount > 0 Then
                LogMaker.AddNewSystemAuditLog(LogLevel.Info, "Application_Start: " & GLogMaker.GetStateWithCount("Clean flow directories", archivedDirectoryCount), mdb)
            End If

            ' Reached only when every step above ran; from here on GSession relies on the
            ' GDataProxy cache.
            _isInitialized = True
            Finally
                mdb.Dispose()
            End Try
        End If
    End Sub

    Public Shared ReadOnly Property IsInitialized As Boolean
        Get
            Return _isInitialized
        End Get
    End Property

    ''' <summary>
    ''' Returns True without doing anything when the partner already has an anonymous contact.
    ''' Otherwise the new id is taken before the transaction opens, and the contact insert and the
    ''' partner update share one transaction whose outcome is the combined success flag.
    ''' </summary>
    Private Shared Function CreateAnonymousContact(partner As GPartner, mdb As GMDB) As Boolean
        Dim success As Boolean = True

        If partner.Anonymous_ContactID.Value = "" Then
            Dim newContactId As String = GSynchronizer.GetNewContactId(partner.CompanyCode, partner.CashDeskCode, mdb)

            mdb.BeginTransaction()

            Dim anonymous As New GB2CContact

            anonymous.CompanyCode.Value = partner.CompanyCode.Value
            anonymous.ContactID.Value = newContactId
            anonymous.LastName.Value = "Anonymous"

            success = anonymous.AddNew(mdb, False)

            If success Then
                partner.Anonymous_CompanyCode.Value = partner.CompanyCode.Value
                partner.Anonymous_ContactID.Value = newContactId

                success = partner.UpdateAnonymousContact(mdb, False)
            End If

            mdb.EndTransaction(success)
        End If

        Return success
    End Function

    ''' <summary>
    ''' Writes the Application_End audit entry through a connection opened only for it and then
    ''' disposed.
    ''' </summary>
    Public Shared Sub [End]()
        Dim mdb As New GMDB

        GGDta.ConnectDB(mdb)

        LogMaker.AddNewSystemAuditLog(LogLevel.Info, "Application_End", mdb)

        mdb.Dispose()
    End Sub
End Class

Module GGlobal
    Dim MyGBGlobal As New GBasic.GBGlobal

    ''' <summary>
    ''' Assigned by GApplication.Start; it is Nothing until Start has run.
    ''' </summary>
    Friend LogMaker As GLogMaker

    Friend GB As GGBasic = MyGBGlobal.GB
End Module
