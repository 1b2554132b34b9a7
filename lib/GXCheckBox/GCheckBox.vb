''' <summary>
''' The check box of the forms. In RedGreenMode it shows its state in colour: green when checked,
''' red when not.
''' </summary>
Public Class GCheckBox
    Inherits CheckBox

    Private mRedGreenMode As Boolean

    Public Property RedGreenMode() As Boolean
        Get
            Return mRedGreenMode
        End Get
        Set(ByVal value As Boolean)
            mRedGreenMode = value
            ShowState()
        End Set
    End Property

    Private Sub ShowState()
        If mRedGreenMode Then BackColor = If(Checked, Color.LimeGreen, Color.Red)
    End Sub

    Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
        ShowState()
        MyBase.OnCheckedChanged(e)
    End Sub

End Class
