Option Strict Off
Option Explicit On
''' <summary>
''' Asks which report of the list named by GDeclaration.PrintList to print, and where. The choices
''' are the messages of that list's print domain, in their order; Text_Renamed gets the index of
''' the chosen one as text ("" when cancelled) and destination the window or the printer.
''' </summary>
Friend Class frmPrintList
	Inherits System.Windows.Forms.Form

	Public BButtons As Boolean
	Public Text_Renamed As String = ""
	Public destination As GUI.GReportViewer.DestinationEnum

	Private Enum ELabel
		ETitle
		EShow
		EPrint
		ECancel
	End Enum

	Private Sub frmPrintList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim Choices As New GBasic.GCollectionGMessage
		Dim Domain As EUIDataDomain

		Select Case PrintList
			Case EPrintReport.EPRParamTicketList
				Domain = EUIDataDomain.EUIDDPrintParamTicketList
			Case EPrintReport.EPRContractCustomerList
				Domain = EUIDataDomain.EUIDDPrintContractCustomerList
			Case EPrintReport.EPRCashDeskModelList
				Domain = EUIDataDomain.EUIDDPrintCashDeskModelList
		End Select
		If Domain <> 0 Then GGlobal.MMessage.GetList(Domain, Choices)
		For Each Choice As GBasic.GMessage In Choices
			lstChoices.Items.Add(Choice.Message)
		Next
		If lstChoices.Items.Count > 0 Then lstChoices.SelectedIndex = 0

		Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPrintList, ELabel.ETitle)
		ToolTip1.SetToolTip(cmdShow, GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPrintList, ELabel.EShow))
		ToolTip1.SetToolTip(cmdPrint, GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPrintList, ELabel.EPrint))
		cmdShow.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPrintList, ELabel.EShow)
		cmdPrint.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPrintList, ELabel.EPrint)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPrintList, ELabel.ECancel)

		' Printing needs an installed printer as well as a choice.
		cmdShow.Enabled = lstChoices.Items.Count > 0
		cmdPrint.Enabled = lstChoices.Items.Count > 0 And System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0
		cmdShow.Visible = BButtons
		cmdPrint.Visible = BButtons

		Text_Renamed = ""
		destination = GUI.GReportViewer.DestinationEnum.ToWindow
	End Sub

	Private Sub cmdShow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShow.Click
		Text_Renamed = CStr(lstChoices.SelectedIndex)
		destination = GUI.GReportViewer.DestinationEnum.ToWindow
		Me.Close()
	End Sub

	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		Text_Renamed = CStr(lstChoices.SelectedIndex)
		destination = GUI.GReportViewer.DestinationEnum.ToPrinter
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Text_Renamed = ""
		Me.Close()
	End Sub

	Private Sub lstChoices_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstChoices.DoubleClick
		If cmdShow.Enabled Then cmdShow_Click(cmdShow, New System.EventArgs())
	End Sub
End Class
