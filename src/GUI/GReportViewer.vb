' Holds the settings for one Crystal Reports document and sends it to a printer, a modal viewer
' window or an e-mail attachment. A caller fills _reportDocument, Parameters, CopiesToPrinter, the
' window fields or Mail_Parameter on GReportViewer, then calls Print with a destination. Printing
' and mailing push Parameters into the document by position before output, while the window gets
' the dictionary and the document as they are. Mailing saves the report as a PDF named in
' MSMailParam, sends it through GUI.GGUI and deletes the file. ReportConnector, Formula and
' SortField carry connection, formula and sort settings for reports.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO
Imports GBasic

''' <summary>
''' Connection details for a report; both constructors set Type to DSN, so MDB only comes from an
''' explicit assignment afterwards.
''' </summary>
Friend Class ReportConnector
    Public Enum EConnectionType
        DSN
        MDB
    End Enum
    Public ServerOrDsn As String
    Public Database As String
    Public UserId As String
    Public UserPwd As String
    Public Type As ReportConnector.EConnectionType
    Public Sub New(ByVal server As String, ByVal db As String, ByVal user As String, ByVal pwd As String)
        Me.ServerOrDsn = server
        Me.Database = db
        Me.UserId = user
        Me.UserPwd = pwd
        Me.Type = ReportConnector.EConnectionType.DSN
    End Sub
    Public Sub New()
        Me.Type = ReportConnector.EConnectionType.DSN
    End Sub
End Class

''' <summary>
''' Represents a formula, by index or by name, and its value, to customize a Crystal Report.
''' Since more reports share this class, the report name is part of the key, to avoid
''' confusion with other formulas defined with the same name but with a different value.
''' </summary>
''' <remarks></remarks>
Friend Class Formula

    Public Report As String
    Public index As Integer
    Public name As String
    Public value As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Index-based formula: name is left empty, so GetKey relies on the index, which must be above
    ''' zero to be used.
    ''' </summary>
    Public Sub New(ByVal ReportName As String, ByVal rank As Integer, ByVal FormulaValue As String)
        Report = ReportName
        index = rank
        name = String.Empty
        value = FormulaValue
    End Sub

    ''' <summary>
    ''' Name-based formula: index is set to -1 so GetKey always takes the name branch.
    ''' </summary>
    Public Sub New(ByVal ReportName As String, ByVal FormulaName As String, ByVal FormulaValue As String)
        Report = ReportName
        index = -1
        name = FormulaName
        value = FormulaValue
    End Sub

    ''' <summary>
    ''' Key is the report name followed by the index when index is above zero, otherwise by the
    ''' name; index 0 also falls back to the name. E.g. report "Sales" with index 3 gives "Sales3",
    ''' with name "Title" gives "SalesTitle".
    ''' </summary>
    Public ReadOnly Property GetKey() As String
        Get
            If index > 0 Then
                Return Report & index.ToString
            Else
                Return Report & name
            End If
        End Get
    End Property

End Class

Friend Class SortField

    Public table As String
    Public field As String
    Public ascend As Boolean

    Public Sub New()

    End Sub

    Public Sub New(ByVal TableName As String, ByVal FieldName As String, ByVal AscendingOrder As Boolean)
        table = TableName
        field = FieldName
        ascend = AscendingOrder
    End Sub

End Class

