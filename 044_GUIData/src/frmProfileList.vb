Option Strict Off
Option Explicit On
''' <summary>
''' The profiles of rights (GSafe's Profile table). Profiles are not deleted here.
''' </summary>
Friend Class frmProfileList
	Inherits frmDataList

	Protected Overrides ReadOnly Property Table() As String
		Get
			Return "Profile"
		End Get
	End Property

	Protected Overrides ReadOnly Property DSN() As String
		Get
			Return GSafe.GSGlobal.GSA.DSN
		End Get
	End Property

	Protected Overrides ReadOnly Property UpdRight() As String
		Get
			Return "SGDProfileUpd"
		End Get
	End Property

	Protected Overrides ReadOnly Property Domain() As EUIDataDomain
		Get
			Return EUIDataDomain.EUIDDProfileList
		End Get
	End Property

	Protected Overrides Function NewForm(ByVal Copy As Boolean) As System.Windows.Forms.Form
		Dim f As New frmNewProfile
		f.Copy = Copy
		If Copy Then f.ProfileCode.Value = Cell(CCODE)
		Return f
	End Function

	Protected Overrides Function OpenForm() As System.Windows.Forms.Form
		Dim f As New mdiProfile
		f.ProfileCode.Value = Cell(CCODE)
		Return f
	End Function

	Protected Overrides Function DeleteRow(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Key As String) As Boolean
		Return False
	End Function
End Class
