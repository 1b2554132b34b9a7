' Writes an HTML publishing log for one web partner through a GLogFile, at a path built from the
' partner code. Init points the file at that path, calls Reset and writes the opening HTML with
' the head and line CSS classes. AddTableHead writes a title and opens a table whose four columns
' (spacer, date, note, message) are matched by each row method. AddLine, AddLineResult,
' AddContractLine and AddErrorLine append rows. Dispose closes the table, body and document, then
' disposes the file. Captions come from the message catalog through GetMessage.
Imports GBasic
Imports GDta
Imports GData
Imports GGDTAPublish
Public Class GLogMaker
	Private logFile As New GLogFile ' gestion des fichiers de trace
	Dim webPartnerCode As String

  Sub Init(webPartnerCode As String)
    Me.webPartnerCode = webPartnerCode
    ' Init must run before any other method, because it sets the path that every later Log call
    ' writes to.
    logFile.Init(GLogMaker.GetFilePath(webPartnerCode))
    logFile.Reset()
    logFile.Log("<HTML>", False, True)
    logFile.Log("<style type=text/css>", False, True)
    logFile.Log(".head {", False, True)
    logFile.Log("COLOR: white;", False, True)
    logFile.Log("FONT-FAMILY: Verdana, Arial, Geneva;", False, True)
    logFile.Log("FONT-WEIGHT: bold;", False, True)
    logFile.Log(" FONT-SIZE: 12px;", False, True)
    logFile.Log("LINE-HEIGHT: 14px;", False, True)
    logFile.Log("}", False, True)
    logFile.Log(".line {", False, True)
    logFile.Log("COLOR: black;", False, True)
    logFile.Log("FONT-FAMILY: Verdana, Arial, Geneva;", False, True)
    logFile.Log(" FONT-SIZE: 12px;", False, True)
    logFile.Log("LINE-HEIGHT: 14px;", False, True)
    logFile.Log("}", False, True)
    logFile.Log("</style>", False, True)
    logFile.Log("<BODY bgcolor=#D5D6D7 topmargin=0 leftmargin=0 rightmargin=0 marginheight=0 marginwidth=0>", False, True)
  End Sub

  Shared Function GetFilePath(webPartnerCode As String) As String
    Dim path As String
    ' For partner code ABC this gives GLocalPath followed by \Log\DTA\Publishing-ABC.html. The
    ' method is Shared, so callers can locate a partner's log without an instance.
    path = GGlobal.GBasicGBGlobal_definst.GB.GLocalPath & "\Log\DTA\" & "Publishing" & "-" & webPartnerCode & ".html"
    Return path
  End Function

  Sub AddLine(Note As String, message As String)
    Dim d As New GBDate
    ' Each row is stamped with the time it is written, not the time of the event it reports.
    d.Value = Now()
    logFile.Log("<TR>", False, True)
    logFile.Log("<TD width=""10"">&nbsp;</TD>", False, True)
    logFile.Log("<TD width=""161"" valign=""top""><SPAN class=line>" & d.DateTimeFormatString() & "</SPAN></TD>", False, True)
    ' The trailing &nbsp; keeps the cell from collapsing when Note is empty, as in the
    ' one-argument overload.
    logFile.Log("<TD width=""71"" valign=""top""><SPAN class=line>" & Note & "&nbsp;</SPAN></TD>", False, True)
    ' The message is inserted as is, so markup passed in, such as the font tags and BR from
    ' AddErrorLine, is rendered as HTML.
    logFile.Log("<TD width=""1301""><SPAN class=line>" & message & "&nbsp;</SPAN></TD>", False, True)
    logFile.Log("</TR>", False, True)
  End Sub

  Sub AddLine(message As String)
    AddLine("", message)
  End Sub

  Sub AddLineResult(resultOK As Boolean)
    If resultOK Then
      ' Only the success or failure caption is logged, with an empty note.
      AddLine("", GetMessage(GLogMaker.ELogMaker.ESuccess))
    Else
      AddLine("", GetMessage(GLogMaker.ELogMaker.EFailure))
    End If
  End Sub

  Sub AddContractLine(pc As GPartnerContract)
    ' The contract code goes in the date column on a coloured background, so it reads as a
    ' separator above that contract's rows.
    logFile.Log("<TR bgcolor=""#A4B3CA"">", False, True)
    logFile.Log("<TD width=""10"">&nbsp;</TD>", False, True)
    logFile.Log("<TD width=""161"" valign=""top""><SPAN class=line>" & pc.Contract_Code.Value & "</SPAN></TD>", False, True)
    logFile.Log("<TD width=""71"" valign=""top""><SPAN class=line>&nbsp;</SPAN></TD>", False, True)
    logFile.Log("<TD width=""1301""><SPAN class=line>&nbsp;</SPAN></TD>", False, True)
    logFile.Log("</TR>", False, True)
  End Sub


  Sub AddTableHead(webPartner As GPartner)
    ' The title reads as the caption, then " - Label (Code)".
    logFile.Log("<H3>" & GetMessage(GLogMaker.ELogMaker.ETitle) & " - " & webPartner.Label.Value & " (" & webPartner.Code.Value & ")</H3>", False, True)
    logFile.Log("<TABLE border=0 Width=""1547"" bgcolor=#D5D6D7 cellspacing=0 cellpadding=0 >", False, True)
    logFile.Log("<TR bgcolor=#5f7ba3>", False, True)
    logFile.Log("<TD width=""10"">&nbsp</TD>", False, True)
    logFile.Log("<TD width=""161""><SPAN class=head>" & GetMessage(GLogMaker.ELogMaker.EDate) & "</SPAN></TD>", False, True)
    logFile.Log("<TD width=""71""><SPAN class=head>" & GetMessage(GLogMaker.ELogMaker.ENote) & "</SPAN></TD>", False, True)
    logFile.Log("<TD width=""1301""><SPAN class=head>" & GetMessage(GLogMaker.ELogMaker.EMessage) & "</SPAN></TD>", False, True)
    logFile.Log("</TR>", False, True)
  End Sub


  Sub AddErrorLine(err As GError)
    Dim s As String
    s = err.message.Message
    If err.Info <> "" Then
      ' With Info x and MoreDetails y the text becomes the message, two spaces, [x], a line break,
      ' then [y].
      s &= "&nbsp;&nbsp;[" & err.Info & "]"
    End If
    If err.MoreDetails <> "" Then
      s &= "<BR>[" & err.MoreDetails & "]"
    End If
    ' Levels other than these two write no row.
    Select Case err.Level
      Case GBasic.GDeclaration.EErrorLevel.ELError
        AddLine("<font color=""#FF0000"">" & GetMessage(GLogMaker.ELogMaker.EError) & "</font>", "<font color=""#FF0000"">" & s & "</font>")
      Case GBasic.GDeclaration.EErrorLevel.EHSmallWarning
        AddLine(GetMessage(GLogMaker.ELogMaker.EWarning), s)
    End Select
  End Sub


  Sub Dispose()
    ' This closes the TABLE that AddTableHead opened.
    logFile.Log("</TABLE>", False, True)
    logFile.Log("</BODY>", False, True)
    logFile.Log("</HTML>", False, True)
    logFile.Dispose()
  End Sub


  ''' <summary>
  ''' Members take the values 0 to 7, and GetMessage passes them as message numbers, so reordering
  ''' them changes which caption is fetched.
  ''' </summary>
  Private Enum ELogMaker
    ETitle
    EDate
    ENote
    EMessage
    EError
    EWarning
    ESuccess
    EFailure
  End Enum

  Private Function GetMessage(code As GLogMaker.ELogMaker) As String
    ' Every caption is read from message group 3.
    Return GGDTAPublish.MMessage.FindMessage(3, CShort(code))
  End Function

End Class
