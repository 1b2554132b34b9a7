' Modal picker that lists the ticket codes allowed for one tax code and writes the chosen code
' into a cell of a caller's grid. showMe stores the cashier, the grid V, the target row and column
' and the tax code, then opens the form. Load runs within ShowDialog and fills the list from a
' query, so these fields must be set first. Choosing an entry, either with OK or just by selecting
' it, copies its code part into V at row, col and closes the form.
Option Strict Off
Option Explicit On

Friend Class frmTicketList
	Inherits System.Windows.Forms.Form
	' **************************************************************************************************
	'  Nom de la class/module : frmTicketList
	' **************************************************************************************************
	' ****  VARIABLES GLOBALES DU MODULE
	' **************************************************************************************************
	Private Enum ELabel
		''' <summary>
		''' Numbers follow member order and are passed to FindMessage(EGICRDfrmTicketList, ...).
		''' </summary>
		ETitle
		ELcmdOK
		ELcmdCancel
	End Enum

	' **************************************************************************************************
	' ****  FONCTION/SUB DEFINITION DES VARIABLES CLASSES
	' **************************************************************************************************
	Public V As GUI.GXArray ' variables de gestion du flex transmises de frmNewDC
	Public row As Short ' ligne courante du flex transmis de frmNewDC
	Public col As Short ' colonne courante du flex transmis de frmNewDC
    Public Cashier As GData.GCashier
	' **************************************************************************************************
	Dim MyForm As New GUI.GForm

	' **************************************************************************************************
    Public TaxCode As New GBasic.GBString
    ''' <summary>
    ''' V.Value(row, col) is written by cmdOK_Click, which is how the choice reaches the caller.
    ''' </summary>
    Public Sub showMe(ByRef pCashier As GData.GCashier, ByRef pV_Renamed As GUI.GXArray, ByRef prow As Short, ByRef pcol As Short, ByRef pTaxCode As GBasic.GBString)
		V = pV_Renamed
		row = prow
		col = pcol
        TaxCode = pTaxCode
        Cashier = pCashier

		Me.ShowDialog()
	End Sub

	' **************************************************************************************************
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
	End Sub

	' **************************************************************************************************
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim i As Short
		Dim poz As Integer
		Dim Codedc As String

		' SelectedIndex is -1 when nothing is selected; in that case the grid is left unchanged
		' and the form just closes.
		i = ListTicket.SelectedIndex

		If i >= 0 Then
			Codedc = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(ListTicket, i)

			' Formatlst builds each entry as the code padded with spaces, followed by the label.
			' The text before the first space is therefore the ticket code, e.g. "AB03  Adult"
			' gives "AB03".
			poz = InStr(Codedc, " ")
			Codedc = Mid(Codedc, 1, poz - 1)

			V.Value(row, col) = Codedc
		End If
        Me.Close()
	End Sub

	' **************************************************************************************************
	Private Sub frmTicketList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		' The helper is given this form before centring and is released in the Closed handler.
		MyForm.Frm = Me
		MyForm.CenterScreen()

		LoadMessage()
		LoadList()
        Me.MinimumSize = Me.Size
	End Sub

	' **************************************************************************************************
	Private Sub LoadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGICRDomain.EGICRDfrmTicketList, ELabel.ETitle)
		Me.cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		Me.cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
	End Sub

	' **************************************************************************************************
	Private Sub frmTicketList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		MyForm = Nothing
	End Sub

	' **************************************************************************************************
	Private Sub LoadList()
		Dim Ok As Boolean
        Dim SQLqueryOuter As String
		Dim Code As String
		Dim mini As Short
		Dim sLabel As String
        Dim rsOuter As GBasic.GMDBResultSet = Nothing

		Ok = True

        ' Selects each distinct ticket of the current company that has a ParamTicket row with the
        ' same code and MinUnit and the given tax code. Code and label are trimmed so no stray
        ' spaces reach the list entries.
        SQLqueryOuter = " SELECT DISTINCT LTRIM(RTRIM(T.Code)) AS TCode,T.MinUnit,T.MaxUnit,LTRIM(rtrim(T.Label)) AS TLabel"
        SQLqueryOuter = SQLqueryOuter & " FROM Ticket AS T, ParamTicket AS PT"
        SQLqueryOuter = SQLqueryOuter & " WHERE T.CompanyCode " & GDataGDGlobal_definst.GD.CompanyCode.VBtoSQLEgal

        SQLqueryOuter = SQLqueryOuter & " AND T.CompanyCode=PT.CompanyCode"
        SQLqueryOuter = SQLqueryOuter & " AND T.Code=PT.Ticket_Code"
		SQLqueryOuter = SQLqueryOuter & " AND T.MinUnit=PT.Ticket_MinUnit"
        SQLqueryOuter = SQLqueryOuter & " AND PT.TaxCode " & TaxCode.VBtoSQLEgal

        Ok = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLqueryOuter, rsOuter)

        While Not rsOuter.EOF
            Code = rsOuter.rdoColumns("TCode").Value
            sLabel = rsOuter.rdoColumns("TLabel").Value
            ' Each ticket yields one entry per unit from MinUnit to MaxUnit inclusive. For
            ' example, code AB with units 1 to 3 gives AB01, AB02 and AB03, and Right keeps two
            ' digits, so unit 12 gives AB12. A MinUnit above MaxUnit gives no entries.
            For mini = rsOuter.rdoColumns("MinUnit").Value To rsOuter.rdoColumns("MaxUnit").Value
                Dim cTicket As String = ""

                cTicket = Code & Microsoft.VisualBasic.Right("0" & mini, 2)

                cTicket = Formatlst(cTicket, sLabel)
                ListTicket.Items.Add(cTicket)
            Next mini
            rsOuter.MoveNext()
        End While

	End Sub

	' **************************************************************************************************
	Private Function Formatlst(ByRef Code As String, ByRef Label As String) As String
		' The "!" and six @ placeholders put the code left-aligned in a six-character field padded
		' with spaces, e.g. "AB03" becomes "AB03  ". At most 11 characters are kept before the
		' label is appended. This padding is what lets cmdOK_Click split code from label at the
		' first space.
		Formatlst = Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Compatibility.VB6.Format(Code, "!" & StrDup(6, "@")), 11) & Label
	End Function

	Private Sub ListTicket_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListTicket.SelectedIndexChanged
		' Selecting an entry acts as pressing OK, so a single selection writes the code and closes
		' the form.
		cmdOK.PerformClick()
	End Sub

End Class
