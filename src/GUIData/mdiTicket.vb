' Declares the fields and constants of a partial Windows Forms form: tab index constants numbered
' 0 to 5, a loaded flag for each tab except TABGLOBAL, column index constants for three separate
' column layouts, plus counters, label strings and Boolean option flags.
Imports GUI.GUITools
Imports GUI.GDeclaration
Imports GUI.mdiDialog

Partial Friend Class mdiTicket
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

	Public TicketOrParamTicket As Boolean
	
	Private MDIKey As String
	
	Private Simple As Boolean
	Private Modify As Boolean
	
	'Tabs identifier
    Private Const TABGLOBAL As Short = 0
    Private Const TABPRINT As Short = 1
    Private Const TABCANCEL As Short = 2
	Private Const TABLINKTICKET As Short = 3
	Private Const TABMOREINFO As Short = 4
	Private Const TABACCESSCONTROL As Short = 5
	
	'Loaded variable for pictures
	Dim TabLinkTicketLoaded As Boolean
	Dim TabMoreInfoLoaded As Boolean
	Dim TabCancelLoaded As Boolean
	Dim TabPrintLoaded As Boolean
	Dim TabAccessControlLoaded As Boolean
	
	Private Const CQTE As Short = 0
	Private Const CCODE As Short = 1
	Private Const CLABEL As Short = 2
	Private Const CCOMPANY As Short = 3
	Private Const CQTEDEDUCTED As Short = 4
	Private Const CLINK_TICKET_TYPE As Short = 5
	Private Const CONEPRINT As Short = 6
	Private Const CFREELINK As Short = 7
	Private Const CMOREINFO As Short = 8
	Private Const CMINUNIT As Short = 9
	Private Const CMAXUNIT As Short = 10
	''' <summary>
	''' Set to one past CMAXUNIT (10 + 1 = 11), so it gives the number of columns in this layout,
	''' indexed 0 to 10, rather than naming a column of its own.
	''' </summary>
	Private Const NBCOL_LINKED As Short = 11
	
	''' <summary>
	''' Numbering restarts at 0, so this is a separate ten-column layout (indices 0 to 9); CMICODE
	''' and CQTE share the value 0 but name columns of different layouts.
	''' </summary>
	Private Const CMICODE As Short = 0
	Private Const CMICOMPANY As Short = 1
	Private Const CMIUSE As Short = 2
	Private Const CMIAPPLYFORALL As Short = 3
	Private Const CMISTORE As Short = 4
	Private Const CMIOBLIGATORY As Short = 5
	Private Const CMIORDER As Short = 6
	Private Const CMISTART As Short = 7
	Private Const CMIEND As Short = 8
	Private Const CMILABEL As Short = 9
	
	''' <summary>
	''' A third layout restarting at 0, with five columns indexed 0 to 4.
	''' </summary>
	Private Const CPRCODE As Short = 0
	Private Const CPRCOMPANY As Short = 1
	Private Const CEMET As Short = 2
	Private Const CSUPP As Short = 3
	Private Const CPRLABEL As Short = 4
	
	Private NbrPrint As Integer
	Private NbrCPrint As Integer
	Private NbrLinkTicket As Integer
	Private NbrMoreInfo As Integer
	
    Private SameOrder As String
    Private SameOrderTitle As String
	
	Private MSupportLabel As String
	
	Private LanguageLabels() As GData.GLabelView
    Private bUpdateLanguageLabels As Boolean

    Private bEnableReload As Boolean
    Private bEnablePermissionTypeHS2 As Boolean

    Private AllowUpd As Boolean
    Private PrintingFormatItemList As GBasic.GItemList

End Class
