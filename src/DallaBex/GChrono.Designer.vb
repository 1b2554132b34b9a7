Partial Class GChrono
    Inherits System.Windows.Forms.Form

    Public WithEvents BValid As System.Windows.Forms.Button
    Public WithEvents CBInterested As System.Windows.Forms.CheckBox
    Public WithEvents TBTimer As System.Windows.Forms.TextBox
    Public WithEvents TGTimer As System.Windows.Forms.Timer

End Class
