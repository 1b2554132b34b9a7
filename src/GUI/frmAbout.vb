Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmAbout
	Inherits System.Windows.Forms.Form

	Public Application As GPLApplication.ApplicationEnum

	Private Enum ELabel
		ETitle
		ElblVersion
	End Enum

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Me.Close()
	End Sub

	Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim oldSizeProductName As System.Drawing.Size
        Dim newSizeProductName As System.Drawing.Size
        Dim ProductName As String

		loadMessage()
		loadPictures()

		lblCopyright.Text = UpgradeSupport.GGPLApplication_definst.GetCopyright()
		lblDisclaimer.Text = UpgradeSupport.GGPLApplication_definst.GetProtectionLaw() & " " & UpgradeSupport.GGPLApplication_definst.GetDisclaimer()

		lblDescription.Text = UpgradeSupport.GGPLApplication_definst.GetApplicationAboutText(Application)

		' this is done to resize the form whose size was designed based on (another) modules's product name
        oldSizeProductName = lblProductName.Size

        lblProductName.AutoSize = True

        ProductName = UpgradeSupport.GGPLApplication_definst.GetApplicationName(Application)
        ' Only acts when a space-quote pair exists and is not at position 0; Replace then breaks
        ' before every such pair, so "Tool 'Lite'" shows as "Tool" and "'Lite'" on two lines.
        If ProductName.IndexOf(" '") > 0 Then
            ProductName = ProductName.Replace(" '", vbCrLf & "'")
        End If
        lblProductName.Text = ProductName

        ' Read while AutoSize is still on, so this size reflects the new text.
        newSizeProductName = lblProductName.Size

		' after updating product name label, reset value to AutoSize = FALSE
		lblProductName.AutoSize = False
		lblProductName.Size = oldSizeProductName

		' re-align form
		Me.Height = Me.Height + (newSizeProductName.Height - oldSizeProductName.Height)
		Me.Width = Me.Width + (newSizeProductName.Width - oldSizeProductName.Width)

		CenterToScreen()
	End Sub

    Private Sub loadPictures()
        Icon = UpgradeSupport.GGPLApplication_definst.GetApplicationIcon(Application)
        picExe.Image = UpgradeSupport.GGPLApplication_definst.GetApplicationImage(Application)

        ' Missing picture files are skipped so the form still opens; the icon and product image
        ' above load before errors are suppressed.
        On Error Resume Next
        picBackground.BackgroundImage = System.Drawing.Image.FromFile(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\Picture\About.bmp")
        picCompany.Image = System.Drawing.Image.FromFile(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\Picture\TorvozoLogo.gif")
        On Error GoTo 0
    End Sub

	Private Sub loadMessage()
		Me.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmAbout, 0) & "..."
		lblVersion.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmAbout, 1) & " " & SelraLia.GG7.GetAppInstallVersion()
		cmdOK.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
	End Sub

End Class
