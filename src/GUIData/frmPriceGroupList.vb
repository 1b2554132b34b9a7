Option Strict Off
Option Explicit On
''' <summary>
''' The price groups, described and discount ones; each opens in the editor of its type.
''' </summary>
Friend Class frmPriceGroupList
	Inherits frmDataList

	Protected Overrides ReadOnly Property Table() As String
		Get
			Return "PriceGroup"
		End Get
	End Property

	Protected Overrides ReadOnly Property KeyField() As String
		Get
			Return "Type"
		End Get
	End Property

	Protected Overrides ReadOnly Property UpdRight() As String
		Get
			Return "SGDPriceGroupUpd"
		End Get
	End Property

	Protected Overrides ReadOnly Property Domain() As EUIDataDomain
		Get
			Return EUIDataDomain.EUIDDPriceGroupList
		End Get
	End Property

	''' <summary>A new group asks its type first; a copy keeps the type of its source.</summary>
	Protected Overrides Function NewForm(ByVal Copy As Boolean) As System.Windows.Forms.Form
		If Not Copy Then Return New frmNewPriceGroup
		If CInt(Val(Cell(CKEY))) = GData.GDeclaration.EPriceGroupType.EPGDiscount Then
			Dim d As New frmNewPriceGroupDiscount
			d.Copy = True
			d.PriceGroupCode.Value = Cell(CCODE)
			d.PriceGroupCompanyCode.Value = Cell(CCOMPANY)
			Return d
		End If
		Dim f As New frmNewPriceGroupDescribed
		f.Copy = True
		f.PriceGroupCode.Value = Cell(CCODE)
		f.PriceGroupCompanyCode.Value = Cell(CCOMPANY)
		Return f
	End Function

	Protected Overrides Function OpenForm() As System.Windows.Forms.Form
		Dim f As mdiPriceGroupDescribed
		If CInt(Val(Cell(CKEY))) = GData.GDeclaration.EPriceGroupType.EPGDiscount Then
			f = New mdiPriceGroupDiscount
		Else
			f = New mdiPriceGroupDescribed
		End If
		f.PriceGroupCode.Value = Cell(CCODE)
		f.PriceGroupCompanyCode.Value = Cell(CCOMPANY)
		Return f
	End Function

	Protected Overrides Function DeleteRow(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Key As String) As Boolean
		Dim PriceGroup As New GData.GPriceGroup
		Return UpgradeSupport.GDataGDGlobal_definst.GD.FindPriceGroup(CompanyCode, Code, PriceGroup) AndAlso PriceGroup.Delete(True, True)
	End Function
End Class
