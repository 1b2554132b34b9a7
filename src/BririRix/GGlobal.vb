' Holds the component's shared state and helpers: managers, database handles and output files live
' in module fields filled by the GBririRix constructor. GGEXPI gives access to the current
' instance's error object and company. The conversion helpers turn values into SQL literals and
' back, and map the CR+LF pair to a text marker and back. ErrMessage and the SD lookups read
' GGEXPI.Error, GGEXPI.Company and the message file, so they need the constructor and Init to have
' run.
Imports GBasic
Imports GBasic.GDeclaration
Imports BririRix.GDeclaration

''' <summary>
''' Shared state for the whole component. Most members are set by the GBririRix constructor, and the
''' helpers below need GGEXPI and the message file to be loaded.
''' </summary>
Module GGlobal
    Public InitOK As Boolean

    Public MMessage As GMMessage
    Public Config As GConfig
    Public MDB As GMDB
    Public WMDB As GMDB

    Public GGEXPI As GBririRix

    Public Automatic As Boolean

    Public MBatch As GMBatch
    Public MExport As GMExport
    Public MTableExp As GMTableExp
    Public MRefInfo As GMRefInfo
    Public MRefCriteria As GMRefCriteria
    Public MLine As GMLine
    Public MColExp As GMColExp
    Public MTranslation As GMTranslation
    Public MTranslationItem As GMTranslationItem
    ''' <summary>
    ''' Also created here, but the GBririRix constructor replaces these three with new instances.
    ''' </summary>
    Public MLimit As New GMLimit
    Public MLimitCriteria As New GMLimitCriteria
    Public MNumCounter As New GMNumCounter

    Public BatchFile As GFileExp
    Public TraceFile As GFileExp
    Public SummaryFile As GFileExp

    Public MMsg As New GMMsg

    Public Const SYS_ACC_COM As String = "SYS_ACC_COM"
    Public Const SYS_ACC_BED As String = "SYS_ACC_BED"

    Public Const DEFAULT_VALUE As String = "<DEFAULT>"

    Private Const CRLF As String = "<CRLF>"

    Public RefUnitList As GCollectionGBDouble

    ''' <summary>
    ''' A value that is only a pipe is written as the text Chr(124), a function call, instead of a
    ''' quoted literal. Anything else goes through VBtoSQL, including text that merely contains a
    ''' pipe.
    ''' </summary>
    Public Function VBToSQLWithPipe(ByRef s As GBString) As String
        If s.Value = "|" Then
            VBToSQLWithPipe = "Chr(124)"
        Else
            VBToSQLWithPipe = s.VBtoSQL()
        End If
    End Function

    ''' <summary>
    ''' DBNull becomes an empty string. Any other value is converted with CStr and keeps its leading
    ''' and trailing spaces.
    ''' </summary>
    Public Function SQLToVBWithoutTrim(ByVal SQLValue As Object) As String
        'Return a string read without trim
        If IsDBNull(SQLValue) Then
            SQLToVBWithoutTrim = ""
        Else
            SQLToVBWithoutTrim = CStr(SQLValue)
        End If
    End Function

    ''' <summary>
    ''' An empty string gives the SQL keyword NULL. Otherwise CDbl parses the text with the current
    ''' culture and throws on non-numeric input such as "abc".
    ''' </summary>
    Public Function DblVBToSQL(ByRef s As String) As String
        Dim V As New GBDouble
        If s = "" Then
            DblVBToSQL = "NULL"
        Else
            V.Value = CDbl(s)
            DblVBToSQL = V.VBtoSQL()
        End If
    End Function

    ''' <summary>
    ''' The marker is matched without regard to case, so "&lt;crlf&gt;" also becomes CR+LF; any
    ''' other text is returned unchanged.
    ''' </summary>
    Public Function VBToCrlf(ByRef s As String) As String
        VBToCrlf = CStr(IIf(UCase(s) = CRLF, Chr(13) & Chr(10), s))
    End Function

    ''' <summary>
    ''' Only a value that is exactly CR+LF becomes the marker. Text that holds CR+LF among other
    ''' characters is left as is, so this reverses VBToCrlf only for the lone separator.
    ''' </summary>
    Public Function CrlfToVB(ByRef s As String) As String
        CrlfToVB = CStr(IIf(s = Chr(13) & Chr(10), CRLF, s))
    End Function

    ''' <summary>
    ''' Builds one line from the current error. A warning or error heading is chosen by level,
    ''' followed by the message, then info, class, method, number and system, each added only when
    ''' set and labelled from message group 33. With only Method set, the result is heading:
    ''' message, label:method.
    ''' </summary>
    Public Function ErrMessage() As String
        Dim s As String
        If GGEXPI.Error.Level = EErrorLevel.EHSmallWarning Then
            s = GGlobal.MMessage.FindMessage(33, 11)
        Else
            s = GGlobal.MMessage.FindMessage(33, 10)
        End If
        s = s & ": " & GGEXPI.Error.message.Message
        If GGEXPI.Error.Info <> "" Then
            s = s & ", " & GGlobal.MMessage.FindMessage(33, 15) & ":" & GGEXPI.Error.Info
        End If
        If GGEXPI.Error.Class <> "" Then
            s = s & ", " & GGlobal.MMessage.FindMessage(33, 12) & ":" & GGEXPI.Error.Class
        End If
        If GGEXPI.Error.Method <> "" Then
            s = s & ", " & GGlobal.MMessage.FindMessage(33, 13) & ":" & GGEXPI.Error.Method
        End If
        If GGEXPI.Error.ErrNumber <> 0 Then
            s = s & ", N°:" & GGEXPI.Error.ErrNumber
        End If
        If GGEXPI.Error.System <> "" Then
            s = s & ", " & GGlobal.MMessage.FindMessage(33, 14) & ":" & GGEXPI.Error.System
        End If
        ErrMessage = s
    End Function

    ''' <summary>
    ''' Always returns True. Free-time tickets get their own worker, and every other export type
    ''' falls back to the standard one.
    ''' </summary>
    Public Function GetWorker(ByRef TypeExp As EExportType, ByRef worker As GWTInterface) As Boolean
        'Purpose : return the GWT class according to the export type
        GetWorker = True

        Select Case TypeExp
            Case EExportType.EEFreeTimeTickets
                worker = New GWTFreeTimeTickets
            Case Else
                worker = New GWTStandard
        End Select
    End Function
    ''' <summary>
    ''' The control-data key is the ticket code followed by the usage number, so "AB" and 3 give
    ''' "AB3". On a miss the output is left unchanged, a small warning is recorded on GGEXPI.Error
    ''' and False is returned.
    ''' </summary>
    Public Function GetSDCustomerType(ByRef TicketCode As String, ByRef Usage As Short, ByRef SDCustomerType As GBString) As Boolean
        Dim FoundGMBatch As Boolean
        Dim Ski370Ans As GSDControl.GFindControlDataSki370Answer
        Dim SDCode As GBString

        SDCode = New GBString
        Ski370Ans = Nothing
        SDCode.Value = TicketCode & Usage
        FoundGMBatch = UpgradeSupport.GSDControlGSDGlobal_definst.GGSDC.FindControlDataFromG7(GGEXPI.Company.Code, SDCode, Nothing, Nothing, Nothing, Nothing, Ski370Ans)
        If FoundGMBatch Then
            SDCustomerType.Value = CStr(Ski370Ans.ACSkiCustomerType.SDInternalRef)
        Else
            GGEXPI.Error.InitWithString(MMsg.GetGlobalErrMessage(ERunGlobalErrMsg.ERGEMSDCustomerTypeNotFound, True), EErrorLevel.EHSmallWarning, "GGlobal", "GetSDCustomerType", TicketCode & Usage, "", 0, "")
        End If
        GetSDCustomerType = FoundGMBatch
    End Function
    ''' <summary>
    ''' Same lookup and failure handling as GetSDCustomerType, but it takes the validity reference
    ''' from the answer.
    ''' </summary>
    Public Function GetSDValidity(ByRef TicketCode As String, ByRef Usage As Short, ByRef SDValidity As GBString) As Boolean
        Dim FoundGMBatch As Boolean
        Dim Ski370Ans As GSDControl.GFindControlDataSki370Answer
        Dim SDCode As GBString

        SDCode = New GBString
        Ski370Ans = Nothing
        SDCode.Value = TicketCode & Usage
        FoundGMBatch = UpgradeSupport.GSDControlGSDGlobal_definst.GGSDC.FindControlDataFromG7(GGEXPI.Company.Code, SDCode, Nothing, Nothing, Nothing, Nothing, Ski370Ans)
        If FoundGMBatch Then
            SDValidity.Value = CStr(Ski370Ans.ACSkiValidity.SDInternalRef)
        Else
            GGEXPI.Error.InitWithString(MMsg.GetGlobalErrMessage(ERunGlobalErrMsg.ERGEMSDValidityNotFound, True), EErrorLevel.EHSmallWarning, "GGlobal", "GetSDValidity", TicketCode & Usage, "", 0, "")
        End If
        GetSDValidity = FoundGMBatch
    End Function
End Module
