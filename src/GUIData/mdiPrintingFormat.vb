' Declares the designer-managed part of an MDI child form for printing formats: its controls, the
' column layouts of three zone arrays (text, picture and bar code) and the state the form keeps
' for its lifetime. The constructor builds the controls, attaches the form to the application's
' main MDI window, shows that window and only then runs the form's initialization routine. The
' column constants are the only link between a column number and its meaning in the TXT, Pic and
' BAR arrays, so changing one value shifts every read and write that uses it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports GBasic
Imports GData
Imports GUI
Imports TorvoZo.Windows.Forms
Imports GPLApplication
Partial Friend Class mdiPrintingFormat
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	''' <summary>
	''' Disposes the designer container only when called with Disposing True, and skips it when
	''' components was never created; the call is then always passed to the base form so it can
	''' release its own resources.
	''' </summary>
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents lblWidth As System.Windows.Forms.Label
    Public WithEvents lblPrinter As System.Windows.Forms.Label
    Public WithEvents lblHeight As System.Windows.Forms.Label
    Public WithEvents lblSupport As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents GComboSupport As GXComboBox.GComboBox
    Public WithEvents GComboPrinter As GXCombo.GCombo
    Public WithEvents chkPrinter As GXCheckBox.GCheckBox
    Public WithEvents chkHeight As GXCheckBox.GCheckBox
    Public WithEvents chkWidth As GXCheckBox.GCheckBox
    Public WithEvents chkSupport As GXCheckBox.GCheckBox
    Public WithEvents GComboUndefine As System.Windows.Forms.ComboBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents lblBack1 As System.Windows.Forms.Label
    Public WithEvents lblBack2 As System.Windows.Forms.Label
    Public WithEvents lstSelect As System.Windows.Forms.ListBox
    Public WithEvents lstDispo As System.Windows.Forms.ListBox
    Public WithEvents cmdUnselect As System.Windows.Forms.Button
    Public WithEvents lstText As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents lstBarCode As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents lblOPOSUsage As System.Windows.Forms.Label
    Public WithEvents panelValidationButtons As System.Windows.Forms.FlowLayoutPanel
    Public WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Panel3 As System.Windows.Forms.Panel
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Public WithEvents pictPreview As System.Windows.Forms.PictureBox
    Public WithEvents chkPreview As System.Windows.Forms.CheckBox
    Public WithEvents lstPicture As C1.Win.C1TrueDBGrid.C1TrueDBGrid
#End Region 

    Const MyDomain As Short = 23

    Public Create As Boolean
    Public PrintingFormatCodes As New GBasic.GCollectionGCodeAndCompany
    '* collect zones for texts and bar codes

	'* arrays names TXT, PIC, ...
	Const CCODE As Short = 0
	Const CLABEL As Short = 1
    ''' <summary>
    ''' Column numbers for this array come from the TL_ constants below, so TXT column 5 (TL_Info)
    ''' and TXT column 18 (TL_Font) are addressed only through those names.
    ''' </summary>
    Public TXT As New GUI.GXArray
	''' <summary>
	''' Column indices into TXT (lstText), as the new-zone defaults and the zone copy lay them out.
	''' </summary>
	Const TL_Label As Short = 0
	Const TL_XPos As Short = 1
	Const TL_YPos As Short = 2
	Const TL_InfoCode As Short = 3
	Const TL_TicketInfoType As Short = 4
	Const TL_Info As Short = 5
	Const TL_XDim As Short = 6
	Const TL_YDim As Short = 7
	Const TL_WritingDirection As Short = 8
	Const TL_DisplayFormat As Short = 9
	Const TL_FirstChar As Short = 10
	Const TL_NumberOfChar As Short = 11
	Const TL_ULCase As Short = 12
	Const TL_Style As Short = 13
	Const TL_BackColor As Short = 14
	Const TL_TextColor As Short = 15
	Const TL_Editable As Short = 16
	Const TL_AutoInc As Short = 17
	Const TL_Font As Short = 18
	''' <summary>
	''' The same TXT columns, as the grid events name them.
	''' </summary>
	Enum TCol
		''' <summary>
		''' Each member takes its value from the matching TL_ constant, so TCol.TEXT is 5 and
		''' TCol.FONT is 18; TL_Label (0) and TL_AutoInc (17) have no member, so code that names
		''' columns through TCol cannot reach those two.
		''' </summary>
		XPOS = TL_XPos
		YPOS = TL_YPos
		INFO = TL_InfoCode
		TICKETTYPE = TL_TicketInfoType
		TEXT = TL_Info
		XDIM = TL_XDim
		YDIM = TL_YDim
		SENS = TL_WritingDirection
		DISPLAYFORMAT = TL_DisplayFormat
		FIRSTCHAR = TL_FirstChar
		NBCHAR = TL_NumberOfChar
		CASSE = TL_ULCase
		STYLE = TL_Style
		BACKCOLOR = TL_BackColor
		TEXTCOLOR = TL_TextColor
		EDIT = TL_Editable
		FONT = TL_Font
	End Enum

	Const CPICLABEL As Short = 0
	Const CPICXPOS As Short = 1
	Const CPICYPOS As Short = 2
	Const CPICINFO As Short = 3
	Const CPICPATH As Short = 4
	Const CPICZOOMX As Short = 5
	Const CPICZOOMY As Short = 6
	Const CPICFORMAT As Short = 7
	Const CPICSTYLE As Short = 8
	Const CPICROTATION As Short = 9
    ''' <summary>
    ''' Columns run from CPICLABEL (0) to CPICROTATION (9), ten in all; the first four slots (label,
    ''' X, Y, info code) sit at the same indices 0 to 3 as in the text and bar-code arrays.
    ''' </summary>
    Public Pic As New GUI.GXArray

	Const CBARLABEL As Short = 0
	Const CBARXPOS As Short = 1
	Const CBARYPOS As Short = 2
	Const CBARINFO As Short = 3
	Const CBARTEXT As Short = 4
	Const CBARXDIM As Short = 5
	Const CBARYDIM As Short = 6
	Const CBARSENS As Short = 7
	Const CBARFORMAT As Short = 8
	Const CBARSTYLE As Short = 9
	' The same BAR columns, as the bar-code zone save names them.
	Const BL_Label As Short = CBARLABEL
	Const BL_XPos As Short = CBARXPOS
	Const BL_YPos As Short = CBARYPOS
	Const BL_InfoCode As Short = CBARINFO
	Const BL_Info As Short = CBARTEXT
	Const BL_XDim As Short = CBARXDIM
	Const BL_YDim As Short = CBARYDIM
	Const BL_WritingDirection As Short = CBARSENS
	Const BL_Format As Short = CBARFORMAT
	Const BL_Style As Short = CBARSTYLE
    ''' <summary>
    ''' The BL_ names are plain aliases of the CBAR constants, so the two sets cannot drift apart:
    ''' BL_Info and CBARTEXT are both 4, BL_Format and CBARFORMAT both 8, and the array spans
    ''' columns 0 to 9.
    ''' </summary>
    Public BAR As New GUI.GXArray
	' usage of OCAR: (col, j)
	Const OCARACT As Short = 0
	''' <summary>
	''' The OCAR usage constants take consecutive values from OCARACT (0) to OSPECIAL (5), so six
	''' slots cover them.
	''' </summary>
	Const OBACKGROUND As Short = 1
	Const OTEXT As Short = 2
	Const OBARCODE As Short = 3
	Const OPICTURE As Short = 4
	Const OSPECIAL As Short = 5

    Dim MDIKey As String
    Dim Formats As New Collection
    Dim printercode As Byte
    Dim NbrText As Short
    Dim NbrPicture As Short
    Dim NbrBarCode As Short
    Dim Modify As Boolean
    Dim Simple As Boolean
    Dim FirstTime As Boolean
    Dim LabelName, LabelBar, LabelPictu As String
    Dim StatusMessage As String

    Dim ListRef As New Collection
    Dim ListMoreInfo As New GBasic.GItemList(True, True)
    Dim ListTicket As New GBasic.GItemList(True, True)
    Dim ListAdvert As New GBasic.GItemList(True, True)
    Dim ListPict As New GBasic.GItemList(True, True)
    Dim ListPictMI As New GBasic.GItemList(True, True)
    Dim ListPictRef As New GBasic.GCollectionString
    Dim ListBar As New Collection
    Dim NbrRef As Integer, NbrMI As Integer, NbrTI As Integer, NbrAd As Integer
    Dim NbrPicLoad As Integer, NbrPicMI As Integer, NbrPicRef As Integer
    Dim NbrRefBar As Integer

    Dim LastSupportIndex As Integer
    Dim MSupportLabel As New GBasic.GBString
    ''' <summary>
    ''' Unlike the other Boolean flags here (Create, Modify, Simple, FirstTime, AllowUpd), which
    ''' start False, this one starts True for each new instance.
    ''' </summary>
    Dim IsOwner As Boolean = True
	Dim AllowUpd As Boolean

    ''' <summary>
    ''' Order matters: InitializeComponent must create the controls before anything uses them, and
    ''' MdiParent is assigned and the main window shown before Form_Initialize_Renamed runs, so that
    ''' routine always starts on a form already parented to a visible MDI window.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        MdiParent = GGlobal.mdiMainForm
        GGlobal.mdiMainForm.Show()
        Form_Initialize_Renamed()

	End Sub

End Class
