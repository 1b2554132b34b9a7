''' <summary>
''' The numeric text box of the forms. It takes digits, one decimal separator of the culture and,
''' when Negative, a leading minus. On leaving the field and on every assignment of Text, the value
''' is shown through ViewFormat (a .NET format such as "##,##0.0#"; empty shows the number as it
''' is); an empty field stays empty when GAllowEmpty, else it becomes 0. Text given in the
''' invariant form (as Str writes it) is read too. Change is raised on every change of the text.
''' </summary>
Public Class GNumeric
    Inherits TextBox
    Implements System.ComponentModel.ISupportInitialize

    Public Class ChangeEventArgs
        Inherits EventArgs
    End Class

    Public Event Change(ByVal sender As Object, ByVal e As ChangeEventArgs)

    Private mViewFormat As String = ""
    Private mNegative As Boolean
    Private mGAllowEmpty As Boolean
    Private mGEnabled As Boolean = True
    Private mInitializing As Boolean

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        mInitializing = True
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        mInitializing = False
    End Sub

    Public Property ViewFormat() As String
        Get
            Return mViewFormat
        End Get
        Set(ByVal value As String)
            mViewFormat = If(value, "")
            If MyBase.Text <> "" Then Text = MyBase.Text
        End Set
    End Property

    Public Property Negative() As Boolean
        Get
            Return mNegative
        End Get
        Set(ByVal value As Boolean)
            mNegative = value
        End Set
    End Property

    Public Property GAllowEmpty() As Boolean
        Get
            Return mGAllowEmpty
        End Get
        Set(ByVal value As Boolean)
            mGAllowEmpty = value
        End Set
    End Property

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

    Public Property FontSize() As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal value As Single)
            Font = New Font(Font.FontFamily, value, Font.Style)
        End Set
    End Property

    ''' <summary>
    ''' The number of the field (in the current culture, without the ViewFormat that shows it), or
    ''' "" when the field is empty; the callers read it with CDbl, Val or IsNumeric. The control
    ''' itself keeps the text it shows.
    ''' </summary>
    Public Shadows Property Text() As String
        Get
            Dim number As Double
            If Not ReadNumber(MyBase.Text, number) Then Return MyBase.Text.Trim()
            Return number.ToString(Globalization.CultureInfo.CurrentCulture)
        End Get
        Set(ByVal value As String)
            MyBase.Text = Format(value)
        End Set
    End Property

    ''' <summary>
    ''' The number of a text typed, given (also in the invariant form) or shown through ViewFormat
    ''' (its symbols and group separators left out).
    ''' </summary>
    Private Shared Function ReadNumber(ByVal Value As String, ByRef number As Double) As Boolean
        Dim culture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
        Value = If(Value, "").Trim()
        If Value = "" Then Return False
        If Double.TryParse(Value, Globalization.NumberStyles.Number, culture, number) OrElse Double.TryParse(Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, number) Then Return True
        Dim separator As String = culture.NumberFormat.NumberDecimalSeparator
        Dim digits As New System.Text.StringBuilder
        For Each c As Char In Value
            If Char.IsDigit(c) OrElse c = "-"c OrElse separator.Contains(c) Then digits.Append(c)
        Next
        Return Double.TryParse(digits.ToString().Trim(separator.ToCharArray()), Globalization.NumberStyles.Number, culture, number)
    End Function

    ''' <summary>
    ''' Value shown through ViewFormat; text that is no number gives an empty field or 0.
    ''' </summary>
    Private Function Format(ByVal Value As String) As String
        Dim number As Double
        If Not ReadNumber(Value, number) Then
            If mGAllowEmpty Then Return ""
            number = 0
        End If
        If Not mNegative AndAlso number < 0 Then number = -number
        If mViewFormat = "" Then Return number.ToString(Globalization.CultureInfo.CurrentCulture)
        Return number.ToString(mViewFormat, Globalization.CultureInfo.CurrentCulture)
    End Function

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) Then Return
        Dim separator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim rest As String = MyBase.Text.Remove(SelectionStart, SelectionLength)
        If e.KeyChar = separator AndAlso Not rest.Contains(separator) Then Return
        If e.KeyChar = "-"c AndAlso mNegative AndAlso SelectionStart = 0 AndAlso Not rest.Contains("-") Then Return
        e.Handled = True
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        Text = MyBase.Text
        MyBase.OnLeave(e)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        If Not mInitializing Then RaiseEvent Change(Me, New ChangeEventArgs)
    End Sub

End Class
