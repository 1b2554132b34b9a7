''' <summary>
''' Shows one error object to the user. On load, it fetches localized captions, appends the error's
''' message, class, method, number, system text and info to them, hides controls whose value is
''' empty or zero, and records the resulting collapsed size as the minimum. The details button
''' toggles a detail frame and resizes the form around it. ErrorObject must be set before the form
''' loads, since Load reads it directly.
''' </summary>
Friend Class frmError
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Message IDs passed to FindMessage in the error domain; ETitle is 0 and the rest count up in
    ''' order, so reordering members changes which text each control gets.
    ''' </summary>
    Private Enum ELabels
        ETitle = 0
        EcmdOk
        EShowDetails
        EHideDetails
        ElblClass
        ElblMethod
        EfraDetail
        EtxtInfo
        ElblErrNumber
        EcmdViewLog
    End Enum

    Public LogPath As String
    Public AllowDetails As Boolean
    Public ErrorObject As GBasic.GError
    Private detailVisible As Boolean
    Private showDetails As String
    Private hideDetails As String

    Private Sub cmdDetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDetail.Click
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink

        detailVisible = Not detailVisible

        Updatecontext()
        If detailVisible Then
            ' Expanded height adds the frame plus a 7-pixel margin to the collapsed height, e.g.
            ' 200 + 120 + 7 = 327; width snaps back to the collapsed width.
            Me.Height = Me.MinimumSize.Height + Me.fraDetail.Height + 7
            Me.Width = Me.MinimumSize.Width
        Else
            ' Collapsing restores the size captured at the end of Load.
            Me.Size = Me.MinimumSize

        End If

        ' Auto-sizing is switched off only in the expanded state; a collapsed form keeps
        ' GrowAndShrink on.
        If detailVisible Then
            Me.AutoSize = False
            Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowOnly
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub cmdViewLog_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdViewLog.Click
        ' Any error from launching the viewer is swallowed, so a failed launch shows nothing.
        On Error Resume Next
        Shell("Write.exe """ & LogPath & """", AppWinStyle.MaximizedFocus)
        On Error GoTo 0
    End Sub

    Private Sub frmError_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        detailVisible = False
        ' Details stay available only if the caller allowed them and both class and method are
        ' non-empty.
        AllowDetails = AllowDetails And (ErrorObject.Class <> "") And (ErrorObject.Method <> "")
        ' Must run before the appends below, which add values after the captions it loads.
        loadMessage()
        txtMessage.Text = ErrorObject.message.Message
        lblClass.Text = lblClass.Text & "  " & ErrorObject.Class
        lblMethod.Text = lblMethod.Text & "  " & ErrorObject.Method
        lblErrNumber.Text = lblErrNumber.Text & "  " & ErrorObject.ErrNumber
        If ErrorObject.System <> "" Then txtDescription.Text = ErrorObject.System
        txtInfo.Text = txtInfo.Text & "  " & ErrorObject.Info

        cmdViewLog.Visible = (LogPath <> "") And (GBasicGBGlobal_definst.GB.ExistFile(LogPath, False) <> "")
        cmdDetail.Visible = AllowDetails
        picAttention.Visible = (ErrorObject.Level = GBasic.GDeclaration.EErrorLevel.EHSmallWarning)
        picCritical.Visible = (ErrorObject.Level = GBasic.GDeclaration.EErrorLevel.Fatal)
        txtInfo.Visible = ErrorObject.Info <> ""
        lblErrNumber.Visible = ErrorObject.ErrNumber <> 0
        txtDescription.Visible = ErrorObject.System <> ""
        Updatecontext()
        ' Taken after Updatecontext, so the minimum is the collapsed layout that cmdDetail_Click
        ' resizes from.
        Me.MinimumSize = MyClass.Size
    End Sub

    Private Sub loadMessage()
        Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.ETitle)
        cmdOK.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EcmdOk)
        showDetails = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EShowDetails)
        hideDetails = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EHideDetails)
        lblClass.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.ElblClass)
        lblMethod.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.ElblMethod)
        fraDetail.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EfraDetail)
        txtInfo.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EtxtInfo)
        lblErrNumber.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.ElblErrNumber)
        cmdViewLog.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EcmdViewLog)
    End Sub

    Private Sub Updatecontext()
        fraDetail.Visible = detailVisible
        ' The caption names the action the next click performs.
        cmdDetail.Text = IIf(detailVisible, hideDetails, showDetails)
    End Sub

End Class
