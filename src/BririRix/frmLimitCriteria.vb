' Edits one limit criterion in a dialog: the caller puts a GLimitCriteria in LimitCriteria, the
' form fills its controls from it, and OK writes the edited criterion, comparison, value and
' current company code back before closing. The criteria list and the allowed comparisons come
' from message tables, and the comparisons are filtered by the ComparisonFlag bits of the selected
' criterion's RefCriteria. The data type of RefCriteria decides which value control is shown and
' where GetVal reads from. Every user edit sets LimitCriteria.Modified, and Load clears it once
' the initial values are in place.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmLimitCriteria
    Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Must be assigned before the form loads, because Load reads its CompanyCode, Criteria,
	''' Comparison, Val and RefCriteria straight away.
	''' </summary>
	Public LimitCriteria As GLimitCriteria
	
	''' <summary>
	''' Raw stored value for date criteria; txtVal only shows the matching message text, so GetVal
	''' returns this field instead of the text box.
	''' </summary>
	Dim BoundVal As String
	Private GCreate As Boolean
	
	Private Enum EfrmLimitCriteria
		ETitle = 0
		EcmdOK = 1
		EcmdCancel = 2
		ElblCriteria = 3
		ElblComparison = 4
		ElblVal = 5
	End Enum
	
	Private Sub frmLimitCriteria_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		LoadMessage()
		
		GCreate = (LimitCriteria.CompanyCode.Value = "")
		
		' Compléter la liste des comparaisons
		loadGEComparison()
		' Charger les éléments de la liste des Critères
		loadCmbCriteria()
        ' If the selection changes here, SelectedIndexChanged fires, which resets the comparison
        ' to 2 and clears the value; the next two lines restore the saved ones afterwards.
        SelectItem(CInt(LimitCriteria.Criteria))
		GEComparison.BoundText = CStr(LimitCriteria.Comparison)
		
        SetVal(LimitCriteria.Val.Value)
		' The assignments above went through the change handlers, which set Modified, so it is
		' reset here after loading.
		LimitCriteria.Modified = False ' Pour ne pas redéclencher de modif
		' Bloquer la taille de la fenêtre
		Me.MinimumSize = Me.Size
		
		UpdateContext()
		
	End Sub
	
	Private Sub LoadMessage()
		'UPGRADE_WARNING: Form property frmLimitCriteria.Title has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0EF10D13-9C3A-476B-B8EF-F48EEC32EB4D"'
		Me.Text = GGlobal.MMessage.FindMessage(42, 0)
		cmdOK.Text = GGlobal.MMessage.FindMessage(42, 1)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(42, 2)
		lblCriteria.Text = GGlobal.MMessage.FindMessage(42, 3)
		lblComparison.Text = GGlobal.MMessage.FindMessage(42, 4)
		lblVal.Text = GGlobal.MMessage.FindMessage(42, 5)
	End Sub

    Private Sub cmbCriteria_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCriteria.SelectedIndexChanged

        LimitCriteria.Modified = True
        ' Points RefCriteria at the newly chosen criterion so that the comparison filter,
        ' DataType, GetVal and UpdateContext all follow it.
        LimitCriteria.RefCriteria.Find(VB6.GetItemData(cmbCriteria, cmbCriteria.SelectedIndex))
        loadGEComparison()
        GEComparison.BoundText = CStr(2)
        ' Cleared so that a date value belonging to the previous criterion cannot be returned by
        ' GetVal.
        BoundVal = ""
        UpdateContext()
        txtVal.Text = ""

        Select Case LimitCriteria.RefCriteria.DataType
            Case GDeclaration.EDataType.EDTSign
            Case GDeclaration.EDataType.EDTNum
                GNumVal.ViewFormat = ""
            Case GDeclaration.EDataType.EDTAmount
                ' Amount values are shown in the main currency's format, starting from zero.
                GNumVal.ViewFormat = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CFormat.Value
                GNumVal.Text = "0"
            Case GDeclaration.EDataType.EDTBoolean
            Case GDeclaration.EDataType.EDTDate
        End Select


    End Sub

	Private Sub GEComparison_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEComparison.Change

        LimitCriteria.Modified = True
		
	End Sub

    Private Sub GNumVal_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumVal.Change
        LimitCriteria.Modified = True
        UpdateContext()
    End Sub
	
	Private Sub txtVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtVal.TextChanged

        LimitCriteria.Modified = True
        UpdateContext()
    End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub UpdateContext()
		
		' OK stays disabled while the value for the current data type is empty.
		cmdOK.Enabled = GetVal() <> ""
		
		' Boolean and date values cannot be typed; they can only come from the selection dialog
		' opened by cmdSelect or by double-clicking.
		txtVal.ReadOnly = LimitCriteria.RefCriteria.DataType = GDeclaration.EDataType.EDTBoolean Or LimitCriteria.RefCriteria.DataType = GDeclaration.EDataType.EDTDate
		txtVal.Visible = LimitCriteria.RefCriteria.DataType <> GDeclaration.EDataType.EDTAmount
		GNumVal.Visible = LimitCriteria.RefCriteria.DataType = GDeclaration.EDataType.EDTAmount
		
		cmdSelect.Visible = LimitCriteria.RefCriteria.DataType <> GDeclaration.EDataType.EDTAmount
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        LimitCriteria.CompanyCode.Value = GGlobal.GGEXPI.Company.Code.Value
        ' Criterion identifiers are kept in each combo item's ItemData, not in its text.
        LimitCriteria.Criteria = VB6.GetItemData(cmbCriteria, cmbCriteria.SelectedIndex)
        LimitCriteria.Comparison = CShort(GEComparison.BoundText)

        LimitCriteria.Val.Value = GetVal()

        Me.Close()

    End Sub
	
	Private Function GetVal() As String
		
		Select Case LimitCriteria.RefCriteria.DataType
			Case GDeclaration.EDataType.EDTAmount
                GetVal = GNumVal.Text
            Case GDeclaration.EDataType.EDTDate
                GetVal = BoundVal
            Case Else
                GetVal = txtVal.Text
        End Select

    End Function
	
	''' <summary>
	''' For date criteria the stored value is kept in BoundVal, and the text box shows message 53
	''' keyed by the Short converted from the characters starting at position 10 of the value.
	''' </summary>
	Private Sub SetVal(ByRef Val As String)
		
		Select Case LimitCriteria.RefCriteria.DataType
            Case GDeclaration.EDataType.EDTAmount
                GNumVal.Text = Val
            Case GDeclaration.EDataType.EDTDate
                BoundVal = Val
                txtVal.Text = GGlobal.MMessage.FindMessage(53, CShort(Mid(Val, 10)))
            Case Else
                txtVal.Text = Val
        End Select

    End Sub

	Private Sub txtVal_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtVal.DoubleClick
		If cmdSelect.Enabled Then
			cmdSelect_Click(cmdSelect, New System.EventArgs())
		End If
    End Sub

    Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click
        Dim Limit As GLimitCriteria
        Dim Form As frmValue
        Dim GOK As Boolean

        Limit = New GLimitCriteria
        Form = New frmValue
        Limit.RefCriteria = New GRefCriteria
        ' Works on a separate GLimitCriteria seeded with the current value, so LimitCriteria stays
        ' unchanged until OK.
        Limit.Val.Value = GetVal()
        GOK = Limit.RefCriteria.Find(VB6.GetItemData(cmbCriteria, cmbCriteria.SelectedIndex))
        If GOK Then
            Form.LimitCriteria = Limit
            Form.Text = VB6.GetItemString(cmbCriteria, cmbCriteria.SelectedIndex)
            Form.ShowDialog()
            If Limit.Val.Value <> "" Then
                ' If the current text ends with a comma, ignoring trailing spaces, the chosen
                ' value is appended to build a list. For example, "A," plus "B" gives "A,B".
                ' Otherwise it replaces the value through SetVal.
                If Microsoft.VisualBasic.Right(RTrim(txtVal.Text), 1) = "," Then
                    txtVal.Text = txtVal.Text & Limit.Val.Value
                Else
                    SetVal(Limit.Val.Value)
                End If
            End If
        End If

        If Not GOK Then
            ' Runs only when the criterion lookup fails; in that case the dialog was never shown.
            GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
        End If

        Form = Nothing
        Limit = Nothing

    End Sub

    Private Sub loadCmbCriteria()
        Dim GOK As Boolean
        Dim Message As GBasic.GMessage
        Dim RefInfo As GRefInfo

        Message = New GBasic.GMessage
        RefInfo = New GRefInfo

        'UPGRADE_WARNING: Control method cmbCriteria.Clear has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
        cmbCriteria.Items.Clear()
        GOK = GGlobal.MMessage.FindFirstMessage(3, Message)
        'UPGRADE_WARNING: Couldn't resolve default property of object Message. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        While GOK
            ' Each message in group 3 becomes an item whose text is the message and whose ItemData
            ' is its code.
            cmbCriteria.Items.Add(New VB6.ListBoxItem(Message.Message, Message.Code))
            GOK = GGlobal.MMessage.FindNextMessage(Message)
        End While

        Message = Nothing

    End Sub
	
	Private Sub loadGEComparison()
		
		Dim GOK As Boolean
		Dim CodeLimit As String
		Dim Message As GBasic.GMessage
		
		CodeLimit = ""
		Message = New GBasic.GMessage
		GEComparison.EmptyAllowed = False
		
		GOK = GGlobal.MMessage.FindFirstMessage(4, Message)
		While GOK
        	' Bitwise test: a comparison code is kept when it shares a bit with the flag. With
        	' flag 6, code 2 gives 6 And 2 = 2 and is kept, while code 1 gives 0 and is dropped.
        	' If nothing matches, the filter becomes "Code IN ()".
        	If LimitCriteria.RefCriteria.ComparisonFlag And Message.Code Then
                CodeLimit = CodeLimit & IIf(CodeLimit = "", "", ",") & Message.Code
			End If
			GOK = GGlobal.MMessage.FindNextMessage(Message)
		End While
		
		GEComparison.CodeLimit = "Code IN (" & CodeLimit & ")"
		
		GEComparison.DatabaseName = GGlobal.GGEXPI.MMessage.Source
		GEComparison.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
		GEComparison.Domain = CStr(4)
		
	End Sub

    Private Sub SelectItem(ByRef Criteria As Integer)
        Dim Index As Short

        For Index = 0 To cmbCriteria.Items.Count - 1
            ' Linear scan over ItemData; when nothing matches, the selection is left as it was.
            If VB6.GetItemData(cmbCriteria, Index) = Criteria Then
                cmbCriteria.SelectedIndex = Index
                Exit For
            End If
        Next Index

    End Sub

    Private Sub frmLimitCriteria_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        ' Errors while closing the comparison control's connection are ignored so they cannot
        ' interrupt the form's shutdown.
        On Error Resume Next

        ' Fermer la connexion
        GEComparison.GConnectClose()

    End Sub
End Class
