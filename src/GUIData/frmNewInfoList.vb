' Creates a new info list from the code and label typed into the form, either as an empty list or,
' in copy mode, by copying every item of an existing list into it. The caller sets Copy,
' InfoListCode and InfoListCompanyCode before the form loads, because Load uses them to build the
' title and fetch the source list into CopyInfoList. OK adds the list (and copied items), then
' opens mdiInfoList on the new list or shows the data layer's error. The Change handlers keep OK
' enabled only while both fields are non-blank.
Option Strict Off
Option Explicit On

Imports GUI.GDeclaration
Imports GData.GDataConst
Imports GData.GDeclaration
Imports GBasic.EIcon
Imports GBasic.EButtons
Imports GUI.GUIConst
Friend Class frmNewInfoList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indices passed with EMInfoList to FindMessage for the plain title, the copy title and the
    ''' frame caption.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ETitleCopy = 1
        ELFraId = 4
    End Enum

    Private MyForm As New GUI.GForm
    Public Copy As Boolean
    ''' <summary>
    ''' Filled in Load only when Copy is True; cmdOk_Click walks its items.
    ''' </summary>
    Private CopyInfoList As New GData.GInfoList

    Public InfoListCode As New GBasic.GBString
    Public InfoListCompanyCode As New GBasic.GBString

    Private InfoList As New GData.GInfoList

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Cancel tells the caller, through ShowAction, whether to return to the list or close it.
        If GGlobal.UI.ReturnList Then
            GGlobal.ShowAction = GGlobal.EShowAction.EShowList
        Else
            GGlobal.ShowAction = GGlobal.EShowAction.ECloseList
        End If
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' MESSAGE
        Dim ErrorMessage As New GUI.GErrorMessage
        ' Despite its name this holds success: each AddNew result overwrites it, so it ends False
        ' as soon as one add fails.
        Dim Stop_Renamed As Boolean

        ' OK jusqu'à preuve du contraire
        Stop_Renamed = True

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' The new list always takes the current UI company, not InfoListCompanyCode, so a copy
        ' lands in the active company.
        InfoList.CompanyCode.Value = GGlobal.UI.Company.Code.Value
        InfoList.Code.Value = mskCode.Text
        InfoList.Label.Value = mskLabel.Text

        If Copy Then
            ' In copy mode the add and the copy of the source list's items run inside a
            ' transaction whose end receives their result.
            GDataGDGlobal_definst.GD.BeginTransaction()
            Stop_Renamed = InfoList.AddNew(False)
            Dim Item As New GData.GInfoListItem
            ' Each source item is rebound to the new list's company and code before being added;
            ' the loop ends at the first failed add or when no next item exists, and a source with
            ' no items yields just the list.
            If Stop_Renamed AndAlso CopyInfoList.FindFirstInfoListItem(Item) Then
                Do
                    Item.CompanyCode.Value = InfoList.CompanyCode.Value
                    Item.InfoList_Code.Value = InfoList.Code.Value
                    Stop_Renamed = Item.AddNew(False)
                Loop While Stop_Renamed AndAlso CopyInfoList.FindNextInfoListItem(Item)
            End If
            GDataGDGlobal_definst.GD.EndTransaction(Stop_Renamed)
        Else
            Stop_Renamed = InfoList.AddNew(True)
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' ERREUR -> AFFICHAGE DU MESSAGE
        If Stop_Renamed = True Then

            ' On success the list window opens keyed by the new list's code and company, replacing
            ' this dialog.
            Dim mainForm As New mdiInfoList

            mainForm.InfoListCode.Value = InfoList.Code.Value
            mainForm.InfoListCompanyCode.Value = InfoList.CompanyCode.Value

            mainForm.Show()
            Me.Close()
        Else
            ' Only the data layer's last error is shown; the dialog stays open for correction.
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub

    Private Sub frmNewInfoList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Errors from Focus are ignored.
        On Error Resume Next
        mskCode.Focus()
    End Sub

    Private Sub frmNewInfoList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' RECHERCHE DE L'IMPLANTATION
        MyForm.Frm = Me
        MyForm.CenterScreen()

        LoadMessage()

        If Copy Then
            ' Loads the list being copied so OK can enumerate its items.
            GDataGDGlobal_definst.GD.FindInfoList(InfoListCompanyCode, InfoListCode, CopyInfoList)
        End If

        picInfo.BackColor = System.Drawing.SystemColors.Control

        ' Run once at load so OK starts disabled until both fields are filled.
        UpdateContext()
    End Sub

    Private Sub frmNewInfoList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Releases the form's objects when it closes.
        InfoList = Nothing
        InfoListCode = Nothing
        InfoListCompanyCode = Nothing
        MyForm = Nothing
        CopyInfoList = Nothing

    End Sub

    Private Sub LoadMessage()

        If Not Copy Then
            Me.Text = GGlobal.MMessage.FindMessage(EMessage.EMInfoList, ELabel.ETitle)
        Else
            ' The copy title ends with the source list's code.
            Me.Text = GGlobal.MMessage.FindMessage(EMessage.EMInfoList, ELabel.ETitleCopy) & " " & InfoListCode.Value
        End If

        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)

        fraId.Text = GGlobal.MMessage.FindMessage(EMessage.EMInfoList, ELabel.ELFraId)

        lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCode)
        lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGULabel)

    End Sub

    Private Sub UpdateContext()
        Dim OK As Boolean
        OK = True
        ' And, not AndAlso, runs both IsFieldValid calls so each label is marked even when the
        ' first field fails; Trim makes a blank-only entry such as "  " count as empty.
        OK = OK And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(Me.mskCode.Text) <> "", Me.lblCode)
        OK = OK And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(Me.mskLabel.Text) <> "", Me.lblLabel)
        cmdOK.Enabled = OK
    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        ' Revalidates on every keystroke in either field.
        UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        UpdateContext()
    End Sub
End Class
