Option Strict Off
Option Explicit On
''' <summary>
''' The lists of values offered for more infos (InfoList).
''' </summary>
Friend Class frmInfoListList
	Inherits frmDataList

	Protected Overrides ReadOnly Property Table() As String
		Get
			Return "InfoList"
		End Get
	End Property

	Protected Overrides ReadOnly Property UpdRight() As String
		Get
			Return "SGDInfoListUpd"
		End Get
	End Property

	Protected Overrides ReadOnly Property Domain() As EUIDataDomain
		Get
			Return EUIDataDomain.EUIDDInfoListlist
		End Get
	End Property

	Protected Overrides Function NewForm(ByVal Copy As Boolean) As System.Windows.Forms.Form
		Dim f As New frmNewInfoList
		f.Copy = Copy
		If Copy Then
			f.InfoListCode.Value = Cell(CCODE)
			f.InfoListCompanyCode.Value = Cell(CCOMPANY)
		End If
		Return f
	End Function

	Protected Overrides Function OpenForm() As System.Windows.Forms.Form
		Dim f As New mdiInfoList
		f.InfoListCode.Value = Cell(CCODE)
		f.InfoListCompanyCode.Value = Cell(CCOMPANY)
		Return f
	End Function

	Protected Overrides Function DeleteRow(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Key As String) As Boolean
		Dim InfoList As New GData.GInfoList
		Return UpgradeSupport.GDataGDGlobal_definst.GD.FindInfoList(CompanyCode, Code, InfoList) AndAlso InfoList.Delete(True)
	End Function
End Class
