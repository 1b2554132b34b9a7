Option Strict Off
Option Explicit On
''' <summary>
''' The profiles of rights (GSafe's Profile table). A profile that a user holds is not deleted.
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
		Dim Profile As New GSafe.GProfile
		Return UpgradeSupport.GDataGDGlobal_definst.GD.ValidateDeleteProfile(CompanyCode, Code) AndAlso UpgradeSupport.GSafeGSGlobal_definst.GSA.FindProfile(CompanyCode, Code, Profile) AndAlso Profile.Delete(True)
	End Function
End Class
