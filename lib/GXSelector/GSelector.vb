Imports System.Data.Odbc

''' <summary>
''' The code selector of the forms: a code box, the list of the labels of the rows of SQL on the
''' ODBC DSN (code from CodeField, label from LabelField, read once all four are set) and a
''' button. Typing a code selects its label, choosing a label puts its code in the box. Code is
''' the text of the box; Change is raised when it changes, DblClick on a double click of the box
''' or the list, ButtonClick on the button. CodeProportion and ButtonProportion are the shares of
''' the width (in percent) of the box and the button.
''' </summary>
Public Class GSelector
    Inherits UserControl
    Implements System.ComponentModel.ISupportInitialize

    Public Event Change(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DblClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ButtonClick(ByVal sender As Object, ByVal e As EventArgs)

    Private WithEvents txtCode As New TextBox
    Private WithEvents cmbLabel As New ComboBox
    Private WithEvents cmdButton As New Button
    Private mCodes As New List(Of String)
    Private mDSN As String = ""
    Private mSQL As String = ""
    Private mCodeField As String = ""
    Private mLabelField As String = ""
    Private mMask As String = ""
    Private mTabul As Boolean
    Private mCodeProportion As Integer = 25
    Private mButtonProportion As Integer = 10
    Private mConnection As OdbcConnection
    Private mInitializing As Boolean
    Private mSyncing As Boolean

    Public Sub New()
        cmbLabel.DropDownStyle = ComboBoxStyle.DropDownList
        Controls.AddRange(New Control() {txtCode, cmbLabel, cmdButton})
    End Sub

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        mInitializing = True
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        mInitializing = False
        LayoutParts()
    End Sub

#Region "Look"
    Public Property CodeProportion() As Integer
        Get
            Return mCodeProportion
        End Get
        Set(ByVal value As Integer)
            mCodeProportion = value
            LayoutParts()
        End Set
    End Property

    Public Property ButtonProportion() As Integer
        Get
            Return mButtonProportion
        End Get
        Set(ByVal value As Integer)
            mButtonProportion = value
            LayoutParts()
        End Set
    End Property

    Public Property CodeVisible() As Boolean
        Get
            Return txtCode.Visible
        End Get
        Set(ByVal value As Boolean)
            txtCode.Visible = value
            LayoutParts()
        End Set
    End Property

    Public Property ButtonVisible() As Boolean
        Get
            Return cmdButton.Visible
        End Get
        Set(ByVal value As Boolean)
            cmdButton.Visible = value
            LayoutParts()
        End Set
    End Property

    Public Property ButtonCaption() As String
        Get
            Return cmdButton.Text
        End Get
        Set(ByVal value As String)
            cmdButton.Text = value
        End Set
    End Property

    Public Property ButtonEnabled() As Boolean
        Get
            Return cmdButton.Enabled
        End Get
        Set(ByVal value As Boolean)
            cmdButton.Enabled = value
        End Set
    End Property

    Public Property ButtonFont() As Font
        Get
            Return cmdButton.Font
        End Get
        Set(ByVal value As Font)
            cmdButton.Font = value
        End Set
    End Property

    Public Property ButtonPicture() As Image
        Get
            Return cmdButton.Image
        End Get
        Set(ByVal value As Image)
            cmdButton.Image = value
        End Set
    End Property

    ''' <summary>
    ''' False upper-cases the code typed.
    ''' </summary>
    Public Property CodeUpperLower() As Boolean
        Get
            Return txtCode.CharacterCasing = CharacterCasing.Normal
        End Get
        Set(ByVal value As Boolean)
            txtCode.CharacterCasing = If(value, CharacterCasing.Normal, CharacterCasing.Upper)
        End Set
    End Property

    Public Property MaxLength() As Integer
        Get
            Return txtCode.MaxLength
        End Get
        Set(ByVal value As Integer)
            txtCode.MaxLength = If(value = 0, 32767, value)
        End Set
    End Property

    ''' <summary>
    ''' Mask and Tabul are kept as the original control's settings of the code box.
    ''' </summary>
    Public Property Mask() As String
        Get
            Return mMask
        End Get
        Set(ByVal value As String)
            mMask = If(value, "")
        End Set
    End Property

    Public Property Tabul() As Boolean
        Get
            Return mTabul
        End Get
        Set(ByVal value As Boolean)
            mTabul = value
        End Set
    End Property

    Private Sub LayoutParts()
        Dim codeWidth As Integer = If(txtCode.Visible, Width * mCodeProportion \ 100, 0)
        Dim buttonWidth As Integer = If(cmdButton.Visible, Width * mButtonProportion \ 100, 0)
        txtCode.SetBounds(0, 0, codeWidth, Height)
        cmbLabel.SetBounds(codeWidth, 0, Math.Max(0, Width - codeWidth - buttonWidth), Height)
        cmdButton.SetBounds(Width - buttonWidth, 0, buttonWidth, Height)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        LayoutParts()
    End Sub

    ''' <summary>
    ''' The parts read as hidden while the form is not shown yet: they are laid out again once it is.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        LayoutParts()
    End Sub
#End Region

#Region "Code and rows"
    Public Property Code() As String
        Get
            Return txtCode.Text
        End Get
        Set(ByVal value As String)
            txtCode.Text = If(value, "")
        End Set
    End Property

    Public Property DSN() As String
        Get
            Return mDSN
        End Get
        Set(ByVal value As String)
            mDSN = If(value, "")
            GConnectClose()
            LoadRows()
        End Set
    End Property

    Public Property SQL() As String
        Get
            Return mSQL
        End Get
        Set(ByVal value As String)
            mSQL = If(value, "")
            LoadRows()
        End Set
    End Property

    Public Property CodeField() As String
        Get
            Return mCodeField
        End Get
        Set(ByVal value As String)
            mCodeField = If(value, "")
            LoadRows()
        End Set
    End Property

    Public Property LabelField() As String
        Get
            Return mLabelField
        End Get
        Set(ByVal value As String)
            mLabelField = If(value, "")
            LoadRows()
        End Set
    End Property

    Public Sub GConnectClose()
        If mConnection IsNot Nothing Then
            mConnection.Close()
            mConnection = Nothing
        End If
    End Sub

    Private Sub LoadRows()
        If mDSN = "" OrElse mSQL = "" OrElse mCodeField = "" OrElse mLabelField = "" Then Return
        If mConnection Is Nothing Then
            Dim gb As GBasic.GGBasic = New GBasic.GBGlobal().GB
            mConnection = New OdbcConnection("DSN=" & mDSN & ";UID=" & gb.UserName & ";PWD=" & gb.Password)
            mConnection.Open()
        End If
        Dim table As New DataTable
        Using adapter As New OdbcDataAdapter(GBasic.GMDB.ConvertSQL(mSQL), mConnection)
            adapter.Fill(table)
        End Using
        mSyncing = True
        mCodes.Clear()
        cmbLabel.Items.Clear()
        For Each row As DataRow In table.Rows
            mCodes.Add(Trim(Convert.ToString(row(mCodeField))))
            cmbLabel.Items.Add(Trim(Convert.ToString(row(mLabelField))))
        Next
        mSyncing = False
        ShowLabel()
    End Sub

    Private Sub ShowLabel()
        mSyncing = True
        cmbLabel.SelectedIndex = mCodes.IndexOf(Trim(txtCode.Text))
        mSyncing = False
    End Sub

    Private Sub txtCode_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCode.TextChanged
        ShowLabel()
        If Not mInitializing Then RaiseEvent Change(Me, EventArgs.Empty)
    End Sub

    Private Sub cmbLabel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLabel.SelectedIndexChanged
        If mSyncing OrElse cmbLabel.SelectedIndex < 0 Then Return
        txtCode.Text = mCodes(cmbLabel.SelectedIndex)
    End Sub

    Private Sub Part_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtCode.DoubleClick, cmbLabel.DoubleClick
        RaiseEvent DblClick(Me, EventArgs.Empty)
    End Sub

    Private Sub cmdButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdButton.Click
        RaiseEvent ButtonClick(Me, EventArgs.Empty)
    End Sub
#End Region

End Class
