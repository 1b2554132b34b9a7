''' <summary>
''' The masked text box of the forms. Without a mask it is a text box whose input is upper-cased
''' unless UpperLower, limited by MaxLength. With a mask, each position of the mask is either a
''' literal, shown as it is and skipped when typing, or a placeholder that takes one character of
''' its kind; a free placeholder shows a space, so an untouched "##/##/####" reads "  /  /    ".
''' Placeholders: # 0 9 a digit, A a alphanumeric, ? a letter, &amp; C any character; &gt; and &lt;
''' upper- or lower-case what follows; \ makes the next character a literal; / and : are the date
''' and time separators of the culture. Change is raised on every change of the text.
''' </summary>
Public Class GMask
    Inherits TextBox
    Implements System.ComponentModel.ISupportInitialize

    Public Event Change(ByVal sender As Object, ByVal e As EventArgs)

    Private mMask As String = ""
    ' One entry per position of the shown text: the placeholder, or Nothing for a literal.
    Private mSlots As New List(Of String)
    Private mLiterals As String = ""
    Private mUpperLower As Boolean = True
    Private mGEnabled As Boolean = True
    Private mPromptInclude As Boolean
    Private mInitializing As Boolean

    ''' <summary>
    ''' The designer's settings between BeginInit and EndInit raise no Change.
    ''' </summary>
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        mInitializing = True
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        mInitializing = False
    End Sub

    ''' <summary>
    ''' Whether the text may hold lower case; False upper-cases all input.
    ''' </summary>
    Public Property UpperLower() As Boolean
        Get
            Return mUpperLower
        End Get
        Set(ByVal value As Boolean)
            mUpperLower = value
            CharacterCasing = If(value, Windows.Forms.CharacterCasing.Normal, Windows.Forms.CharacterCasing.Upper)
        End Set
    End Property

    ''' <summary>
    ''' Whether Text holds the free placeholders (as spaces); False leaves them out. Either way a
    ''' mask of placeholders alone in which nothing was typed reads "".
    ''' </summary>
    Public Property PromptInclude() As Boolean
        Get
            Return mPromptInclude
        End Get
        Set(ByVal value As Boolean)
            mPromptInclude = value
        End Set
    End Property

    ''' <summary>
    ''' Editable or not; a disabled field shows the colour of a form.
    ''' </summary>
    Public Property GEnabled() As Boolean
        Get
            Return mGEnabled
        End Get
        Set(ByVal value As Boolean)
            mGEnabled = value
            Enabled = value
            BackColor = If(value, SystemColors.Window, SystemColors.Control)
        End Set
    End Property

    Public Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal value As Boolean)
            Font = New Font(Font, If(value, Font.Style Or FontStyle.Bold, Font.Style And Not FontStyle.Bold))
        End Set
    End Property

    Public Property FontSize() As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal value As Single)
            Font = New Font(Font.FontFamily, value, Font.Style)
        End Set
    End Property

    ''' <summary>
    ''' The password character as a string; an empty string shows the text.
    ''' </summary>
    Public Shadows Property PasswordChar() As String
        Get
            Return If(MyBase.PasswordChar = Chr(0), "", CStr(MyBase.PasswordChar))
        End Get
        Set(ByVal value As String)
            MyBase.PasswordChar = If(String.IsNullOrEmpty(value), Chr(0), value.Chars(0))
        End Set
    End Property

    Public Property Mask() As String
        Get
            Return mMask
        End Get
        Set(ByVal value As String)
            Dim old As String = Text
            mMask = If(value, "")
            ParseMask()
            Text = old
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            If mSlots.Count = 0 Then Return MyBase.Text
            If mPromptInclude Then Return If(Trim(MyBase.Text) = "", "", MyBase.Text)
            Dim chars As New System.Text.StringBuilder
            For i As Integer = 0 To MyBase.Text.Length - 1
                If i >= mSlots.Count OrElse mSlots(i) Is Nothing OrElse MyBase.Text.Chars(i) <> " "c Then chars.Append(MyBase.Text.Chars(i))
            Next
            Return chars.ToString()
        End Get
        Set(ByVal value As String)
            If mSlots.Count > 0 Then value = Format(value)
            MyBase.Text = value
        End Set
    End Property

    Private Sub ParseMask()
        mSlots.Clear()
        Dim literals As New System.Text.StringBuilder
        Dim casing As String = ""
        Dim i As Integer = 0
        While i < mMask.Length
            Dim c As Char = mMask.Chars(i)
            Select Case c
                Case ">"c, "<"c
                    casing = c
                Case "\"c
                    i += 1
                    If i < mMask.Length Then
                        mSlots.Add(Nothing)
                        literals.Append(mMask.Chars(i))
                    End If
                Case "#"c, "0"c, "9"c, "A"c, "a"c, "?"c, "&"c, "C"c
                    mSlots.Add(c & casing)
                    literals.Append(" "c)
                Case Else
                    mSlots.Add(Nothing)
                    literals.Append(Separator(c))
            End Select
            i += 1
        End While
        mLiterals = literals.ToString()
    End Sub

    Private Shared Function Separator(ByVal c As Char) As String
        Dim info As Globalization.DateTimeFormatInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
        If c = "/"c AndAlso info.DateSeparator.Length = 1 Then Return info.DateSeparator
        If c = ":"c AndAlso info.TimeSeparator.Length = 1 Then Return info.TimeSeparator
        Return c
    End Function

    ''' <summary>
    ''' c as placeholder Slot takes it (cased), or Nothing when it does not fit.
    ''' </summary>
    Private Function Accept(ByVal Slot As String, ByVal c As Char) As String
        Dim fits As Boolean
        Select Case Slot.Chars(0)
            Case "#"c, "0"c, "9"c
                fits = Char.IsDigit(c)
            Case "A"c, "a"c
                fits = Char.IsLetterOrDigit(c)
            Case "?"c
                fits = Char.IsLetter(c)
            Case Else
                fits = Not Char.IsControl(c)
        End Select
        If Not fits Then Return Nothing
        If Slot.EndsWith(">") OrElse Not mUpperLower Then Return Char.ToUpper(c)
        If Slot.EndsWith("<") Then Return Char.ToLower(c)
        Return c
    End Function

    ''' <summary>
    ''' Value laid into the mask: literals are put in place (and taken from Value where it has
    ''' them), each placeholder takes the next fitting character; a space leaves a placeholder
    ''' free, other characters that do not fit are dropped.
    ''' </summary>
    Private Function Format(ByVal Value As String) As String
        Dim result As Char() = mLiterals.ToCharArray()
        Dim k As Integer = 0
        Value = If(Value, "")
        For i As Integer = 0 To mSlots.Count - 1
            If mSlots(i) Is Nothing Then
                If k < Value.Length AndAlso Value.Chars(k) = result(i) Then k += 1
                Continue For
            End If
            While k < Value.Length
                Dim c As Char = Value.Chars(k)
                k += 1
                If c = " "c Then Exit While
                Dim accepted As String = Accept(mSlots(i), c)
                If accepted IsNot Nothing Then
                    result(i) = accepted.Chars(0)
                    Exit While
                End If
            End While
        Next
        Return New String(result)
    End Function

    Private Function NextSlot(ByVal Position As Integer) As Integer
        While Position < mSlots.Count AndAlso mSlots(Position) Is Nothing
            Position += 1
        End While
        Return Position
    End Function

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If e.Handled OrElse mSlots.Count = 0 Then Return
        e.Handled = True
        Dim chars As Char() = MyBase.Text.PadRight(mSlots.Count).ToCharArray()
        Dim position As Integer = SelectionStart
        If e.KeyChar = ChrW(Keys.Back) Then
            ' Back frees the placeholder before the caret.
            position -= 1
            While position >= 0 AndAlso mSlots(position) Is Nothing
                position -= 1
            End While
            If position < 0 Then Return
            chars(position) = " "c
            MyBase.Text = New String(chars)
            SelectionStart = position
            Return
        End If
        If Char.IsControl(e.KeyChar) Then
            e.Handled = False
            Return
        End If
        ' A caret in the blank after the last character typed (a click there) types after it.
        Dim last As Integer = mSlots.Count - 1
        While last >= 0 AndAlso (mSlots(last) Is Nothing OrElse chars(last) = " "c)
            last -= 1
        End While
        position = NextSlot(Math.Min(position, last + 1))
        If position >= mSlots.Count Then Return
        Dim accepted As String = Accept(mSlots(position), e.KeyChar)
        If accepted Is Nothing Then Return
        chars(position) = accepted.Chars(0)
        MyBase.Text = New String(chars)
        SelectionStart = NextSlot(position + 1)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If mSlots.Count > 0 AndAlso e.KeyCode = Keys.Delete Then
            ' Delete frees the placeholders selected, or the one at the caret.
            Dim chars As Char() = MyBase.Text.PadRight(mSlots.Count).ToCharArray()
            Dim start As Integer = SelectionStart
            Dim last As Integer = Math.Max(start, start + SelectionLength - 1)
            For i As Integer = start To Math.Min(last, mSlots.Count - 1)
                If mSlots(i) IsNot Nothing Then chars(i) = " "c
            Next
            MyBase.Text = New String(chars)
            SelectionStart = start
            e.Handled = True
        End If
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        If Not mInitializing Then RaiseEvent Change(Me, EventArgs.Empty)
    End Sub

End Class
