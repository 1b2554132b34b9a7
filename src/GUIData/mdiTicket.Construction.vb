' Declares the ticket form's controls and state, and builds the form as a child window of the
' application's main MDI form. The constructor lays out the controls, attaches the form to the
' shared main form and shows that parent, then calls Form_Initialize_Renamed. The fields hold the
' controls, a private GTicket, collections and arrays of related records, model and card
' identifiers, and edition modes for the linked data.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports GUI.GSubriFunctions
Imports GUI.GContactGlobals
Imports GUI.GSaleGlobals
Imports GUI.GDeclaration
Imports GLanguage.ModGUILanguage
Imports System.Windows.Forms
Imports GUI.GStockGlobals

Partial Friend Class mdiTicket
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' mTicket can be reached only inside this class, and it stays Nothing until something assigns
	''' it.
	''' </summary>
	Private mTicket As GTicket
	
	''' <summary>
	''' myDevice is typed Object, so member calls on it are late-bound, which Option Strict Off
	''' allows without casts.
	''' </summary>
	Public myDevice As Object

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' GGlobal.mdiMainForm must already exist, because the next line calls Show on it, so
		' Form_Initialize_Renamed always runs with the form already an MDI child.
		MdiParent = GGlobal.mdiMainForm
		' The parent is shown before this child is initialized, and calling Show on a form that is
		' already visible changes nothing.
		GGlobal.mdiMainForm.Show()
		Form_Initialize_Renamed()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Designer components are released only on explicit disposal, while the base call runs in
		' both cases.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
    Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents lblLabel As System.Windows.Forms.Label
	Public WithEvents lblMaxUnit As System.Windows.Forms.Label
	Public WithEvents mskMaxUnit As GXMask.GMask
	Public WithEvents mskLabel As GXMask.GMask
	Public WithEvents chkEndSeason As System.Windows.Forms.CheckBox
	Public WithEvents chkWithoutUsage As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Check boxes created with New here are built by field initializers, which run before the
    ''' constructor body, so they exist even before InitializeComponent.
    ''' </summary>
    Public WithEvents chkMultValidDate As New GXCheckBox.GCheckBox
	Public WithEvents mskDuration As GXNumeric.GNumeric
	Public WithEvents GEComboDuration As GXECombo.GECombo
    Public WithEvents mskDate As GXMask.GMask
	Public WithEvents fraCalculMode As System.Windows.Forms.GroupBox
    Public WithEvents chkMultCalendar As New GXCheckBox.GCheckBox
    Public WithEvents chkMultValid As New GXCheckBox.GCheckBox
	Public WithEvents chkValid As System.Windows.Forms.CheckBox
    Public WithEvents GComboCalendar As GXComboBox.GComboBox
    Public WithEvents GEcmbSaleValidityRule As GXECombo.GECombo
    Public WithEvents lblSaleValidityRule As System.Windows.Forms.Label
	Public WithEvents lblCalendar As System.Windows.Forms.Label
	Public WithEvents fraValid As System.Windows.Forms.GroupBox
	Public WithEvents chkDiscount As System.Windows.Forms.CheckBox
    Public WithEvents chkMultDiscount As New GXCheckBox.GCheckBox
    Public WithEvents chkMultPrice As New GXCheckBox.GCheckBox
    Public WithEvents chkMultTaxCode As New GXCheckBox.GCheckBox
    Public WithEvents chkMultProrataPrice As New GXCheckBox.GCheckBox
    Public WithEvents chkMultDefaultPrice As New GXCheckBox.GCheckBox
	Public WithEvents chkDefaultPrice As System.Windows.Forms.CheckBox
	Public WithEvents optManualUnit As System.Windows.Forms.RadioButton
	Public WithEvents optAutoPrice As System.Windows.Forms.RadioButton
	Public WithEvents optManualPrice As System.Windows.Forms.RadioButton
    Public WithEvents chkProrataPrice As System.Windows.Forms.CheckBox
    Public WithEvents GComboTax As GXComboBox.GComboBox
    Public WithEvents lblTax As System.Windows.Forms.Label
	Public WithEvents fraTariffing As System.Windows.Forms.GroupBox
	Public WithEvents cmdNamesManager As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents picSupport As System.Windows.Forms.PictureBox
	Public WithEvents picFormat As System.Windows.Forms.PictureBox
    Public WithEvents lstSupportIn As System.Windows.Forms.CheckedListBox
    Public WithEvents cmdDelSupport As System.Windows.Forms.Button
    Public WithEvents cmdAddSupport As System.Windows.Forms.Button
#End Region 

    ''' <summary>
    ''' These check boxes mark which fields to change when many tickets are edited at once. They are
    ''' not declared WithEvents, so Handles clauses cannot bind to them.
    ''' </summary>
    ''' <summary>
    ''' Unlike the check boxes above, these two are WithEvents, so their events can be handled.
    ''' </summary>
    Public WithEvents chkPermissionType As New GXCheckBox.GCheckBox
    Public WithEvents chkNumberOfUnits As New GXCheckBox.GCheckBox

    ''' <summary>
    ''' Ticks is a typed GTicket collection, whereas the three fields below are untyped Visual Basic
    ''' collections.
    ''' </summary>
    Public Ticks As New GData.GCollectionGTicket

    Public ParamTicks As New Collection
    Public Tickets As New Collection
    Public ParamTickets As New Collection
	
    ''' <summary>
    ''' Each GXArray is created with the form, so it is never Nothing when other members first use
    ''' it.
    ''' </summary>
    Public ArrayLinkTicket As New GUI.GXArray
    Public ArrayMoreInfo As New GUI.GXArray

    Public ArrayPrint As New GUI.GXArray
    Public ArrayCPrint As New GUI.GXArray

    ''' <summary>
    ''' Each identifier has a t-prefixed counterpart of the same type, and all four start at 0 until
    ''' assigned.
    ''' </summary>
    Public SModelID As Integer
    Public tSModelID As Integer
    Public SCardID As Integer
    Public tSCardID As Integer
	
    Public bEnablePermissionTypeDTA As Boolean = False

    ''' <summary>
    ''' IsOwner starts True and bEnableSupport starts False, and because both are private only this
    ''' class can change them.
    ''' </summary>
    Private IsOwner As Boolean = True
    Private bEnableSupport As Boolean = False

    ''' <summary>
    ''' All six modes start as the ELinkEditionMode member with value 1, and the integer literal
    ''' converts implicitly because Option Strict is Off.
    ''' </summary>
    Public LinkTicketLinkEditionMode As ELinkEditionMode = 1
    Public MoreInfoLinkEditionMode As ELinkEditionMode = 1
    Public SupportEditionMode As ELinkEditionMode = 1
    Public CSupportEditionMode As ELinkEditionMode = 1
    Public FormatEditionMode As ELinkEditionMode = 1
    Public CFormatEditionMode As ELinkEditionMode = 1
End Class
