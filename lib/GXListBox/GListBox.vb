''' <summary>
''' The list box of the forms.
''' </summary>
Public Class GListBox
    Inherits ListBox

End Class
