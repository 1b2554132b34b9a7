Option Strict Off
Option Explicit On
''' <summary>
''' The tickets (products), by code and minimum unit.
''' </summary>
Friend Class frmTicketList
	Inherits frmDataList

	Protected Overrides ReadOnly Property Table() As String
		Get
			Return "Ticket"
		End Get
	End Property

	Protected Overrides ReadOnly Property KeyField() As String
		Get
			Return "MinUnit"
		End Get
	End Property

	Protected Overrides ReadOnly Property UpdRight() As String
		Get
			Return "SGDTicketUpd"
		End Get
	End Property

	Protected Overrides ReadOnly Property Domain() As EUIDataDomain
		Get
			Return EUIDataDomain.EUIDDTicketList
		End Get
	End Property

	Protected Overrides Function NewForm(ByVal Copy As Boolean) As System.Windows.Forms.Form
		Dim f As New frmNewTicket
		f.Copy = Copy
		If Copy Then
			f.TicketCode.Value = Cell(CCODE)
			f.TicketCompanyCode.Value = Cell(CCOMPANY)
			f.TicketMinunit = CShort(Val(Cell(CKEY)))
		End If
		Return f
	End Function

	Protected Overrides Function OpenForm() As System.Windows.Forms.Form
		Dim Ticket As New GData.GTicket
		If Not UpgradeSupport.GDataGDGlobal_definst.GD.FindTicket(New GBasic.GBString(Cell(CCOMPANY)), New GBasic.GBString(Cell(CCODE)), CShort(Val(Cell(CKEY))), Ticket) Then Return Nothing
		Dim f As New mdiTicket
		f.Ticks.Add(Ticket, Nothing, Nothing, Nothing)
		f.TicketOrParamTicket = True
		Return f
	End Function

	Protected Overrides Function DeleteRow(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Key As String) As Boolean
		Dim Ticket As New GData.GTicket
		Return UpgradeSupport.GDataGDGlobal_definst.GD.FindTicket(CompanyCode, Code, CShort(Val(Key)), Ticket) AndAlso Ticket.Delete(True, True)
	End Function
End Class
