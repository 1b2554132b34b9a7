''' <summary>
''' Modal dialog that collects a login and password into a GPassword object, and optionally a new
''' password typed twice. ShowMe stores the options and opens the dialog. Load resets the object's
''' Password, canceled and Changed fields, fills captions from the message table and lays out the
''' frames. The Change button reveals the new-password frame and sets Changed. OK writes Login,
''' Password and Newpassword back only when both new entries match after trimming.
''' </summary>
Friend Class frmPassword
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Message keys passed with a domain to FindMessage for each caption and message.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		EcmdCancel = 1
		EcmdOk = 2
		ElblPassword = 3
		EcmdChange = 4
		ElblNew1 = 5
		ElblNew2 = 6
		EmsgInvalidPasswordTitle = 7
		EmsgInvalidPassword = 8
		ElblLogin = 9
	End Enum
	
	Private Pass As GPassword
	Private ShowLogin As Boolean
	Private AllowChange As Boolean
	Private CustomTitle As String
	
	''' <summary>
	''' Fields must be set before ShowDialog because Load, Activated and ResizeFrame read them.
	''' </summary>
	Public Function ShowMe(ByRef P As GPassword, ByRef pShowLogin As Boolean, ByRef pAllowChange As Boolean, ByRef Title As String) As System.Windows.Forms.DialogResult
		Pass = P
		ShowLogin = pShowLogin
		AllowChange = pAllowChange
		CustomTitle = Title
		If Title <> "" Then
			Text = Title
		End If
		
		Return ShowDialog()
	End Function
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub
	
	Private Sub cmdChange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChange.Click
		' Must precede ResizeFrame, which picks the frame height from this visibility.
		fraChangePassword.Visible = True
		ResizeFrame()
		GGlobal.GUII.SetFocus(mskPassword)
		
		' Hidden after ResizeFrame, which would otherwise restore it from AllowChange.
		cmdChange.Visible = False
		picPassword.Visible = True
		
		Pass.Changed = True
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' If the change frame was never shown, both fields are empty and match, so Newpassword
		' becomes empty. The comparison trims, but the untrimmed text is stored.
		If Trim(mskNew1.Text) = Trim(mskNew2.Text) Then
			Pass.Newpassword = mskNew1.Text
		Else
			MsgBox(GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.EmsgInvalidPassword), MsgBoxStyle.Exclamation, GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDChangePassword, ELabel.EmsgInvalidPasswordTitle))
			Exit Sub
		End If
		Pass.Login = txtLogin.Text
		Pass.Password = mskPassword.Text
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub
	
	Private Sub frmPassword_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		' When a login is already known, focus goes straight to the password.
		If ShowLogin And Trim(Pass.Login) <> "" Then
			GGlobal.GUII.SetFocus(mskPassword)
		End If
	End Sub
	
	Private Sub frmPassword_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		fraChangePassword.Visible = False
		txtLogin.Text = Pass.Login
		
		LoadMessage()
		ResizeFrame()
		fraChangePassword.BackColor = System.Drawing.SystemColors.Control
		fraLogin.BackColor = System.Drawing.SystemColors.Control
		fraPassword.BackColor = System.Drawing.SystemColors.Control
		' Clears any earlier password so a cancelled dialog leaves none behind.
		Pass.Password = ""
		Pass.canceled = False
		Pass.Changed = False
	End Sub
	
	Private Sub LoadMessage()
		Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.ETitle)
		If CustomTitle <> "" Then Text = CustomTitle
		lblPassword.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.ElblPassword)
		cmdOK.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.EcmdOk)
		cmdCancel.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.EcmdCancel)
		cmdChange.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.EcmdChange)
		lblNew1.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.ElblNew1)
		lblNew2.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.ElblNew2)
		lblLogin.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.ElblLogin)
	End Sub
	
	Private Sub ResizeFrame()
		picPassword.Visible = ShowLogin
		fraLogin.Visible = ShowLogin
		cmdChange.Visible = AllowChange
		' With the login frame hidden, the password frame moves up into its place.
		If Not ShowLogin Then
			fraPassword.Top = fraLogin.Top
		End If
		' For example, a mask 20 high gives a frame 25 high. The buttons sit 13 below it, and the
		' form is 66 taller than the buttons' top.
		fraPassword.Height = CInt(IIf(fraChangePassword.Visible, 86, mskPassword.Height + 5))
		
		cmdOK.Top = fraPassword.Top + fraPassword.Height + 13
		cmdCancel.Top = cmdOK.Top
		
		Me.Height = cmdOK.Top + 13 + 53
	End Sub
End Class
