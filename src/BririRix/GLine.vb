' Describes one export line for a company, with its export type and its column definitions in
' ColExpList. Find, run, save and ref-info checks go to GGlobal.MLine with this instance.
' GetAllColExp fills the columns through GGlobal.MColExp, and UseRefInfo searches them in memory.
Imports GBasic
Imports BririRix.GDeclaration

Class GLine

    'local copy
    Private mvarCompanyCode As New GBString
    'local copy
    Private mvarCode As New GBString
    'local copy
    Private mvarLabel As New GBString
    'local copy
    Private mvarTypeExp As EExportType

    Public ColExpList As New GCollectionGColExp

    ''' <summary>
    ''' Stores the caller's object, whereas Code and Label copy only the text into objects this line
    ''' owns.
    ''' </summary>
    Public Property CompanyCode() As GBString
        Get
            Return mvarCompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarCompanyCode = value

        End Set
    End Property

    Public Property Code() As GBString
        Get
            Return mvarCode
        End Get
        Set(ByVal value As GBString)
            mvarCode.Value = value.Value

        End Set
    End Property


    Public Property Label() As GBString
        Get
            Return mvarLabel
        End Get
        Set(ByVal value As GBString)
            mvarLabel.Value = value.Value

        End Set
    End Property

    Public Property TypeExp() As EExportType
        Get
            Return mvarTypeExp
        End Get
        Set(ByVal value As EExportType)
            mvarTypeExp = value
        End Set
    End Property

    Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString) As Boolean
        Find = GGlobal.MLine.Find(CompanyCode, Code, Me)
    End Function

    Public Function Run() As Boolean
        Run = GGlobal.MLine.Run(Me)
    End Function

    ''' <summary>
    ''' Writes at line trace level, indented by three spaces. Code L1 and s "done" give three
    ''' spaces, the text of message 32/3, then " L1 - done".
    ''' </summary>
    Public Sub Trace(ByRef s As String)
        GGlobal.TraceFile.TraceLine("   " & GGlobal.MMessage.FindMessage(32, 3) & " " & mvarCode.Value & " - " & s, ETraceLevel.ETLLine)
    End Sub

    Public Sub Show()
        Dim frm As New frmLine

        'Load form
        frm.LineExp = Me
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Hides the main form off-screen during the modal dialog and restores its Top afterwards.
    ''' </summary>
    Public Sub Show(ByVal frmMain As Form)
        Dim t As Integer
        t = frmMain.Top
        frmMain.Top = -500000
        Me.Show()
        frmMain.Top = t
    End Sub

    Public Function GetAllColExp() As Boolean
        'Purpose: Match MColExp with Me
        GetAllColExp = GGlobal.MColExp.GetAllColExpFromLine(Me)
    End Function


    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = GGlobal.MLine.AddNew(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = GGlobal.MLine.Update(Me, GCommit)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = GGlobal.MLine.Delete(Me, GCommit)
    End Function

    Public Function UseDBRefInfo() As Boolean
        UseDBRefInfo = GGlobal.MLine.UseDBRefInfo(Me)
    End Function

    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarCode = Nothing
        mvarLabel = Nothing
        ColExpList = Nothing
    End Sub

    ''' <summary>
    ''' Walks the list from 1 and stops at the first column with this ref info code. Returns False
    ''' when the list is Nothing, is empty or has no match. The count goes through CShort, so it
    ''' overflows above 32767 items.
    ''' </summary>
    Public Function UseRefInfo(ByRef RefInfoCode As ERefInfoCode) As Boolean
        'Purpose: Return True if one column export is defined with the current ref info
        Dim I As Short

        If Not (ColExpList Is Nothing) Then
            For I = 1 To CShort(ColExpList.Count)
                If ColExpList.Item(I).RefInfo_Code = RefInfoCode Then
                    UseRefInfo = True
                    Exit For
                End If
            Next I
        End If
    End Function
End Class
