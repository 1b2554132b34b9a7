Option Strict Off
Option Explicit On
''' <summary>
''' The pictures loaded into printers (PictureLoaded), by printer type.
''' </summary>
Friend Class frmPictureLoadedList
	Inherits frmDataList

	Protected Overrides ReadOnly Property Table() As String
		Get
			Return "PictureLoaded"
		End Get
	End Property

	Protected Overrides ReadOnly Property KeyField() As String
		Get
			Return "PrinterType_Code"
		End Get
	End Property

	Protected Overrides ReadOnly Property UpdRight() As String
		Get
			Return "SGDPictureLoadedUpd"
		End Get
	End Property

	Protected Overrides ReadOnly Property Domain() As EUIDataDomain
		Get
			Return EUIDataDomain.EUIDDPictureLoadedList
		End Get
	End Property

	Protected Overrides Function NewForm(ByVal Copy As Boolean) As System.Windows.Forms.Form
		Dim f As New mdiPictureLoaded
		f.Create = True
		Return f
	End Function

	Protected Overrides Function OpenForm() As System.Windows.Forms.Form
		Dim f As New mdiPictureLoaded
		f.PictureLoadedCode.Value = Cell(CCODE)
		f.PictureLoadedCompanyCode.Value = Cell(CCOMPANY)
		f.printercode = CByte(Val(Cell(CKEY)))
		f.Create = False
		Return f
	End Function

	Protected Overrides Function DeleteRow(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Key As String) As Boolean
		Dim Picture As New GData.GPictureLoaded
		Return UpgradeSupport.GDataGDGlobal_definst.GD.FindPictureLoaded(CompanyCode, CByte(Val(Key)), Code, Picture) AndAlso Picture.Delete(True)
	End Function
End Class
