''' <summary>
''' Progress dialog that runs a GBatch once and then shows the outcome. Load sets RunBatch and fills
''' the texts from message group 26 using Batch.Code, so Batch must be set before the form loads.
''' The first Activated clears RunBatch, disables the form, calls Batch.Run, then shows the success
''' or failure text and image and enables cmdDisplay only on success. DisplayStatus and
''' WriteLine_Renamed are public so status and log lines can be shown during the run; both do
''' nothing when GGlobal.Automatic is set.
''' </summary>
Friend Class frmWorking

#Region "enumerator"
    Private Enum EImage
        EError = 0
        EInfo = 1
        EProgress = 2
    End Enum
    ''' <summary>
    ''' Each value is the index of this form's text within message group 26.
    ''' </summary>
    Private Enum EfrmWorking
        ETitle = 0
        EcmdOK = 1
        EcmdDisplay = 2
        EWorking = 3
        ESuccess = 4
        EFail = 5
    End Enum
#End Region

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmWorking
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmWorking
        Get
            ' Creates a new form whenever none exists or the old one was disposed, and the flag
            ' stays True only while that constructor runs.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmWorking()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmWorking)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

#Region "variables"
    Public Batch As GBatch
    Const PMESSAGE As Short = 1
    Const NBPANEL As Short = 1
    ''' <summary>
    ''' Prevents a second run, because Activated fires again whenever the window regains focus.
    ''' </summary>
    Dim RunBatch As Boolean
#End Region
#Region "form"
    Private Sub LoadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(26, EfrmWorking.ETitle) & " " & Batch.Code.Value
        cmdOK.Text = GGlobal.MMessage.FindMessage(26, EfrmWorking.EcmdOK)
        cmdDisplay.Text = GGlobal.MMessage.FindMessage(26, EfrmWorking.EcmdDisplay)
        lblTitle.Text = GGlobal.MMessage.FindMessage(26, EfrmWorking.EWorking) + "..."
    End Sub
    Private Sub frmWorking_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        Batch = Nothing
    End Sub

    Private Sub cmdDisplay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDisplay.Click
        Dim Path As New GBasic.GBString
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Path.Value = GGlobal.BatchFile.Path
        ' Cuts the path before its last backslash and keeps the last 14 characters of that
        ' directory part. The result is passed to GetArchiveTitle as the title of the archive.
        Path.Value = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(Path.Value, Path.LastPosition("\", CompareMethod.Binary) - 1), 14)
        GGlobal.BatchFile.Show(GGlobal.MBatch.GetArchiveTitle(Batch, Path.Value))
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub frmWorking_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Dim Success As Boolean
        ' RunBatch is cleared before Run because DisplayStatus and WriteLine_Renamed call
        ' DoEvents, and DoEvents could raise Activated again in the middle of the run.
        If RunBatch And Not GGlobal.Automatic Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            picWorking.Image = My.Resources.ImageClock
            txtFileExp.Clear()
            RunBatch = False
            ' Paints the clock image and the cleared log before the blocking run starts.
            Me.Refresh()
            Me.Enabled = False
            Success = Batch.Run()
            If Success Then
                lblTitle.Text = GGlobal.MMessage.FindMessage(26, EfrmWorking.ESuccess)
                picWorking.Image = My.Resources.ImageInfo
                cmdDisplay.Enabled = True
            Else
                lblTitle.Text = GGlobal.MMessage.FindMessage(26, EfrmWorking.EFail)
                picWorking.Image = My.Resources.ImageError
            End If
            Me.Enabled = True
            DisplayStatus("")
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        ' Enabled on every activation, including automatic mode and later activations that skip
        ' the run.
        cmdOK.Enabled = True
    End Sub
    Public Sub DisplayStatus(ByRef s As String)
        If Not GGlobal.Automatic Then
            MyToolStripStatusLabel.Text = s
            Me.Refresh()
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub
    Public Sub WriteLine_Renamed(ByRef s As String)
        If Not GGlobal.Automatic Then
            ' Appends s and a CRLF to the log box.
            txtFileExp.Text = txtFileExp.Text & s
            txtFileExp.Text = txtFileExp.Text & vbCrLf
            ' Putting the caret at the end of the text scrolls to the newest line.
            txtFileExp.SelectionStart = txtFileExp.TextLength
            System.Windows.Forms.Application.DoEvents()
            Me.Refresh()
        End If
    End Sub

    Private Sub frmWorking_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Icon = UpgradeSupport.GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.BririRix)
        ' Arms the single run that the first Activated event performs.
        RunBatch = True
        LoadMessage()
    End Sub
#End Region

End Class
