Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmSplash
	Inherits System.Windows.Forms.Form
	Public Application As GPLApplication.ApplicationEnum

	Public Sub New()
		MyBase.New()
		' The first instance becomes the shared default one when DefInstance is creating it, or
		' when this form's type declares the program's entry point. Any failure of that check is
		' ignored.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		InitializeComponent()
	End Sub

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmSplash
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmSplash
        Get
            ' A new form is made when none exists or the last one was disposed. The flag tells the
            ' constructor to register itself.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmSplash()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmSplash)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region 

	Private Sub frmSplash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next  ' Must allow for no picture.
		picCompany.Image = Image.FromFile(GBasicGBGlobal_definst.GB.G7Path & "\Picture\TorvozoLogo.gif")
        On Error GoTo 0

		lblCopyright.Text = GGPLApplication_definst.GetProtectionLaw

		lblVersion.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmSplash, EfrmSplash.ElblVersion) & VB.Space(1) & SelraLia.GG7.GetAppInstallVersion

        picExe.Image = GGPLApplication_definst.GetApplicationImage(Application)

		' Make Product Name Fit Top Box

		Dim OldSize As System.Drawing.Size
		Dim NewSize As System.Drawing.Size

		OldSize = lblProductName.Size
		lblProductName.AutoSize = True

		Dim LaName As String

		LaName = GGPLApplication_definst.GetApplicationName(Application)

		' When a space-quote appears after the first character, each one is replaced so the quote
		' starts a new line.
		If Not (LaName.IndexOf(" '") <= 0) Then
			LaName = Replace(LaName, " '", vbCrLf & "'")
		End If
		lblProductName.Text = LaName

		' AutoSize measures the text, then the old label size is restored and the form grows by
		' the difference. Example: 300x20 to 350x40 widens the form by 50 and heightens it by 20.
		NewSize = lblProductName.Size
		lblProductName.AutoSize = False
		lblProductName.Size = OldSize

		Me.Height = Me.Height + (NewSize.Height - OldSize.Height)
		Me.Width = Me.Width + (NewSize.Width - OldSize.Width)


		' Center Form
		Me.CenterToScreen()

	End Sub

    Private Enum EfrmSplash
        ElblVersion
    End Enum
End Class
