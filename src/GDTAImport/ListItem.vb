''' <summary>
''' Pairs a value with a label for list controls.
''' </summary>
Public Class ListItem
    ' Our custom ListItem class stores two pieces of information: 
    ' the value and the label. Here, we'll override ToString() so
    ' that the ListBox uses the label for its display format.
    ' Note that we do not override ToString() to display the value.
    ' If we did, the ListBox would display the ID if the Label
    ' was empty or null.

    ' Member variables to store the value and label.
    Private _value As String
    Private _label As String


    Enum styleEnum
        ValueAndLabel       ' values = "value  (Label)"
        ValueOnly           ' values = "[value]"
        LabelOnly           ' values = "[Label]"
    End Enum


    Private _style As styleEnum

    Public ReadOnly Property value() As String
        Get
            Return _value
        End Get
    End Property

    ' Constructor.
    Public Sub New(ByVal value As String, ByVal label As String)
        ' Set the member variables.
        _value = value
        _label = label
        ' No member changes _style after this, so ToString always returns the bracketed label,
        ' e.g. "[Paris]".
        _style = styleEnum.LabelOnly

    End Sub

    ' ToString function returns the label.  The ListBox will use this
    ' as the display string for this item in the combobox 
    Public Overrides Function ToString() As String
        Select Case _style
            Case styleEnum.LabelOnly
                Return "[" & _label & "]"
            Case styleEnum.ValueAndLabel
                Return _value & "  (" & _label & ")"
            ' ValueOnly falls here, together with any other style value.
            Case Else
                Return "[" & _value & "]"
        End Select
    End Function
End Class
