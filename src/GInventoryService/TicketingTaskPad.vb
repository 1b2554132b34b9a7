' Builds a task pad that offers data presentation, action pad and preference topics to the
' logged-in cashier, plus a cash desk link whose text is set in every case. The constructor looks
' up the cashier, then fills icons, link texts, item counts and link tags in that order, with each
' topic gated by the same Allow check. A Nothing cashier therefore hides every gated panel and
' leaves those labels unset. Counts come from ODBC COUNT queries filtered by company and from
' counting .ini files on disk. A link click raises OnDoubleClick carrying the link's
' slash-separated tag path.
Imports System
Imports System.IO
Imports System.Data.Odbc

Imports GBasic
Imports GData

Partial Public Class TicketingTaskPad
    Inherits TorvoZo.Windows.Forms.TaskPadControl

    Public Sub New(ByVal login As Torvozo.Services.LoginView)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim cashier = GetGCashier(login.UserId)

        ' The If(..., True, False) only passes the boolean through, so a Nothing cashier or a
        ' denied right hides the panel.
        Me.PanelDataPresentations.Visible = If(cashier IsNot Nothing AndAlso cashier.Allow("SCDIDataPresentation"), True, False)
        Me.PanelActionPads.Visible = If(cashier IsNot Nothing AndAlso cashier.Allow("SCDIActionPad"), True, False)
        Me.PanelPreferences.Visible = If(cashier IsNot Nothing AndAlso cashier.Allow("SCDIPreference"), True, False)


        ' Link Icons
        SetTopicIcons(cashier)

        ' Link Names
        SetTopicName(cashier)

        ' Link Qty
        SetTopicQty(cashier)

        ' Set Tag for the Hyperlink 
        SetTopicLink()

    End Sub

#Region " Image and Symbol "
    ''' <summary>
    ''' Loaded once per instance at 16x16, but each image is assigned only if the cashier holds the
    ''' matching right.
    ''' </summary>
    Private _imageDataPresentation As Image = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.DataPresentation", 16, 16)
    Private _imageActionPad As Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.ActionPad", 16, 16)
    Private _imagePreference As Image = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDeskPreferences", 16, 16)

    Private Sub SetTopicIcons(ByVal cashier As GCashier)
        If cashier IsNot Nothing AndAlso cashier.Allow("SCDIDataPresentation") Then pictureBoxDataPresentation.Image = _imageDataPresentation
        If cashier IsNot Nothing AndAlso cashier.Allow("SCDIActionPad") Then pictureBoxActionPad.Image = _imageActionPad
        If cashier IsNot Nothing AndAlso cashier.Allow("SCDIPreference") Then pictureBoxProfile.Image = _imagePreference

    End Sub
