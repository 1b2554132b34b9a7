Public Class frmShow
    ''' <summary>
    ''' ReadKC's result: NoKC when the read throws, SameKC when chip id and serial number match the
    ''' carrier already held in _currentKC, and OK when a different carrier was read and stored.
    ''' </summary>
    Public Enum EReadKC
        NoKC
        SameKC
        OK
    End Enum
    ''' <summary>
    ''' Chooses what OnPaint draws under the date line: a rotating welcome message, the single text
    ''' in _messageValue, or the selected permission with its counter.
    ''' </summary>
    Public Enum ShowState
        Welcome
        Message
        Permission
    End Enum

    ''' <summary>
    ''' Escape closes the form, and FormClosed then restores the mouse pointer and disposes bllkd.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (eventArgs.KeyCode = System.Windows.Forms.Keys.Escape) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' ClientSize is fixed at 800x600 before InitRects and InitFonts because every band is scaled
    ''' by TransformY from the client height; in full screen the bands use whatever size the form
    ''' has at Load.
    ''' </summary>
    Private Sub frmNew_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.KDReader)
        Me.Text = GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.KDReader)

        ' With user painting and double buffering, the Invalidate on every tick redraws the whole
        ' client area through OnPaint without flicker.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        Me.UpdateStyles()

        If Not _FullScreen Then
            Me.ClientSize = New Size(800, 600)
        End If

        Me.InitRects()
        Me.InitFonts()

        ' With layout None the picture is drawn at its own size from the top-left corner, not
        ' stretched to the scaled bands.
        Me.BackgroundImageLayout = ImageLayout.None

        ' The first call loads a picture whenever the list is non-empty, because BackgroundImage
        ' is still Nothing.
        Me.SelectNextbackgroundImage()

    End Sub

    ''' <summary>
    ''' Moves on only when no picture is shown yet or when more than _PictureTime seconds have
    ''' passed since the last change. For example, with _PictureTime 5, a call 4.9 s after the
    ''' change does nothing and one at 5.1 s advances.
    ''' </summary>
    Private Sub SelectNextbackgroundImage()
        If (_WelcomePictures.Count = 0) Then Return
        If (Me.BackgroundImage Is Nothing) OrElse (DateTime.Now.Subtract(Me._dtLastBackgroundImage).TotalMilliseconds > _PictureTime * 1000) Then
            _indexBackground += 1
            ' Past the last picture, InitWelcomePictureList runs again and the index restarts at
            ' 0. If the list is then empty, the current image is kept.
            If (_indexBackground >= _WelcomePictures.Count) Then
                InitWelcomePictureList()
                If (_WelcomePictures.Count = 0) Then Return
                _indexBackground = 0
            End If
            Me._dtLastBackgroundImage = DateTime.Now

            ' Changing picture also switches the welcome message and moves its band, so both
            ' change together.
            Me.SelectNextWelcomeMessage()

            Dim sPicture As String = _WelcomePictures.Item(_indexBackground)

            Try
                ' The previous image is disposed after the swap unless it is _BackgroundPicture,
                ' which DoTimer puts back for every card and which must stay usable. If loading
                ' throws, the old image stays and the error is traced.
                Dim oldImage As Image = Me.BackgroundImage
                Me.BackgroundImage = CType(SelraLia.Tool.BitmapFromFile(sPicture), Image)
                If (oldImage IsNot Nothing) AndAlso (oldImage IsNot _BackgroundPicture) Then oldImage.Dispose()
            Catch ex As Exception
                WriteTrace(SelraLia.TraceLevel.Error, "Error Setting BackgroundImage <{0}> : {1}", sPicture, ex)
            End Try

        End If
    End Sub

    Private Sub frmShow_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Card reading starts only once the form is visible, because the timer is started here
        ' rather than in Load.
        Me.tmrMain.Start()
        Me.BackColor = _BackgroundColor

        If _FullScreen Then
            ShowMousePointer(False)
        End If

        _showState = ShowState.Welcome
    End Sub


    Private Sub tmrMain_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrMain.Tick
        'Tick event of the timer
        If Me._insideTimer Then Exit Sub
        ' A Tick that arrives while DoTimer is still running returns at once, so DoTimer never
        ' nests. The Finally clears the flag even if DoTimer throws.
        Me._insideTimer = True
        Try
            Me.DoTimer()

            ' Invalidating on every tick repaints the clock, the message rotation and the
            ' permission cycling even when the state does not change.
            Me.Invalidate()

        Finally
            Me._insideTimer = False
        End Try
    End Sub

    ''' <summary>
    ''' This is the time the current card was first read; permission cycling counts whole delays
    ''' from it.
    ''' </summary>
    Private _dtLastKeycard As Date
    ''' <summary>
    ''' Set once every permission has had its delay. After that, a removed card sends the display
    ''' back to Welcome.
    ''' </summary>
    Private _allPermissionsShown As Boolean
    Private _dtLastBackgroundImage As Date
    Private _dtLastWelcomeMessage As Date
    Private _currentKC As GKDLibCS.RFDataCarrier
    ''' <summary>
    ''' This is the index into _permissions that OnPaint draws in Permission state. It is -1 until a
    ''' card with permissions is read.
    ''' </summary>
    Private _selectedPermission As Integer = -1
    Private _permissions As New List(Of PermissionData)
    ''' <summary>
    ''' Both indices start at -1 so that the first advance gives 0.
    ''' </summary>
    Private _indexBackground As Integer = -1
    Private _indexMessage As Integer = -1

    Private _fonts() As Font

    ''' <summary>
    ''' Because it starts at Date's minimum value, the first tick checks for incoming data
    ''' immediately; afterwards the check runs at most every 10 s.
    ''' </summary>
    Private _dtCheckDG As Date
    Private _insideTimer As Boolean
    Private _showState As ShowState
    Private _messageValue As String
    Private _messageLocation As PointF


    ''' <summary>
    ''' These screen bands are computed by InitRects in client pixels, already scaled by TransformY.
    ''' </summary>
    Private RcTicket As RectangleF
    Private RcValidity As RectangleF
    Private RcLastUsage As RectangleF
    Private RcConso As RectangleF
    Private RcAnnounceOther As RectangleF
    Private RcDateTime As RectangleF
    Private RcMessage As RectangleF
    Private RcWelcome As RectangleF

    Private Sub DoTimer()
        'Try to read KC
        Dim res As EReadKC

        ' While data is pending, the card is dropped, so the next read of the same card counts as
        ' OK. Each Refresh paints the message synchronously before the blocking receive or wait.
        If Date.Now.Subtract(Me._dtCheckDG).TotalSeconds > 10 Then
            Me._dtCheckDG = Date.Now
            Dim bremovable As Boolean = Trans.IsDataToReceiveRemovable()
            If bremovable OrElse Trans.IsDataToReceiveWorktrans Then
                Me._currentKC = Nothing
                Me.DisplayMessage(GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.msgReceiveData))
                Me.Refresh()
                Trans.ReceiveData()
                If bremovable Then
                    Me.DisplayMessage(GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.msgRemoveUsbKey))
                    Me.Refresh()
                    Trans.WaitDriveIsRemoved(30)

                End If
                Me._showState = ShowState.Welcome
                Return

            End If

        End If

        ' OK starts a new card on _BackgroundPicture with index 0, or shows the no-pass message
        ' when it has no permissions. SameKC, or a removed card whose permissions were not all
        ' shown, keeps cycling. Everything else falls through to Welcome.
        res = Me.ReadKC()
        If res = EReadKC.OK Then
            'Read the KC permissions
            Me.BackgroundImage = _BackgroundPicture
            Me._dtLastKeycard = DateTime.Now
            Me._allPermissionsShown = False
            Me._permissions = Read.ReadPermissions(Me._currentKC)
            If Me._permissions.Count = 0 Then
                Me.DisplayMessage(GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.ENoSkiPass))
                Return
            End If
            Me._selectedPermission = 0
            Me._showState = ShowState.Permission
            Return
        ElseIf res = EReadKC.SameKC Or (Me._currentKC IsNot Nothing And Not Me._allPermissionsShown) Then
            'Loop permission
            Dim nbPermissionsShown As Integer = Math.Floor(DateTime.Now.Subtract(Me._dtLastKeycard).TotalMilliseconds / (_PermissionDelay * 1000))
            ' nbPermissionsShown counts whole delays. For example, with _PermissionDelay 3 and
            ' three permissions: at 7.5 s it is 2, so index 2; at 9.2 s it is 3, which is at least
            ' Count, so all are shown and index 3 mod 3 = 0 restarts the cycle. With no
            ' permissions, the message counts as shown after one delay.
            If Me._permissions.Count = 0 Then
                Me._allPermissionsShown = (nbPermissionsShown > 0)
            ElseIf nbPermissionsShown >= Me._permissions.Count Then
                Me._allPermissionsShown = True
                Me._selectedPermission = (nbPermissionsShown Mod Me._permissions.Count)
            Else
                Me._selectedPermission = nbPermissionsShown
            End If
            ' While the same card stays on the reader, cycling goes on indefinitely. A removed
            ' card stays displayed only until every permission has had its turn.
            If (res = EReadKC.SameKC) Or Not Me._allPermissionsShown Then Return
        End If

        'Kc removed or no permission
        Me._currentKC = Nothing
        ' Reached with no card, or with a removed card whose permissions were all shown.
        Me._showState = ShowState.Welcome
        Me.SelectNextbackgroundImage()

    End Sub

    Private Function ReadKC() As EReadKC
        Dim kc As GKDLibCS.RFDataCarrier
        Try
            kc = bllkd.ReadDataCarrier(GKDLibCS.ReadingUnit.ReadingUnitFront, GKDLibCS.ReadFlags.IsChecksumValid)

        Catch ex As GKDLibCS.BLLException
            ' Every exception from the read gives NoKC and leaves _currentKC untouched, so DoTimer
            ' decides whether a removed card is still displayed.
            If ex.BllError = GKDLibCS.BLLError.NoRFDataCarrierFound Then
                Return EReadKC.NoKC
            Else
                Return EReadKC.NoKC
            End If
        Catch ex As Exception
            Return EReadKC.NoKC
        End Try

        'Kc read
        'Check if the kc has been already read
        If (Me._currentKC IsNot Nothing) AndAlso ((Me._currentKC.Descriptor.ChipId = kc.Descriptor.ChipId) And (Me._currentKC.Descriptor.SerialNumber = kc.Descriptor.SerialNumber)) Then
            Return EReadKC.SameKC
        End If
        Me._currentKC = kc
        Return EReadKC.OK

    End Function

    Private Function TransformY(ByVal value As Integer) As Single
        ' Design coordinates assume a 600-pixel-high client. For example, at a height of 1080, y =
        ' 300 maps to 300 * 1080 / 600 = 540.
        If (Me.ClientSize.Height = 600) Then Return value
        Return value * Me.ClientSize.Height / 600
    End Function

    Private Function MkRect(ByVal yStart As Integer, ByVal yEnd As Integer) As RectangleF
        ' The band spans the full width. Its height is the transformed difference, which scales
        ' the same as its top.
        Return New RectangleF(0.0F, Me.TransformY(yStart), Me.ClientSize.Width, Me.TransformY(yEnd - yStart))
    End Function

    Private Function MkRectWithXOffset(ByVal yStart As Integer, ByVal yEnd As Integer, ByVal xoffset As Integer) As RectangleF
        ' This is the same scaled band, starting at xoffset, with the width reduced by that
        ' amount.
        Return New RectangleF(xoffset, Me.TransformY(yStart), Me.ClientSize.Width - xoffset, Me.TransformY(yEnd - yStart))
    End Function

    Private Sub InitFonts()
        ' Sizes run from largest to smallest. ChooseFont relies on this order to return the
        ' largest font that fits, and _biggestFont and _smallestFont take the two ends.
        Me._fonts = New Font() {
        New Font(_FontFace, 36, FontStyle.Bold), _
         New Font(_FontFace, 28, FontStyle.Bold), _
         New Font(_FontFace, 24, FontStyle.Bold), _
         New Font(_FontFace, 20, FontStyle.Bold), _
         New Font(_FontFace, 18, FontStyle.Bold), _
         New Font(_FontFace, 16, FontStyle.Bold), _
         New Font(_FontFace, 12, FontStyle.Bold)}
    End Sub

    Private ReadOnly Property _smallestFont() As Font
        Get
            Return Me._fonts(Me._fonts.Length - 1)
        End Get
    End Property
    Private ReadOnly Property _biggestFont() As Font
        Get
            Return Me._fonts(0)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first, and so largest, font whose line height fits rc, that is no taller than
    ''' maxFont, and whose measured text fits rc in both width and height. If none fits, it returns
    ''' the smallest font even though the text overflows.
    ''' </summary>
    Private Function ChooseFont(ByVal gr As Graphics, ByVal s As String, ByVal rc As RectangleF, ByVal maxFont As Font) As Font
        If (String.IsNullOrEmpty(s)) Then Return Me._smallestFont

        For Each ft As Font In Me._fonts
            If ft.Height > rc.Height Then Continue For
            If (maxFont IsNot Nothing) AndAlso (ft.Height > maxFont.Height) Then Continue For

            Dim sz As SizeF = gr.MeasureString(s, ft)
            If sz.Height <= rc.Height AndAlso sz.Width <= rc.Width Then _
                Return ft
        Next
        Return Me._smallestFont
    End Function

    ''' <summary>
    ''' maxFont is passed through each text, so it can only shrink, and the result fits every
    ''' non-empty text. For example, if the first text fits at 28 and the second only at 20, the
    ''' result is 20. A null or empty array returns the cap.
    ''' </summary>
    Private Function ChooseFont(ByVal gr As Graphics, ByVal texts() As String, ByVal rc As RectangleF, ByVal maxFont As Font) As Font
        If maxFont Is Nothing Then maxFont = Me._biggestFont
        If (texts Is Nothing) OrElse (texts.Length = 0) Then Return maxFont

        For Each txt As String In texts
            If (String.IsNullOrEmpty(txt)) Then Continue For
            maxFont = Me.ChooseFont(gr, txt, rc, maxFont)
        Next
        Return maxFont

    End Function


    Private ReadOnly Property AlignCenter() As StringFormat
        Get
            ' Each get builds a new StringFormat, which the caller must dispose.
            Return Me.MkStringFormat(StringAlignment.Center, StringAlignment.Center)
        End Get
    End Property

    Private Function MkStringFormat(ByVal alignment As StringAlignment, ByVal lineAlignment As StringAlignment) As StringFormat
        Dim strFormat As New StringFormat
        strFormat.Alignment = alignment
        strFormat.LineAlignment = lineAlignment
        Return strFormat


    End Function

    Private Sub DrawString(ByVal gr As Graphics, ByVal s As String, ByVal brush As Brush, ByVal rc As RectangleF, ByVal alignment As StringAlignment, ByVal lineAlignment As StringAlignment)
        If String.IsNullOrEmpty(s) Then Return
        ' The font is the largest that fits this single string in rc.
        Dim selectedFont As Font = Me.ChooseFont(gr, s, rc, Nothing)
        Me.DrawString(gr, s, selectedFont, brush, rc, alignment, lineAlignment)

    End Sub

    Private Sub DrawString(ByVal gr As Graphics, ByVal s As String, ByVal ft As Font, ByVal brush As Brush, ByVal rc As RectangleF, ByVal alignment As StringAlignment, ByVal lineAlignment As StringAlignment)
        If String.IsNullOrEmpty(s) Then Return
        Using strFormat As StringFormat = Me.MkStringFormat(alignment, lineAlignment)

            gr.DrawString(s, ft, brush, rc, strFormat)
        End Using
    End Sub

    Private Sub DrawStringWithBackground(ByVal gr As Graphics, ByVal s As String, ByVal foreBrush As Brush, ByVal backColor As Color, ByVal rc As RectangleF, ByVal alignment As StringAlignment, ByVal lineAlignment As StringAlignment)
        If String.IsNullOrEmpty(s) Then Return
        Dim ft As Font = Me.ChooseFont(gr, s, rc, Nothing)

        ' A Transparent color skips the fill. The box has the measured text size and is always
        ' centred in rc, so it sits behind the text when both alignments are Center, as in the
        ' calls shown.
        If backColor <> Color.Transparent Then
            Dim textSize As SizeF = gr.MeasureString(s, ft)
            Using backBrush As Brush = New SolidBrush(backColor)
                gr.FillRectangle(backBrush, Me.CenterRectangleF(rc, textSize))
            End Using
        End If

        Using strFormat As StringFormat = Me.MkStringFormat(alignment, lineAlignment)

            gr.DrawString(s, ft, foreBrush, rc, strFormat)
        End Using
    End Sub

    Private Function CenterRectangleF(ByVal rc As RectangleF, ByVal siz As SizeF) As RectangleF
        ' For example, rc at top 200 with size 800x100 and siz 300x40 gives (250, 230, 300, 40). A
        ' larger siz gives negative offsets and overflows evenly on both sides.
        Dim xOffset As Single = (rc.Width - siz.Width) / 2
        Dim yOffset As Single = (rc.Height - siz.Height) / 2
        Return New RectangleF(rc.Left + xOffset, rc.Top + yOffset, siz.Width, siz.Height)
    End Function

    Private Sub DrawStrings(ByVal gr As Graphics, ByVal texts() As String, ByVal brush As Brush, ByVal rc As RectangleF, ByVal alignment As StringAlignment)
        ' All lines share one font, chosen for the height of one equal band. The lines are then
        ' stacked at that font's height and the block is centred vertically in rc.
        If (texts Is Nothing) OrElse (texts.Length = 0) Then Return
        Dim nbLines As Integer = texts.Length
        Dim rcs() As RectangleF = Me.DivideRectHorizontally(rc, nbLines)

        'Determine the highest size for the the highest font
        Dim highestFont As Font = Me.ChooseFont(gr, texts, rcs(0), Nothing)
        ' If even the chosen font is too tall, trailing texts are dropped. For example, with rc
        ' height 100, four texts and a smallest font 30 high: 120 > 100, so nbLines = 3, a 90-high
        ' block is drawn, and the fourth text is not shown.
        If highestFont.Height * nbLines > rc.Height Then
            nbLines = CInt(Math.Floor(rc.Height / highestFont.Height))
            If nbLines = 0 Then nbLines = 1
        End If
        Dim siz As SizeF = New SizeF(rc.Width, highestFont.Height * nbLines)

        'Center the rect
        rcs = Me.DivideRectHorizontally(Me.CenterRectangleF(rc, siz), nbLines)

        For n As Integer = 0 To nbLines - 1
            Me.DrawString(gr, texts(n), highestFont, brush, rcs(n), alignment, StringAlignment.Center)
        Next

    End Sub


    Private Sub DrawMainPermission(ByVal gr As Graphics, ByVal pdata As PermissionData)
        ' Draws the ticket lines, the validity in the OK or bad brush according to IsValid, and
        ' the last usage. For a valid permission it also draws the Conso names and values in two
        ' columns.
        Me.DrawStrings(gr, pdata.MainAndLinkTickets, _brushPermission, RcTicket, StringAlignment.Center)

        Dim brushValidity As Brush
        If pdata.IsValid Then
            brushValidity = _brushValidityOk
        Else
            brushValidity = _brushValidityBad
        End If
        Me.DrawString(gr, pdata.strValidity, brushValidity, RcValidity, StringAlignment.Center, StringAlignment.Center)
        Me.DrawString(gr, pdata.strLastUsage, _brushPermission, RcLastUsage, StringAlignment.Center, StringAlignment.Center)

        If pdata.IsValid AndAlso Not pdata.Conso Is Nothing AndAlso pdata.Conso.Count > 0 Then
            ' The names get 75% of the width and the values the rest; for example, 800 pixels
            ' split into 600 and 200. Each column picks its font separately, so the two sizes can
            ' differ.
            Dim rcConsos() As RectangleF = Me.DivideRectVertically(RcConso, 0.75)
            Dim linkNames(pdata.Conso.Count - 1) As String
            Dim linkValues(pdata.Conso.Count - 1) As String
            For n As Integer = 0 To pdata.Conso.Count - 1
                linkNames(n) = pdata.Conso(n).Name
                linkValues(n) = pdata.Conso(n).Value
            Next
            Me.DrawStrings(gr, linkNames, _brushPermission, rcConsos(0), StringAlignment.Near)
            Me.DrawStrings(gr, linkValues, _brushPermission, rcConsos(1), StringAlignment.Near)

        End If

    End Sub

    Private Sub DrawOtherPermissions(ByVal gr As Graphics)
        If Me._permissions Is Nothing Then Return
        ' The counter appears only with two or more permissions and is 1-based: index 1 of 3 reads
        ' as the message followed by " 2 / 3".
        If Me._permissions.Count < 2 Then Return
        Dim sText As String = GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.msgPermission) & String.Format(" {0} / {1}", Me._selectedPermission + 1, Me._permissions.Count)
        Me.DrawString(gr, sText, _brushPermission, Me.RcAnnounceOther, StringAlignment.Center, StringAlignment.Center)

    End Sub
    Private Sub DrawWelcomeMessage(ByVal gr As Graphics)
        If _WelcomeMessages.Count = 0 Then Return

        ' Rotation is driven from painting. The first paint always advances from -1 to 0 because
        ' _dtLastWelcomeMessage starts at Date's minimum value.
        If Date.Now.Subtract(Me._dtLastWelcomeMessage).TotalMilliseconds > _WelcomeMessageTime * 1000 Then Me.SelectNextWelcomeMessage()

        Me.DrawStringWithBackground(gr, _WelcomeMessages.Item(_indexMessage), _brushWelcomeMessage, _backColorWelcomeMessage, RcWelcome, StringAlignment.Center, StringAlignment.Center)

    End Sub

    Private Sub SelectNextWelcomeMessage()
        If _WelcomeMessages.Count = 0 Then Return

        ' A new random band is chosen before the index wraps. With three messages the index goes
        ' -1, 0, 1, 2, 0.
        GenerateRectWelcome()


        Me._indexMessage = (Me._indexMessage + 1) Mod _WelcomeMessages.Count
        Me._dtLastWelcomeMessage = Date.Now

    End Sub

    Private _random As New Random

    ''' <summary>
    ''' The bands of the screen between the design y positions of GUIKDReader.ini.
    ''' </summary>
    Private Sub InitRects()
        ' Each band runs from its own design y to the next one, so the Y values must increase in
        ' this order.
        Me.RcTicket = Me.MkRect(YTicket, YValidity)
        Me.RcValidity = Me.MkRect(YValidity, YLastUsage)
        Me.RcLastUsage = Me.MkRect(YLastUsage, YConso)
        Me.RcConso = Me.MkRect(YConso, YAnnounceOther)
        Me.RcAnnounceOther = Me.MkRect(YAnnounceOther, YDateTime)
        Me.RcDateTime = Me.MkRect(YDateTime, YMaxValue)
        Me.RcMessage = Me.MkRect(YMessage, YMessage + HMessage)
        Me.GenerateRectWelcome()
    End Sub

    ''' <summary>
    ''' Each welcome message gets a band of height HMessage at a random place above the date.
    ''' </summary>
    Private Sub GenerateRectWelcome()
        ' Random.Next excludes its upper bound. For example, with YDateTime 550 and HMessage 80,
        ' yStart is 0 to 469, so the band ends above the date. Math.Max keeps the bound at least
        ' 1, giving 0 when HMessage is not smaller than YDateTime.
        Dim yStart As Integer = Me._random.Next(0, Math.Max(1, YDateTime - HMessage))
        Me.RcWelcome = Me.MkRect(yStart, yStart + HMessage)
    End Sub

    Private Sub DisplayMessage(ByVal msg As String)
        ' Only the text and the state are stored. The message appears on the next Invalidate, or
        ' at once where DoTimer calls Refresh.
        Me._messageValue = msg
        Me._showState = ShowState.Message
    End Sub

    ''' <summary>
    ''' nb bands of equal height, one under the other.
    ''' </summary>
    Private Function DivideRectHorizontally(ByVal rc As RectangleF, ByVal nb As Integer) As RectangleF()
        ' For example, rc at top 100 with height 90 and nb 3 gives tops 100, 130 and 160, each 30
        ' high.
        Dim rcs(nb - 1) As RectangleF
        Dim h As Single = rc.Height / nb
        For n As Integer = 0 To nb - 1
            rcs(n) = New RectangleF(rc.Left, rc.Top + n * h, rc.Width, h)
        Next
        Return rcs
    End Function

    ''' <summary>
    ''' Two columns: the first takes ratio of the width, the second the rest.
    ''' </summary>
    Private Function DivideRectVertically(ByVal rc As RectangleF, ByVal ratio As Single) As RectangleF()
        Dim w As Single = rc.Width * ratio
        Return New RectangleF() {New RectangleF(rc.Left, rc.Top, w, rc.Height), New RectangleF(rc.Left + w, rc.Top, rc.Width - w, rc.Height)}
    End Function

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim gr As Graphics
        ' The Graphics from e belongs to the caller. One made with CreateGraphics is disposed at
        ' the end.
        If e IsNot Nothing Then
            gr = e.Graphics
        Else
            gr = Me.CreateGraphics()
        End If

        Dim sDateFormat As String = "dddd d MMMM yyyy  HH:mm"

        ' When either connection flag is false, the two spaces in the date line become " - ".
        If Not IsDtaConnected Or Not GSL.IsConnected Then sDateFormat = "dddd d MMMM yyyy - HH:mm"
        Me.DrawStringWithBackground(gr, Date.Now.ToString(sDateFormat), GGlobal._brushDateTime, _backColorDateTime, Me.RcDateTime, StringAlignment.Center, StringAlignment.Center)

        Select Case Me._showState
            Case ShowState.Welcome : Me.DrawWelcomeMessage(gr)
            Case ShowState.Message : Me.DrawString(gr, Me._messageValue, _brushMessage, Me.RcMessage, StringAlignment.Center, StringAlignment.Center)
            ' Indexing is valid because DoTimer enters Permission state only after setting index 0
            ' on a non-empty list.
            Case ShowState.Permission : Me.DrawMainPermission(gr, Me._permissions(Me._selectedPermission)) : Me.DrawOtherPermissions(gr)
        End Select

        If e Is Nothing Then gr.Dispose()

    End Sub

    Private Sub frmShow_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        ' A right click closes the form like Escape does.
        If (e.Button = Windows.Forms.MouseButtons.Right) Then Me.Close()

    End Sub

    Private Sub frmShow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Restores the pointer hidden in Shown and releases bllkd.
        If _FullScreen Then
            ShowMousePointer(True)
        End If

        If Not bllkd Is Nothing Then bllkd.Dispose()
    End Sub
End Class