''' <summary>
''' Declares the properties and methods needed to customize a Crystal Report.
''' The object provides a method to show reports.
''' </summary>
''' <remarks></remarks>
Public Class GReportViewer

    ''' <summary>
    ''' Every member after ToMail equals ToWindow, so Print's Select Case handles all of those
    ''' aliases as the window destination.
    ''' </summary>
    Public Enum DestinationEnum
        ToWindow
        ToPrinter
        ToMail
        ' Names that the callers give to the window.
        crptToWindow = ToWindow
        Screen = ToWindow
        Window = ToWindow
        ToVideo = ToWindow
        DestinationPreview = ToWindow
        DestinationWindow = ToWindow
        gDestWindow = ToWindow
        gwDeviceWindow = ToWindow
        rptPreview = ToWindow
    End Enum

    ''' <summary>
    ''' Print reads keys as positions 0 to Count-1, so a dictionary whose keys skip a number throws
    ''' when the missing key is looked up.
    ''' </summary>
    Public Parameters As Dictionary(Of Int16, String)
    Public Size As System.Drawing.Size

    Private _icon As System.Drawing.Icon
    Private _iconSpecified As Boolean

    Public WindowState As FormWindowState
    Public CopiesToPrinter As Integer
    Public WindowTitle As String
    Friend Mail_Parameter As MSMailParam

    ''' <summary>
    ''' The setter marks the icon as given even when set to Nothing; only then does Print pass it to
    ''' the viewer window, otherwise the form keeps its own icon.
    ''' </summary>
    Public Property Icon() As System.Drawing.Icon
        Get
            Return _icon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            _icon = value
            _iconSpecified = True
        End Set
    End Property

    ''' <summary>
    ''' Must be set before Print, since every destination reads it.
    ''' </summary>
    Friend _reportDocument As ReportDocument

    Public Sub Print(ByVal destination As DestinationEnum)
        Select Case destination

            Case DestinationEnum.ToPrinter
                If Not Parameters Is Nothing Then
                    ' Report parameter i receives Parameters(i); e.g. keys 0 and 1 fill the
                    ' report's first two parameters.
                    For i As Int16 = 0 To Parameters.Count - 1
                        _reportDocument.SetParameterValue(i, Parameters(i))
                    Next
                End If
                ' One single-copy job per loop pass, so CopiesToPrinter of 0 or less prints
                ' nothing and 3 sends three jobs.
                For i As Integer = 1 To CopiesToPrinter
                    _reportDocument.PrintToPrinter(1, False, 0, 0)
                Next
            Case DestinationEnum.ToWindow
                ' The window receives the dictionary instead of values set here; ShowDialog blocks
                ' until the user closes it, and the form is disposed right after.
                Dim rsv As New frmReportViewer

                With rsv
                    If Not Mail_Parameter Is Nothing Then
                        .MailParams = Mail_Parameter
                    End If

                    .Text = WindowTitle
                    .reportDocument = _reportDocument
                    ' A size the caller never gave leaves the window its own (Windows makes the
                    ' empty size its smallest window; under Mono the viewer's controls, laid out
                    ' at no size, cover its toolbar).
                    If Not Size.IsEmpty Then .Size = Size
                    .WindowState = WindowState
                    .parameters = Parameters
                    If _iconSpecified Then
                        .Icon = Icon
                    End If
                    .ShowDialog()
                    .Dispose()
                End With
            Case DestinationEnum.ToMail
                ' Without mail settings ToMail does nothing at all, not even setting the
                ' parameters.
                If Not Mail_Parameter Is Nothing Then
                    If Not Parameters Is Nothing Then
                        For i As Int16 = 0 To Parameters.Count - 1
                            _reportDocument.SetParameterValue(i, Parameters(i))
                        Next
                    End If
                    SendToEMail(Mail_Parameter)
                End If
        End Select

    End Sub

    Private Sub SendToEMail(ByVal mailParam As MSMailParam)
        ' An empty attachment name gets a fixed PDF path, written back into mailParam, so the
        ' caller's object keeps that name afterwards.
        If String.IsNullOrEmpty(mailParam.MSMail_AttachmentName) Then
            mailParam.MSMail_AttachmentName = "C:\file1.pdf"
        End If
        ' Order matters: the PDF must exist before sending and is deleted only after SendToEMail
        ' returns.
        GUI.GGUI.SaveReportToPdf(_reportDocument, mailParam.MSMail_AttachmentName)
        GUI.GGUI.SendToEMail(mailParam)
        File.Delete(mailParam.MSMail_AttachmentName)
    End Sub

    ''' <summary>
    ''' Converts the icon to a bitmap and lets the Bitmap overload draw it.
    ''' </summary>
    Public Shared Function GetReportIcon(ByVal icon As System.Drawing.Icon) As Byte()
        Return GReportViewer.GetReportIcon(icon.ToBitmap)
    End Function

    ''' <summary>
    ''' Draws the image at the top-left of a 48 by 48 picture box over a fixed background color and
    ''' returns the result as PNG bytes; larger images are clipped to 48 by 48, smaller ones leave
    ''' the background showing around them.
    ''' </summary>
    Public Shared Function GetReportIcon(ByVal image As System.Drawing.Bitmap) As Byte()
        Dim imageBytes() As Byte = Nothing
        Dim pb As New PictureBox
        pb.BackColor = Drawing.Color.FromArgb(&HBC, &HC0, &HC3)
        pb.Size = New Drawing.Size(48, 48)
        pb.Image = image
        Dim bmp As New Bitmap(48, 48)
        ' DrawToBitmap renders the control even though it is never placed on a form or shown.
        pb.DrawToBitmap(bmp, pb.ClientRectangle)
        Using imMem As New IO.MemoryStream
            bmp.Save(imMem, Drawing.Imaging.ImageFormat.Png)
            imageBytes = imMem.ToArray
            imMem.Close()
        End Using
        bmp.Dispose()
        pb.Dispose()
        Return imageBytes
    End Function

