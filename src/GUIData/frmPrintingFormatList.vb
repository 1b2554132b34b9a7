Option Strict Off
Option Explicit On
''' <summary>
''' The printing formats (print layouts) of every printer type.
''' </summary>
Friend Class frmPrintingFormatList
	Inherits frmDataList

	Protected Overrides ReadOnly Property Table() As String
		Get
			Return "PrintingFormat"
		End Get
	End Property

	Protected Overrides ReadOnly Property KeyField() As String
		Get
			Return "PrinterType_Code"
		End Get
	End Property

	Protected Overrides ReadOnly Property UpdRight() As String
		Get
			Return "SGDPrintingFormatUpd"
		End Get
	End Property

	Protected Overrides ReadOnly Property Domain() As EUIDataDomain
		Get
			Return EUIDataDomain.EUIDDPrintingFormatList
		End Get
	End Property

	Protected Overrides Function NewForm(ByVal Copy As Boolean) As System.Windows.Forms.Form
		Return New frmNewPrintingFormat
	End Function

	''' <summary>Every selected format opens in one editor (several are edited together).</summary>
	Protected Overrides Function OpenForm() As System.Windows.Forms.Form
		Dim f As New mdiPrintingFormat
		f.Create = False
		f.PrintingFormatCodes.Add(New GBasic.GCodeAndCompany(Cell(CCODE), Cell(CCOMPANY)), "0")
		Return f
	End Function

	Protected Overrides Function DeleteRow(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Key As String) As Boolean
		Dim PrintingFormat As New GData.GPrintingFormat
		Return UpgradeSupport.GDataGDGlobal_definst.GD.FindPrintingFormat(CompanyCode, Code, PrintingFormat) AndAlso PrintingFormat.Delete(True)
	End Function
End Class
