' Part of a Windows Forms form class: it declares designer-managed control fields, six private
' Short constants and four private state fields, and holds no methods.
Partial Friend Class mdiContractCustomer
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' WithEvents lets methods in the class attach to these controls' events with Handles clauses.
	''' </summary>
	Friend WithEvents TableLayoutPanel9 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents updDeliveryCopies As System.Windows.Forms.NumericUpDown
	Friend WithEvents chkOverwrite As System.Windows.Forms.CheckBox
	Friend WithEvents grpRideContract As System.Windows.Forms.GroupBox
	Friend WithEvents chkActiveRideContract As System.Windows.Forms.CheckBox
	Friend WithEvents grpInternet As System.Windows.Forms.GroupBox
#End Region
	''' <summary>
	''' The six constants take the distinct consecutive values 0 through 5.
	''' </summary>
	Private Const CFEATURES As Short = 0
	Private Const CCOORD As Short = 1
	Private Const CSALE As Short = 2
	Private Const CDELIVERYNOTE As Short = 3
	Private Const CINVOICING As Short = 4
	Private Const CCOORDINV As Short = 5
	Private Simple As Boolean
	Private MDIKey As String
	Private Modify As Boolean
	Private AllowUpd As Boolean

End Class
