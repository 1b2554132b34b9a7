Option Strict Off
Option Explicit On
''' <summary>
''' The product types.
''' </summary>
Friend Class frmProductTypeList
	Inherits frmDataList

	Protected Overrides ReadOnly Property Table() As String
		Get
			Return "ProductType"
		End Get
	End Property

	Protected Overrides ReadOnly Property UpdRight() As String
		Get
			Return "SGDProductTypeUpd"
		End Get
	End Property

	Protected Overrides ReadOnly Property Domain() As EUIDataDomain
		Get
			Return EUIDataDomain.EUIDDProductTypeList
		End Get
	End Property

	Protected Overrides Function NewForm(ByVal Copy As Boolean) As System.Windows.Forms.Form
		Dim f As New mdiProductType
		f.Create = True
		Return f
	End Function

	Protected Overrides Function OpenForm() As System.Windows.Forms.Form
		Dim f As New mdiProductType
		f.ProductTypeCode.Value = Cell(CCODE)
		f.ProductTypeCompanyCode.Value = Cell(CCOMPANY)
		f.Create = False
		Return f
	End Function

	Protected Overrides Function DeleteRow(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Key As String) As Boolean
		Dim ProductType As New GData.GProductType
		Return UpgradeSupport.GDataGDGlobal_definst.GD.FindProductType(CompanyCode, Code, ProductType) AndAlso ProductType.Delete(True)
	End Function
End Class