End Class

''' <summary>
''' Mail settings: string fields start empty, SSL false, delivery notification true and the port
''' zero until a constructor or caller sets them.
''' </summary>
Public Class MSMailParam

    Public MSMail_From As String = String.Empty
    Public MSMail_AttachmentName As String = String.Empty
    Public MSMail_ToList As String = String.Empty
    Public MSMail_ccList As String = String.Empty
    Public MSMail_bccList As String = String.Empty
    Public MSMail_Subject As String = String.Empty
    Public MSMail_Message As String = String.Empty
    Public MSMail_User As String = String.Empty
    Public MSMail_Password As String = String.Empty
    Public MSMail_Server As String = String.Empty
    Public MSMail_Port As Integer
    Public MSMail_SSL As Boolean = False
    Public MSMail_DeliveryNotification As Boolean = True
    Public Sub New()

    End Sub

    Public Sub New(ByVal Server As String, _
                    ByVal Port As Integer, _
                    ByVal toList As String, _
                    ByVal subject As String, _
                    ByVal message As String, _
                    ByVal FileName As String, _
                    ByVal ccList As String, _
                    ByVal Bcclist As String, _
                    ByVal FromAddress As String, _
                    ByVal user As String, _
                    ByVal password As String, _
                    ByVal SSL As Boolean, _
                    ByVal DeliveryNotification As Boolean)
        MSMail_Server = Server
        MSMail_ToList = toList
        MSMail_bccList = Bcclist
        MSMail_ccList = ccList
        MSMail_Subject = subject
        MSMail_Message = message
        MSMail_From = FromAddress
        MSMail_User = user
        MSMail_Password = password
        MSMail_Port = Port
        MSMail_AttachmentName = FileName
        MSMail_SSL = SSL
        MSMail_DeliveryNotification = DeliveryNotification
    End Sub

    ''' <summary>
    ''' Sets only server, sender and login details; recipients, subject and message stay empty and
    ''' DeliveryNotification keeps its default True.
    ''' </summary>
    Public Sub New(ByVal Server As String, _
                    ByVal Port As Integer, _
                    ByVal FromAddress As String, _
                    ByVal FileName As String, _
                    ByVal user As String, _
                    ByVal password As String, _
                    ByVal SSL As Boolean)

        MSMail_Server = Server
        MSMail_From = FromAddress
        MSMail_User = user
        MSMail_Password = password
        MSMail_Port = Port
        MSMail_AttachmentName = FileName
        MSMail_SSL = SSL
    End Sub
End Class
