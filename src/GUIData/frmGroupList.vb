Option Strict Off
Option Explicit On
''' <summary>
''' The groups (TGroup) of every type.
''' </summary>
Friend Class frmGroupList
	Inherits frmDataList

	Protected Overrides ReadOnly Property Table() As String
		Get
			Return "TGroup"
		End Get
	End Property

	Protected Overrides ReadOnly Property KeyField() As String
		Get
			Return "GroupType_Code"
		End Get
	End Property

	Protected Overrides ReadOnly Property UpdRight() As String
		Get
			Return "SGDTicketGroupUpd"
		End Get
	End Property

	Protected Overrides ReadOnly Property Domain() As EUIDataDomain
		Get
			Return EUIDataDomain.EUIDDGroupList
		End Get
	End Property

	Private Function FindGroup() As GData.GGroup
		Dim Group As New GData.GGroup
		If UpgradeSupport.GDataGDGlobal_definst.GD.FindGroup(New GBasic.GBString(Cell(CCOMPANY)), New GBasic.GBString(Cell(CKEY)), New GBasic.GBString(Cell(CCODE)), Group) Then Return Group
		Return Nothing
	End Function

	Protected Overrides Function NewForm(ByVal Copy As Boolean) As System.Windows.Forms.Form
		Dim f As New frmNewGroup
		If Copy Then f.Model = FindGroup()
		Return f
	End Function

	Protected Overrides Function OpenForm() As System.Windows.Forms.Form
		Dim Group As GData.GGroup = FindGroup()
		If Group Is Nothing Then Return Nothing
		Dim f As New mdiGroup
		f.Group = Group
		Return f
	End Function

	Protected Overrides Function DeleteRow(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Key As String) As Boolean
		Dim Group As New GData.GGroup
		Return UpgradeSupport.GDataGDGlobal_definst.GD.FindGroup(CompanyCode, New GBasic.GBString(Key), Code, Group) AndAlso Group.Delete(True)
	End Function
End Class