#End Region

    Private Sub SetTopicName(ByVal cashier As GCashier)
        If cashier IsNot Nothing AndAlso cashier.Allow("SCDIDataPresentation") Then
            ' Message group 2 holds the topic names at indexes 1 to 4, and SetTopicLink uses index
            ' 0 as the root of every tag.
            linkLabelDataPresentation.Text = GGlobal.MyGMessage.FindMessage(2, 1)
        End If

        linkLabelCashDesk.Text = GGlobal.MyGMessage.FindMessage(2, 2)

        If cashier IsNot Nothing AndAlso cashier.Allow("SCDIActionPad") Then
            linkLabelActionPads.Text = GGlobal.MyGMessage.FindMessage(2, 3)
        End If

        If cashier IsNot Nothing AndAlso cashier.Allow("SCDIPreference") Then
            linkLabelPreferences.Text = GGlobal.MyGMessage.FindMessage(2, 4)
        End If
    End Sub

    Private Sub SetTopicQty(ByVal cashier As GCashier)

        ' Open sits outside the Try, so Close in the Finally runs only once the connection has
        ' actually opened. Both counts share this one connection.
        Dim connection = New OdbcConnection("DSN=" + GGlobal.MyGData.DSN + ";UID=" + GGlobal.MyGBasic.UserName + ";PWD=" + GGlobal.MyGBasic.Password)
        connection.Open()
        Try

            ' The company clause is appended straight after [CompanyCode], so the text from
            ' VBtoSQLEgal must supply the comparison itself. The scalar COUNT is shown as plain
            ' text.
            If cashier IsNot Nothing AndAlso cashier.Allow("SCDIActionPad") Then
                ' Count action pads
                Me.labelQtyActionPads.Text = (New OdbcCommand(GBasic.GMDB.ConvertSQL("SELECT COUNT(*) FROM ActionPad WHERE [CompanyCode] " + GGInventoryService.MyInstance.Company.Code.VBtoSQLEgal), connection).ExecuteScalar.ToString)
            End If

            If cashier IsNot Nothing AndAlso cashier.Allow("SCDIDataPresentation") Then
                ' Count data presentations
                Me.labelQtyDataPresentation.Text = (New OdbcCommand(GBasic.GMDB.ConvertSQL("SELECT COUNT(*) FROM DataPresentation WHERE [CompanyCode] " + GGInventoryService.MyInstance.Company.Code.VBtoSQLEgal), connection).ExecuteScalar.ToString)
            End If
        Finally
            connection.Close()
        End Try


        ' Preferences are counted after the connection is closed, from the file system only.
        If cashier IsNot Nothing AndAlso cashier.Allow("SCDIPreference") Then
            ' Count Preferences
            Dim vSum As Integer = 0

            ' Builds GLocalPath\LOCALINI\<season>\GUISALE\<company>, then counts .ini files in
            ' that folder and in its User and CashDeskModel subfolders, without recursion. A
            ' missing folder adds zero, so with 3, 2 and no folder the label shows 5.
            Dim vLocalFolder = System.IO.Path.Combine(System.IO.Path.Combine(System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.GLocalPath, "LOCALINI"), GGlobal.MyGBasic.ActiveSeasonCode), "GUISALE"), GGlobal.MyGData.CompanyCode.Value)
            Dim vCashDeskModelLocal = System.IO.Path.Combine(vLocalFolder, "User")
            Dim vCashDeskModelGlobal = System.IO.Path.Combine(vLocalFolder, "CashDeskModel")

            For Each vFolder In {vLocalFolder, vCashDeskModelGlobal, vCashDeskModelLocal}
                If Directory.Exists(vFolder) Then
                    vSum += Directory.GetFiles(vFolder, "*.ini").Length
                End If
            Next

            Me.labelQtyPreferences.Text = vSum.ToString
        End If

    End Sub

    ''' <summary>
    ''' Tags are set even for hidden topics. The action pad and preference paths nest under the cash
    ''' desk segment, giving three parts (root/cash desk/topic) against two for the other links.
    ''' </summary>
    Private Sub SetTopicLink()
        Me.linkLabelDataPresentation.Tag = GGlobal.MyGMessage.FindMessage(2, 0) + "/" + GGlobal.MyGMessage.FindMessage(2, 1)
        Me.linkLabelCashDesk.Tag = GGlobal.MyGMessage.FindMessage(2, 0) + "/" + GGlobal.MyGMessage.FindMessage(2, 2)
        Me.linkLabelActionPads.Tag = GGlobal.MyGMessage.FindMessage(2, 0) + "/" + GGlobal.MyGMessage.FindMessage(2, 2) + "/" + GGlobal.MyGMessage.FindMessage(2, 3)
        Me.linkLabelPreferences.Tag = GGlobal.MyGMessage.FindMessage(2, 0) + "/" + GGlobal.MyGMessage.FindMessage(2, 2) + "/" + GGlobal.MyGMessage.FindMessage(2, 4)
    End Sub

#Region " LinkLabel Event "
    ''' <summary>
    ''' One handler serves all four links. The tag path travels as the LayoutEventArgs property
    ''' name, so DoubleClick subscribers read the chosen topic from it.
    ''' </summary>
    Private Sub linkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkLabelDataPresentation.LinkClicked, linkLabelActionPads.LinkClicked, linkLabelCashDesk.LinkClicked, linkLabelPreferences.LinkClicked
        If TypeOf sender Is LinkLabel Then
            Dim vLinkLabel As LinkLabel = CType(sender, LinkLabel)
            vLinkLabel.LinkVisited = True
            OnDoubleClick(New System.Windows.Forms.LayoutEventArgs(Me, vLinkLabel.Tag.ToString))
        End If
    End Sub

    ''' <summary>
    ''' Hovering marks the link visited to switch its colour, and MouseLeave clears it again,
    ''' including after a click.
    ''' </summary>
    Private Sub linkLabel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles linkLabelCashDesk.MouseEnter, linkLabelDataPresentation.MouseEnter, linkLabelActionPads.MouseEnter, linkLabelPreferences.MouseEnter
        If TypeOf sender Is LinkLabel Then
            CType(sender, LinkLabel).LinkVisited = True
        End If
    End Sub

    Private Sub linkLabel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles linkLabelCashDesk.MouseLeave, linkLabelDataPresentation.MouseLeave, linkLabelActionPads.MouseLeave, linkLabelPreferences.MouseLeave
        If TypeOf sender Is LinkLabel Then
            CType(sender, LinkLabel).LinkVisited = False
        End If
    End Sub


#End Region

End Class
