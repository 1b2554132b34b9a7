''' <summary>
''' Holds the settings of one batch (company, code, label, paths, default date choices, trace level,
''' encoding, culture and shell command) and passes each save, delete, run and find action to the
''' shared GGlobal.MBatch handler, giving it this object. Export lookups go to GGlobal.MExport as a
''' cursor: FindFirstExport starts the walk and FindNextExport continues it. NeedDates is built on
''' that cursor. The constructor sets the default date choices, a null LastEndDate and AppendFile
''' False before any caller reads them. The Code and Label setters assign into the object already
''' held, while the other GBasic setters replace the held object.
''' </summary>
Public Class GBatch
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    Private mvarBatchPath As New GBasic.GBString
    Private mvarAppendFile As New GBasic.GBBoolean
    Private mvarAllowAutomatic As New GBasic.GBBoolean
    ''' <summary>
    ''' Stored as a Byte although the property is typed ETraceLevel, so each get and set converts
    ''' between the enum and the byte.
    ''' </summary>
    Private mvarTraceLevel As Byte
    Private mvarArchivePath As New GBasic.GBString
    Private mvarLastEndDate As New GBasic.GBDate

    Private mvarBatchPathLine As New GBasic.GBString
    ''' <summary>
    ''' The start and end date choices are also stored as Bytes behind EDefaultRunningDate
    ''' properties, and are seeded with 1 and 2 by the constructor.
    ''' </summary>
    Private mvarDefaultStartDate As Byte
    Private mvarDefaultEndDate As Byte
    Private mvarDefaultStartDateOffset As Integer
    Private mvarDefaultEndDateOffset As Integer
    Private mvarShellCmd As New GBasic.GBString


    Private mvarCultureName As New GBasic.GBString
    ''' <summary>
    ''' Batches that never set an encoding get ANSI.
    ''' </summary>
    Private mvarEncodingMode As GDeclaration.EEncodingMode = GDeclaration.EEncodingMode.ANSI

    ''' <summary>
    ''' The offsets are plain integers with no range check, and they start at 0.
    ''' </summary>
    Public Property DefaultStartDateOffset() As Integer
        Get
            DefaultStartDateOffset = mvarDefaultStartDateOffset
        End Get
        Set(ByVal Value As Integer)
            mvarDefaultStartDateOffset = Value
        End Set
    End Property
    Public Property DefaultEndDateOffset() As Integer
        Get
            DefaultEndDateOffset = mvarDefaultEndDateOffset
        End Get
        Set(ByVal Value As Integer)
            mvarDefaultEndDateOffset = Value
        End Set
    End Property

    Public Property DefaultStartDate() As GDeclaration.EDefaultRunningDate
        Get
            DefaultStartDate = mvarDefaultStartDate
        End Get
        Set(ByVal Value As GDeclaration.EDefaultRunningDate)
            mvarDefaultStartDate = Value
        End Set
    End Property
    Public Property DefaultEndDate() As GDeclaration.EDefaultRunningDate
        Get
            DefaultEndDate = mvarDefaultEndDate
        End Get
        Set(ByVal Value As GDeclaration.EDefaultRunningDate)
            mvarDefaultEndDate = Value
        End Set
    End Property

    Public Property BatchPathLine() As GBasic.GBString
        Get
            BatchPathLine = mvarBatchPathLine
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarBatchPathLine = Value
        End Set
    End Property
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property
    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            ' Copies the incoming text into the existing mvarCode instead of storing Value, so the
            ' instance returned by the getter stays the one Trace reads; passing Nothing throws
            ' here.
            mvarCode.Value = Value.Value
        End Set
    End Property
    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel.Value = Value.Value
        End Set
    End Property
    Public Property BatchPath() As GBasic.GBString
        Get
            BatchPath = mvarBatchPath
        End Get
        Set(ByVal Value As GBasic.GBString)
            ' Unlike Code and Label, this setter swaps in the given object.
            mvarBatchPath = Value
        End Set
    End Property
    Public Property AppendFile() As GBasic.GBBoolean
        Get
            AppendFile = mvarAppendFile
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarAppendFile = Value
        End Set
    End Property
    Public Property AllowAutomatic() As GBasic.GBBoolean
        Get
            AllowAutomatic = mvarAllowAutomatic
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarAllowAutomatic = Value
        End Set
    End Property

    Public Property TraceLevel() As GDeclaration.ETraceLevel
        Get
            TraceLevel = mvarTraceLevel
        End Get
        Set(ByVal Value As GDeclaration.ETraceLevel)
            mvarTraceLevel = Value
        End Set
    End Property
    Public Property ArchivePath() As GBasic.GBString
        Get
            ArchivePath = mvarArchivePath
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarArchivePath = Value
        End Set
    End Property

    Public Property LastEndDate() As GBasic.GBDate
        Get
            LastEndDate = mvarLastEndDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarLastEndDate = Value
        End Set
    End Property

    Public Property ShellCmd() As GBasic.GBString
        Get
            ShellCmd = mvarShellCmd
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarShellCmd = Value
        End Set
    End Property

    Public Property EncodingMode() As GDeclaration.EEncodingMode
        Get
            EncodingMode = mvarEncodingMode
        End Get
        Set(ByVal Value As GDeclaration.EEncodingMode)
            mvarEncodingMode = Value
        End Set
    End Property
    Public Property CultureName() As GBasic.GBString
        Get
            CultureName = mvarCultureName
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCultureName = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs from New, so every batch starts with a null LastEndDate, start choice 1, end choice 2
    ''' and AppendFile False.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarLastEndDate.SetDateNull()
        mvarDefaultStartDate = 1
        mvarDefaultEndDate = 2
        mvarAppendFile.Value = False
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' The outcome of the run comes entirely from GGlobal.MBatch.Run, which receives this batch.
    ''' </summary>
    Public Function Run() As Boolean
        Return GGlobal.MBatch.Run(Me)
    End Function

    ''' <summary>
    ''' GCommit is passed ByRef to the handler, so the handler can change the caller's variable;
    ''' Update and Delete work the same way.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Return GGlobal.MBatch.AddNew(Me, GCommit)
    End Function
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Return GGlobal.MBatch.Update(Me, GCommit)
    End Function
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Return GGlobal.MBatch.Delete(Me, GCommit)
    End Function
    Public Sub Trace(ByRef s As String)
        ' The line is built as message 32 of group 0, a space, the batch code, " - " and s, and it
        ' is written at the ETLBatch trace level.
        GGlobal.TraceFile.TraceLine(GGlobal.MMessage.FindMessage(32, 0) & " " & mvarCode.Value & " - " & s, GDeclaration.ETraceLevel.ETLBatch)
    End Sub
    Public Function FindFirstExport(ByRef Export As GExport) As Boolean
        Return GGlobal.MExport.FindFirstExportFromBatch(Me, Export)
    End Function
    ''' <summary>
    ''' Takes no batch, so it depends on the position left by an earlier FindFirstExport and must
    ''' not be called before it.
    ''' </summary>
    Public Function FindNextExport(ByRef Export As GExport) As Boolean
        Return GGlobal.MExport.FindNextExportFromBatch(Export)
    End Function
    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
        Return GGlobal.MBatch.Find(CompanyCode, Code, Me)
    End Function
    Public Sub Show()
        Dim Form As New frmBatch
        Form.Batch = Me
        Form.ShowDialog()
    End Sub
    ''' <summary>
    ''' Moves the main form to Top -500000 so it is off screen, then restores the saved Top. The
    ''' restore only happens after the modal dialog closes, because ShowDialog blocks until then.
    ''' </summary>
    Public Sub Show(ByVal frmMain As System.Windows.Forms.Form)
        Dim T As Integer
        T = frmMain.Top
        frmMain.Top = -500000
        Me.Show()
        frmMain.Top = T
    End Sub
    ''' <summary>
    ''' Returns True at the first export whose NeedDates is True. If none does, the loop ends when
    ''' the cursor runs out and the function returns the default False. For example, with three
    ''' exports where the second needs dates, it checks two exports and never reads the third.
    ''' </summary>
    Public Function NeedDates() As Boolean
        Dim Export As New GExport
        Dim [Continue] As Boolean
        [Continue] = FindFirstExport(Export)
        While [Continue]
            [Continue] = Export.NeedDates
            If [Continue] Then
                ' The walk stops early here, so the open export results are closed before
                ' returning. The path that ends the walk normally does not call this.
                GGlobal.MExport.CloseAllResults()
                Return True
            End If
            [Continue] = FindNextExport(Export)
        End While
    End Function

End Class
