' Lets the user pick one entry from a list of messages and choose whether it goes to a window or a
' printer. Before showing the form, the caller sets Title, withButtons and listItems. Load fills
' the list, preselects the first entry, enables the buttons and resets the results. Each button
' handler writes item and destination and then closes the form, so the caller reads those fields
' afterwards.
Option Strict Off
Option Explicit On 

#Region "Imports"
Imports GBasic
Imports GReportViewer
Imports GMessage = GBasic.GMessage
Imports System.Windows.Forms
#End Region

Friend Class frmPrintList
    Inherits System.Windows.Forms.Form

    Public Title As String
    Public withButtons As Boolean
    Public listItems As GCollectionGMessage
    'result of the operation
    Public item As String
    Public destination As GReportViewer.DestinationEnum


    Private Sub cmdShow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShow.Click
        ' With Option Strict Off, the integer index is stored as text: the first entry gives "0",
        ' and having no selection gives "-1".
        item = lstChoices.SelectedIndex
        destination = GReportViewer.DestinationEnum.ToWindow
        Me.Close()
    End Sub

    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        item = lstChoices.SelectedIndex
        destination = GReportViewer.DestinationEnum.ToPrinter
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Cancel leaves destination unchanged, so callers tell it apart from a choice by the empty
        ' item.
        item = ""
        Me.Close()
    End Sub

    Private Sub frmPrintList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'load the list to show
        lstChoices.Items.AddRange(listItems.ToArray)
        If lstChoices.Items.Count > 0 Then
            lstChoices.SetSelected(0, True)
        End If
        ' Printing needs at least one installed printer and a non-empty list. Showing needs only
        ' the list.
        cmdPrint.Enabled = System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 And lstChoices.Items.Count > 0
        cmdShow.Enabled = lstChoices.Items.Count > 0
        LoadMessage()
        ' These defaults mean that closing the form without a button yields an empty item and
        ' ToWindow.
        destination = GReportViewer.DestinationEnum.ToWindow
        item = ""
        If Not withButtons Then
            hideButtons()
        End If
    End Sub

#Region "Translation"
    Private Enum EfrmPrintList
        ELTitle '= 0
        ELPrint
        ELShow
        ELCancel
    End Enum

    Private Sub LoadMessage()
        If Title = "" Then
            Me.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPrintList, CInt(EfrmPrintList.ELTitle))
        Else
            Me.Text = Title
        End If
        ToolTip1.SetToolTip(Me.cmdShow, GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPrintList, CInt(EfrmPrintList.ELShow)))
        ToolTip1.SetToolTip(Me.cmdPrint, GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPrintList, CInt(EfrmPrintList.ELPrint)))
        cmdCancel.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPrintList, CInt(EfrmPrintList.ELCancel))
    End Sub
#End Region 

    Private Sub hideButtons()
        cmdPrint.Visible = False
        cmdShow.Visible = False
        ' Once the two action buttons are hidden, the form shrinks to a fixed height.
        Me.Height = 123
    End Sub

    Private Sub lstChoices_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstChoices.DoubleClick
        ' A double-click acts like Show, but only when Show is enabled, so an empty list does
        ' nothing.
        If cmdShow.Enabled Then
            cmdShow_Click(cmdShow, New System.EventArgs())
        End If
    End Sub
End Class
