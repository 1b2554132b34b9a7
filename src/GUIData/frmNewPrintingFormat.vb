Option Strict Off
Option Explicit On

Imports GUI.GDeclaration

''' <summary>
''' The code and label of a new print layout, as the other new-object dialogs of this part ask
''' them: OK saves the layout (no printer, no support, no field yet) and opens it in its editor.
''' </summary>
Public Class frmNewPrintingFormat

    Private Sub frmNewPrintingFormat_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPrintingFormat, 0)
        With GUIGUIGlobal_definst.GU.Translator
            Me.cmdOK.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
            Me.cmdCancel.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
            Me.lblCode.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUCode)
            Me.lblLabel.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGULabel)
            Me.fraId.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUIdentification)
        End With
        UpdateContext()
    End Sub

    Private Sub UpdateContext()
        Dim Context As Boolean = True
        With GUIGUIGlobal_definst.GU
            Context = Context And .IsFieldValid(Trim(Me.mskCode.Text) <> "", Me.lblCode)
            Context = Context And .IsFieldValid(Trim(Me.mskLabel.Text) <> "", Me.lblLabel)
        End With
        Me.cmdOK.Enabled = Context
    End Sub

    Private Sub Field_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskCode.Change, mskLabel.Change
        UpdateContext()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ShowAction = If(UI.ReturnList, EShowAction.EShowList, EShowAction.ECloseList)
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim PrintingFormat As New GData.GPrintingFormat
        PrintingFormat.CompanyCode.Value = UI.Company.Code.Value
        PrintingFormat.Code.Value = Trim(Me.mskCode.Text)
        PrintingFormat.Label.Value = Trim(Me.mskLabel.Text)
        ' The dialog stays open with what was typed when the layout can't be saved.
        If PrintingFormat.AddNew(True) Then
            Dim Editor As New mdiPrintingFormat
            Editor.PrintingFormatCodes.Add(New GBasic.GCodeAndCompany(PrintingFormat.Code.Value, PrintingFormat.CompanyCode.Value), "0")
            Editor.Show()
            Me.Close()
        Else
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True)
        End If
    End Sub
End Class
