''' <summary>
''' Holds one export's company code, code, label and table-grouping flag, and hands its database
''' work to the shared GGlobal.MExport handler by passing itself, returning that handler's result.
''' Its table exports are walked through GGlobal.MTableExp, first with FindFirstTableExp and then
''' with FindNextTableExp. That handler keeps the walk's position. NeedDates uses this walk to tell
''' whether any table export needs dates, and Show opens frmExport bound to this object.
''' </summary>
Public Class GExport
    ''' <summary>
    ''' Message numbers of the line report's column heads (domain EGGEXPDReportLine), in the order
    ''' of the report formulas.
    ''' </summary>
    Public Enum EReportLine
        ERLNow = 0
        ERLRefInfo = 1
        ERLTranslation = 2
        ERLOperation = 3
        ERLSort = 4
        ERLValue = 5
        ERLFormatCol = 6
        ERLSizeMin = 7
        ERLSizeMax = 8
        ERLComment = 9
    End Enum
    ''' <summary>
    ''' The fields start as new objects, so the getters return an object even before any setter
    ''' runs.
    ''' </summary>
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    Private mvarGroupTableExp As New GBasic.GBBoolean

    Public NumOrder As Short

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCompanyCode = value
        End Set
    End Property
    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal value As GBasic.GBString)
            ' Copies only Value into the existing mvarCode, whereas the CompanyCode and
            ' GroupTableExp setters replace their whole field with the object passed in; Label
            ' behaves like Code.
            mvarCode.Value = value.Value
        End Set
    End Property
    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarLabel.Value = value.Value
        End Set
    End Property
    Public Property GroupTableExp() As GBasic.GBBoolean
        Get
            GroupTableExp = mvarGroupTableExp
        End Get
        Set(ByVal value As GBasic.GBBoolean)
            mvarGroupTableExp = value
        End Set
    End Property
    Public Sub Trace(ByRef s As String)
        ' Written at ETLExport (2), so the line reaches the trace file only when the file's
        ' maximum is ETLExport or higher. The text is a looked-up label, this export's code, then
        ' s.
        GGlobal.TraceFile.TraceLine(" " & GGlobal.MMessage.FindMessage(32, 1) & " " & mvarCode.Value & " - " & s, GDeclaration.ETraceLevel.ETLExport)
    End Sub
    Public Function Run() As Boolean
        Run = GGlobal.MExport.Run(Me)
    End Function
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = GGlobal.MExport.AddNew(Me, GCommit)
    End Function
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = GGlobal.MExport.Update(Me, GCommit)
    End Function
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = GGlobal.MExport.Delete(Me, GCommit)
    End Function
    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
        Find = GGlobal.MExport.Find(CompanyCode, Code, Me)
    End Function
    ''' <summary>
    ''' FindNextTableExp receives only the table export, so the position of the walk is held by
    ''' GGlobal.MTableExp; call FindFirstTableExp before it.
    ''' </summary>
    Public Function FindFirstTableExp(ByRef TableExp As GTableExp) As Boolean
        FindFirstTableExp = GGlobal.MTableExp.FindFirstTableExpFromExport(Me, TableExp)
    End Function
    Public Function FindNextTableExp(ByRef TableExp As GTableExp) As Boolean
        FindNextTableExp = GGlobal.MTableExp.FindNextTableExpFromExport(TableExp)
    End Function
    Public Sub Show()
        Dim frm As New frmExport
        frm.Export = Me
        frm.ShowDialog()
    End Sub
    ''' <summary>
    ''' Moves the main form far off screen (Top -500000) while the modal dialog is open, then puts
    ''' it back at its saved Top.
    ''' </summary>
    Public Sub Show(ByVal frmMain As System.Windows.Forms.Form)
        Dim Pos As Integer
        Pos = frmMain.Top
        frmMain.Top = -500000
        Show()
        frmMain.Top = Pos
    End Sub
    ''' <summary>
    ''' Returns True at the first table export whose NeedDates is True, after calling
    ''' CloseAllResults because the walk stops before its end. If none needs dates, the loop ends
    ''' with Found False and the function returns its default, False.
    ''' </summary>
    Public Function NeedDates() As Boolean
        Dim Found As Boolean
        Dim GDateTest As New GTableExp
        Found = FindFirstTableExp(GDateTest)
        While Found = True
            Found = GDateTest.NeedDates()
            If Found = True Then
                GGlobal.MTableExp.CloseAllResults()
                NeedDates = True
                Exit While
            End If
            Found = FindNextTableExp(GDateTest)
        End While
    End Function
End Class
