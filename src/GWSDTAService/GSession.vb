' Represents one web-service call. Open binds a service, a database connection and a SessionProxy,
' and the authenticated overload resolves the partner contract, partner and company config that
' set ControlType. Later calls depend on that order, because traces, audit entries, transaction
' locks and flow files all read the service, pc, partner and mdb set by Open. Close disposes the
' connection and logs the session duration. Flow tracing writes payloads through GLogMaker into
' per-service, per-request folders, serializing to XML anything that is not a string;
' LockTransaction raises LockException, and PersistenceException turns a GError into a message.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text
Imports GBasic, GDta, GDta.GDeclaration
Imports GWSDTACommon
Imports System.IO

Public Class GSession
    Implements ISession

    Private _controlType As EControlType

    ''' <summary>
    ''' Each instance gets a value from GSynchronizer.NewSessionId, which serves as the correlation
    ''' id on every trace line.
    ''' </summary>
    Private _Id As String = GSynchronizer.NewSessionId().ToString

    Public pc As GPartnerContract
    Public partner As GPartner
    Public mdb As GMDB
    Public proxy As SessionProxy

    ''' <summary>
    ''' pc is normally still Nothing at this point, so the start line logs '?' for partner and
    ''' contract.
    ''' </summary>
    Public Sub Open(Service As EContractorService) Implements ISession.Open
        _service = Service
        _openDate = DateTime.Now

        GGlobal.LogMaker.Trace(LogLevel.Verbose, pc, Id, GetServiceName() & ": Session started")

        mdb = New GMDB
        ' A failed connection throws with mdb already assigned, so a later Close still disposes
        ' it.
        If Not GGDta.ConnectDB(mdb) Then
            Throw New Exception("Login error (init mdb failed)")
        End If

        proxy = New SessionProxy(Me)

        _controlType = EControlType.None
    End Sub

    ''' <summary>
    ''' The credentials must match a partner contract, whose partner must exist. The ContractorId
    ''' header must equal the partner's company code, and a config must exist for that company; each
    ''' failure throws a message starting with 'Login error'.
    ''' </summary>
    Public Sub Open(Service As EContractorService,
                    ahv As AuthenticationHeader) Implements ISession.Open

        Open(Service)

        pc = New GPartnerContract

        If Not pc.Find(New GBString(ahv.ClientId), New GBString(ahv.UserName), New GBString(ahv.Password), mdb) Then
            ' pc is cleared before throwing, so later traces print '?' rather than an unmatched
            ' contract.
            pc = Nothing
            Throw New Exception(String.Format("Login error (ClientId={0}; UserName={1})", ahv.ClientId, ahv.UserName))
        End If

        partner = New GPartner

        If Not partner.Find(pc.Partner_CompanyCode, pc.Partner_Code, mdb) Then
            Throw New Exception("Login error (partner not found)")
        End If

        If ahv.ContractorId <> pc.Partner_CompanyCode.Value Then
            Throw New Exception(String.Format("Login error (invalid contractorId {0})", ahv.ContractorId))
        End If

        Dim g As GDTAPersist.Config = GDataProxy.GetConfig(partner.CompanyCode.Value)

        ' Until Start has finished, the GDataProxy cache is not relied on and the config is read
        ' from the database.
        If Not GApplication.IsInitialized Then
            g = GDTAPersist.Config.Retrieve(partner.CompanyCode.Value, mdb)
        End If

        If g Is Nothing Then
            Throw New Exception("Login error (config not found)")
        End If

        _controlType = g.ACType
    End Sub

    ''' <summary>
    ''' A second Close finds mdb Nothing and returns without logging again.
    ''' </summary>
    Public Sub Close() Implements ISession.Close
        If mdb Is Nothing Then
            Exit Sub
        End If

        mdb.Dispose()
        mdb = Nothing

        Dim sessionDuration As TimeSpan = (DateTime.Now - _openDate)

        ' Invariant culture keeps the decimal point fixed; 1.5 seconds prints as 'duration=1.50s'.
        GGlobal.LogMaker.Trace(LogLevel.Verbose, pc, Id, GetServiceName() & String.Format(System.Globalization.CultureInfo.InvariantCulture, ": Session closed (duration={0:0.00}s)", sessionDuration.TotalSeconds))
    End Sub

    Public ReadOnly Property ControlType As EControlType Implements ISession.ControlType
        Get
            Return _controlType
        End Get
    End Property

    Public ReadOnly Property Id As String
        Get
            Return _Id
        End Get
    End Property

    ''' <summary>
    ''' Prefixes each message with the service name and a colon, and tags it with the session's
    ''' partner, contract and id.
    ''' </summary>
    Public Sub Trace(level As LogLevel, msg As String)
        If Not GGlobal.LogMaker.IsValidLevel(level) Then
            Exit Sub
        End If

        GGlobal.LogMaker.Trace(level, pc, Id, GetServiceName() & ": " & msg)
    End Sub

    Public ReadOnly Property IsFlowLog As Boolean
        Get
            Return GGlobal.LogMaker.IsFlowLog
        End Get
    End Property

    Public Sub TraceFromBookerFlow(requestId As String, o As Object)
        If Not Me.IsFlowLog Then
            Exit Sub
        End If

        TraceFromBookerFlow(requestId, String.Empty, o)
    End Sub

    ''' <summary>
    ''' The flow id becomes the file name prefix: a booker request id 'R12' gives 'FromBooker-R12',
    ''' and an empty one gives plain 'FromBooker'.
    ''' </summary>
    Public Sub TraceFromBookerFlow(requestId As String, bookerRequestId As String, o As Object)
        If Not Me.IsFlowLog Then
            Exit Sub
        End If

        Dim flowId As String = "FromBooker"

        If Not String.IsNullOrEmpty(bookerRequestId) Then
            flowId &= "-" & bookerRequestId
        End If

        TraceFlow(requestId, flowId, o)
    End Sub

    Public Sub TraceToBookerFlow(requestId As String, o As Object)
        If Not Me.IsFlowLog Then
            Exit Sub
        End If

        TraceToBookerFlow(requestId, String.Empty, o)
    End Sub

    Public Sub TraceToBookerFlow(requestId As String, bookerRequestId As String, o As Object)
        If Not Me.IsFlowLog Then
            Exit Sub
        End If

        Dim flowId As String = "ToBooker"

        If Not String.IsNullOrEmpty(bookerRequestId) Then
            flowId &= "-" & bookerRequestId
        End If

        TraceFlow(requestId, flowId, o)
    End Sub

    Public Sub TraceFromVendorFlow(requestId As String, o As Object)
        If Not Me.IsFlowLog Then
            Exit Sub
        End If

        TraceFlow(requestId, "FromVendor", o)
    End Sub

    Public Sub TraceToVendorFlow(requestId As String, o As Object)
        If Not Me.IsFlowLog Then
            Exit Sub
        End If

        TraceFlow(requestId, "ToVendor", o)
    End Sub

    ''' <summary>
    ''' Strings are written as they are and other objects are XML-serialized; Nothing or an object
    ''' that fails to serialize writes an empty line.
    ''' </summary>
    Private Sub TraceFlow(requestId As String, flowId As String, o As Object)
        If TypeOf o Is String Then
            TraceFlow(requestId, flowId, o.ToString())
        Else
            TraceFlow(requestId, flowId, Serialize(o))
        End If
    End Sub

    Private Sub TraceFlow(requestId As String, flowId As String, msg As String)
        ' The file name is the flow id, a GBDate timestamp and .xml; the folder is the partner
        ' request id under the service folder.
        Dim fileName As String = flowId & "-" & (New GBDate).DateTimeFormatStringDB() & ".xml"

        GGlobal.LogMaker.WriteFlow(GetServiceName(), GetPartnerRequestId(requestId), fileName, msg)
    End Sub

    Public Sub AddNewAuditLog(level As LogLevel, state As String) Implements ISession.AddNewAuditLog
        If Not GGlobal.LogMaker.IsValidLevel(level) Then
            Exit Sub
        End If

        Trace(level, state)
        GGlobal.LogMaker.AddNewAuditLog(level, state, _service, pc, mdb)
    End Sub

    Public Sub AddNewAuditLog(level As LogLevel, ex As Exception) Implements ISession.AddNewAuditLog
        If Not GGlobal.LogMaker.IsValidLevel(level) Then
            Exit Sub
        End If

        AddNewAuditLog(level, String.Empty, ex)
    End Sub

    ''' <summary>
    ''' The text log gets the full exception text including the stack trace, while the audit row
    ''' gets only the message. A state of 'Save' with message 'x' gives 'Save : x', and an empty
    ''' state gives just 'x'.
    ''' </summary>
    Public Sub AddNewAuditLog(level As LogLevel, state As String, ex As Exception) Implements ISession.AddNewAuditLog
        If Not GGlobal.LogMaker.IsValidLevel(level) Then
            Exit Sub
        End If

        If ex Is Nothing Then
            AddNewAuditLog(level, state)
        Else
            Trace(level, state & IIf(state = String.Empty, String.Empty, " : ") & ex.ToString)
            state = state & IIf(state = String.Empty, String.Empty, " : ") & ex.Message
            GGlobal.LogMaker.AddNewAuditLog(level, state, _service, pc, mdb)
        End If
    End Sub

    ''' <summary>
    ''' The lock key combines service, partner and request id, so the same request id from two
    ''' partners or two services locks separately. A key that is already held throws LockException,
    ''' and every successful lock needs a matching UnlockTransaction.
    ''' </summary>
    Public Sub LockTransaction(transactionId As String)
        If Not GSynchronizer.Lock(GetGlobalTransactionId(transactionId)) Then
            Throw New LockException(GLogMaker.GetStateWithId("Transaction already locked", transactionId))
        End If
    End Sub

    Public Sub UnlockTransaction(transactionId As String)
        GSynchronizer.Unlock(GetGlobalTransactionId(transactionId))
    End Sub

    Private Function GetGlobalTransactionId(requestId As String) As String
        Return GetServiceName() & "-" & GetPartnerRequestId(requestId)
    End Function

    ''' <summary>
    ''' Needs the authenticated Open, because partner is set only there.
    ''' </summary>
    Private Function GetPartnerRequestId(requestId As String) As String
        Return partner.CompanyCode.Value & "-" & partner.Code.Value & "-" & requestId
    End Function

    Private _service As EContractorService
    Private _openDate As DateTime

    Private Function GetServiceName() As String
        ' Drops the first character of the enum name; CleanFlowDirectories matches flow folders
        ' against the same trimmed names.
        Return [Enum].GetName(GetType(EContractorService), _service).Substring(1)
    End Function

    Private Function Serialize(obj As Object) As String
        If obj Is Nothing Then
            Return String.Empty
        End If

        Try
            Dim stream As New MemoryStream()
            Dim writer As New XmlTextWriter(stream, Encoding.UTF8)
            Dim serializer As New XmlSerializer(obj.GetType())

            serializer.Serialize(writer, obj)

            stream = CType(writer.BaseStream, MemoryStream)

            Dim result As String = (New UTF8Encoding).GetString(stream.ToArray())

            ' Drops a first character that Asc reports as 63, which is how it reports the byte
            ' order mark that Encoding.UTF8 writes before the XML.
            If Asc(Left(result, 1)) = 63 Then
                result = Mid(result, 2)
            End If

            Return result
        Catch ex As Exception
            ' Any serialization failure yields an empty string instead of an exception.
            Return String.Empty
        End Try
    End Function
End Class

Public Class LockException
    Inherits Exception

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

Public Class PersistenceException
    Inherits Exception

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub

    Public Sub New(err As GError)
        MyBase.New(GetErrorMessage(err))
    End Sub

    ''' <summary>
    ''' Builds 'Persistence failed' followed by the error message and the system text, each on its
    ''' own line and only when present; a Nothing error gives only the first line.
    ''' </summary>
    Private Shared Function GetErrorMessage(err As GError) As String
        Dim result As New System.Text.StringBuilder

        result.AppendLine("Persistence failed")

        If err?.Message IsNot Nothing AndAlso
           Not String.IsNullOrEmpty(err.Message.Message) Then
            result.AppendLine(err.Message.Message)
        End If

        If err IsNot Nothing AndAlso
           Not String.IsNullOrEmpty(err.System) Then
            result.AppendLine(err.System)
        End If

        Return result.ToString()
    End Function
End Class
