' Keeps action pads in the ActionPad table, keyed by company code and code, and mirrors system
' pads as XML files named after their code in the Model/ActionPad folder under the G7Path root.
' AddNew, Update and Delete each run their SQL first and touch the file only after it succeeds, so
' one boolean carries both outcomes into the transaction end. When commit is False the caller owns
' the transaction and only gets the flag back. The import methods go the other way, reading XML
' files from a folder and routing each one through Find, then Update or AddNew.
Option Strict On
Option Explicit On 

Friend Class GMActionPad

#Const Debug = False

#Region "Constants"
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMActionPad
#End Region

#Region "Properties"
#End Region

#Region "Constructor"
#End Region

#Region "SQL Methods"

    Public Function AddNew(actionPad As GActionPad, commit As Boolean) As Boolean
        Return AddNew(actionPad, commit, True)
    End Function
    ''' <summary>
    ''' The withFileSave flag lets the folder import store a system pad without writing it back to
    ''' disk. The public overload always passes True.
    ''' </summary>
    Private Function AddNew(actionPad As GActionPad, commit As Boolean, withFileSave As Boolean) As Boolean
        Dim gTransaction As Boolean = True
        Dim sSQL As String
        sSQL = " INSERT INTO ActionPad(" _
              & "CompanyCode, Code, Label, XMLDescription, IsSystem, ExternalRef" _
             & ")"
        sSQL = sSQL & " VALUES("

        sSQL = sSQL _
              & " " & actionPad.CompanyCode.VBtoSQL _
              & ", " & actionPad.Code.VBtoSQL _
              & ", " & actionPad.Label.VBtoSQL _
              & ", " & GBasic.GBString.VBtoSQL(actionPad.XMLDescriptionInternal) _
              & ", " & actionPad.IsSystem.VBtoSQL(MDB.BaseType) _
              & ", " & actionPad.ExternalRef.VBtoSQL

        sSQL = sSQL & " )"

        ' With commit False no transaction is opened here and gTransaction starts True, so the
        ' insert runs inside whatever transaction the caller has open.
        If commit Then gTransaction = MDB.BeginTransaction
        If gTransaction Then gTransaction = MDB.ExecuteQuery(sSQL)
        ' Only system pads have a file, and it is written only after the row was inserted. A
        ' failed write turns the flag False before EndTransaction receives it.
        If gTransaction AndAlso actionPad.IsSystem.Value Then
            If withFileSave Then
                gTransaction = ExportToXMLFile(actionPad)
            End If
        End If
        If commit Then MDB.EndTransaction(gTransaction)
        ' The error fields are filled only on failure, and they name the company and code so the
        ' failing pad can be found.
        If Not gTransaction Then
            GDI.Error.Class = "GMActionPad"
            GDI.Error.Method = "AddNewActionPad"
            GDI.Error.Info = actionPad.CompanyCode.Value & " " & actionPad.Code.Value
        End If
        Return gTransaction
    End Function

    ''' <summary>
    ''' Unlike AddNew and Update, Delete has no withFileSave switch: a system pad always has its
    ''' file removed after a successful row delete.
    ''' </summary>
    Public Function Delete(actionPad As GActionPad, commit As Boolean) As Boolean
        Dim gTransaction As Boolean = True
        Dim sSQL As String

        sSQL = " DELETE FROM ActionPad "

        sSQL = sSQL _
             & " WHERE CompanyCode" & actionPad.CompanyCode.VBtoSQLEgal _
             & " AND Code" & actionPad.Code.VBtoSQLEgal

        If commit Then gTransaction = MDB.BeginTransaction

        If gTransaction Then gTransaction = MDB.ExecuteQuery(sSQL)

        If gTransaction AndAlso actionPad.IsSystem.Value Then
            gTransaction = DeleteXMLFile(actionPad)
        End If

        If commit Then MDB.EndTransaction(gTransaction)

        If Not gTransaction Then
            GDI.Error.Class = "GMActionPad"
            GDI.Error.Method = "DeleteActionPad"
            GDI.Error.Info = actionPad.CompanyCode.Value & " " & actionPad.Code.Value
        End If
        Return gTransaction
    End Function

    Public Function Update(actionPad As GActionPad, commit As Boolean) As Boolean
        Return Update(actionPad, commit, True)
    End Function
    ''' <summary>
    ''' Update works as an upsert. If Find does not return exactly one row, the pad is inserted
    ''' through the public AddNew overload instead.
    ''' </summary>
    Private Function Update(actionPad As GActionPad, commit As Boolean, withFileSave As Boolean) As Boolean
        Dim gTransaction As Boolean = True
        Dim sSQL As String
        Dim currentActionPad As GActionPad
        Dim companyCode As GBasic.GBString = actionPad.CompanyCode
        Dim code As GBasic.GBString = actionPad.Code
        currentActionPad = New GActionPad
        ' currentActionPad is only filled to test for existence. Its values are not used in the
        ' update.
        If Not Find(companyCode, code, currentActionPad) Then
            gTransaction = AddNew(actionPad, commit)
        Else
            sSQL = " UPDATE ActionPad SET "


            ' Company code and code are not in the SET list because they form the WHERE key, so
            ' this method cannot rename a pad.
            sSQL = sSQL _
                 & " Label" & actionPad.Label.VBtoSQLEgal _
                 & ", IsSystem = " & actionPad.IsSystem.VBtoSQL(MDB.BaseType) _
                 & ", XMLDescription" & GBasic.GBString.VBtoSQLEgal(actionPad.XMLDescriptionInternal) _
                 & ", ExternalRef=" & actionPad.ExternalRef.VBtoSQL

            sSQL = sSQL _
                 & " WHERE CompanyCode" & actionPad.CompanyCode.VBtoSQLEgal _
                 & " AND Code" & actionPad.Code.VBtoSQLEgal

            If commit Then gTransaction = MDB.BeginTransaction

            If gTransaction Then gTransaction = MDB.ExecuteQuery(sSQL)

            If gTransaction AndAlso actionPad.IsSystem.Value Then
                If withFileSave Then
                    gTransaction = ExportToXMLFile(actionPad)
                End If
            End If

            If commit Then MDB.EndTransaction(gTransaction)
        End If

        If Not gTransaction Then
            GDI.Error.Class = "GMActionPad"
            GDI.Error.Method = "UpdateActionPad"
            GDI.Error.Info = actionPad.CompanyCode.Value & " " & actionPad.Code.Value
        End If
        Return gTransaction
    End Function

    ''' <summary>
    ''' Find returns True only when the query succeeds and returns exactly one row. For example, nbr
    ''' = 0 (no such pad) or nbr = 2 (duplicate key) both give False and leave actionPad untouched.
    ''' </summary>
    Public Function Find(companyCode As GBasic.GBString, code As GBasic.GBString, ByRef actionPad As GActionPad) As Boolean
        Dim sSQL As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbr As Integer
        Dim gTransaction As Boolean = True

        sSQL = " SELECT * FROM ActionPad"
        sSQL = sSQL _
             & " WHERE CompanyCode" & companyCode.VBtoSQLEgal _
             & " AND Code" & code.VBtoSQLEgal

        gTransaction = MDB.ExecuteQueryWithResult(sSQL, rs, nbr)

        If gTransaction AndAlso nbr = 1 Then
            InitActionPad(rs, actionPad)
        ElseIf nbr <> 1 Then
            gTransaction = False
        End If

        If rs IsNot Nothing Then rs.Close()

        Find = gTransaction
    End Function

    ''' <summary>
    ''' Returns Nothing when the query fails, and an empty collection when it succeeds with no rows.
    ''' Callers must tell these two cases apart. The search is not limited to one company.
    ''' </summary>
    Public Function FindByExternalRef(externalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GActionPad)
        Dim sSQL As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbr As Integer
        Dim aPads As GBasic.GGenericCollection(Of GActionPad) = Nothing

        sSQL = " SELECT * FROM ActionPad WHERE ExternalRef" & externalRef.VBtoSQLEgal

        If MDB.ExecuteQueryWithResult(sSQL, rs, nbr) Then
            aPads = New GBasic.GGenericCollection(Of GActionPad)
            Do While Not rs.EOF
                Dim aPad = New GActionPad
                InitActionPad(rs, aPad)
                aPads.Add(aPad)
                rs.MoveNext()
            Loop
        End If

        If rs IsNot Nothing Then rs.Close()

        Return aPads
    End Function

    ''' <summary>
    ''' Copies columns by name from the current row of the result set into the pad. It does not move
    ''' the cursor, so callers advance it themselves.
    ''' </summary>
    Private Sub InitActionPad(result As GBasic.GMDBResultSet, ByRef actionPad As GActionPad)
        actionPad.IsSystem.SQLToVB(result.rdoColumns("IsSystem").Value, MDB.BaseType)
        actionPad.XMLDescriptionInternal = GBasic.GBString.ConvertFromSQL(result.rdoColumns("XMLDescription").Value)
        actionPad.Label.SQLToVB(result.rdoColumns("Label").Value)
        actionPad.Code.SQLToVB(result.rdoColumns("Code").Value)
        actionPad.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        actionPad.ExternalRef.SQLToVB(result.rdoColumns("ExternalRef").Value)
    End Sub


    ''' <summary>
    ''' Rows are appended to the given list, which is created only when Nothing is passed, so an
    ''' existing list keeps its earlier entries. The Finally block closes the result set on both the
    ''' return path and the exception path.
    ''' </summary>
    Public Function FindAll(companyCode As GBasic.GBString, ByRef actionPads As System.Collections.Generic.List(Of GData.GActionPad)) As Boolean
        Dim sSQL As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim gTransaction As Boolean = True

        If actionPads Is Nothing Then
            actionPads = New List(Of GActionPad)
        End If

        Try

            sSQL = " SELECT * FROM ActionPad"
            sSQL = sSQL _
                 & " WHERE CompanyCode" & companyCode.VBtoSQLEgal

            gTransaction = MDB.ExecuteQueryWithResultNoNbr(sSQL, rs)

            If gTransaction Then
                Do While Not rs.EOF
                    Dim aPad = New GActionPad
                    InitActionPad(rs, aPad)
                    actionPads.Add(aPad)
                    rs.MoveNext()
                Loop
            End If

            Return gTransaction
        Finally
            If rs IsNot Nothing Then rs.Close()
        End Try

    End Function


    ''' <summary>
    ''' The target path is Model/ActionPad under G7Path, plus the code with .xml, so pads with the
    ''' same code in different companies share one file. Any write exception is logged at info level
    ''' and reported as False instead of being thrown.
    ''' </summary>
    Private Function ExportToXMLFile(actionPad As GActionPad) As Boolean
        ' Save file
        Dim _ModelFilesPath As String
        Dim _ActionPadPath As String
        _ModelFilesPath = System.IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "Model") 'Folder Model/ActionPad
        _ActionPadPath = System.IO.Path.Combine(_ModelFilesPath, "ActionPad")

        Dim filename As String
        filename = System.IO.Path.Combine(_ActionPadPath, actionPad.Code.Value & ".xml")
        Try
            System.IO.File.WriteAllText(filename, actionPad.XMLDescriptionInternal)
        Catch ex As Exception
            GDI.Error.InitWithString(ex.Message & vbNewLine & filename, GBasic.GDeclaration.EErrorLevel.EInfo, "GMActionPad", "ExportToXMLFile", actionPad.CompanyCode.Value & " " & actionPad.Code.Value)
            Return False
        End Try
        Return True
    End Function

    Private Function DeleteXMLFile(actionPad As GActionPad) As Boolean
        ' Delete file
        Dim _ModelFilesPath As String
        Dim _ActionPadPath As String
        _ModelFilesPath = System.IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "Model") 'Folder Model/ActionPad
        _ActionPadPath = System.IO.Path.Combine(_ModelFilesPath, "ActionPad")

        Dim filename As String
        filename = System.IO.Path.Combine(_ActionPadPath, actionPad.Code.Value & ".xml")

        ' A missing file counts as success, so deleting a system pad whose file was never written
        ' still succeeds.
        If System.IO.File.Exists(filename) Then
            Try
                ' The attributes are reset to Normal first so that a read-only file can still be
                ' deleted.
                System.IO.File.SetAttributes(filename, IO.FileAttributes.Normal)
                System.IO.File.Delete(filename)
            Catch ex As Exception
                GDI.Error.InitWithString(ex.Message & vbNewLine & filename, GBasic.GDeclaration.EErrorLevel.EInfo, "GMActionPad", "DeleteXMLFile", actionPad.CompanyCode.Value & " " & actionPad.Code.Value)
                Return False
            End Try
        End If
        Return True
    End Function

    Public Function ImportFromModelForCompany(companyCode As GBasic.GBString) As Boolean
        Dim folderPath As String = IO.Path.Combine(IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "Model"), "ActionPad")
        Return ImportFromFolderForCompany(folderPath, companyCode)
    End Function

    ''' <summary>
    ''' folderPath may be any folder, and _ActionPadPath is rebuilt here only to decide whether the
    ''' import comes from the model folder itself.
    ''' </summary>
    Public Function ImportFromFolderForCompany(folderPath As String, companyCode As GBasic.GBString) As Boolean
        Dim _ModelFilesPath As String
        Dim _ActionPadPath As String
        _ModelFilesPath = System.IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "Model") 'Folder Model/ActionPad
        _ActionPadPath = System.IO.Path.Combine(_ModelFilesPath, "ActionPad")

        Dim fileEntries() As String = Nothing
        Try
            ' If the folder cannot be listed, nothing is imported and False is returned at once.
            fileEntries = System.IO.Directory.GetFiles(folderPath, "*.xml")
        Catch ex As Exception
            GDI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.EInfo, "GMActionPad", "ImportFromFolder", folderPath)
            Return False
        End Try

        Dim gTransaction As Boolean = True
        ' Each file is stored in its own committed transaction, so a later failure does not undo
        ' files already imported.
        For Each filePath As String In fileEntries
            Dim actionPad = New GActionPad
            actionPad.CompanyCode.Value = companyCode.Value
            ' Code and label both come from the file name, so Orders.xml becomes a pad with code
            ' and label Orders.
            actionPad.Code.Value = IO.Path.GetFileNameWithoutExtension(filePath)
            actionPad.Label.Value = IO.Path.GetFileNameWithoutExtension(filePath)
            Try
                actionPad.XMLDescriptionInternal = System.IO.File.ReadAllText(filePath)
            Catch ex As Exception
                GDI.Error.InitWithString(ex.Message & vbNewLine & filePath, GBasic.GDeclaration.EErrorLevel.EInfo, "GMActionPad", "ImportFromFolder", companyCode.Value & " " & actionPad.Code.Value)
                gTransaction = False
                Continue For
            End Try
            ' This is a plain string comparison. ImportFromModelForCompany builds the same string
            ' with the same Combine calls, so it yields True, while the same folder spelled with a
            ' trailing separator would yield False.
            actionPad.IsSystem.Value = (folderPath = _ActionPadPath)
            Dim currentActionPad As New GActionPad
            If Find(actionPad.CompanyCode, actionPad.Code, currentActionPad) Then
                ' The non-short-circuit And still runs the update after an earlier failure, but
                ' the overall result stays False once any file has failed.
                gTransaction = gTransaction And Update(actionPad, True, Not actionPad.IsSystem.Value) ' Si système on ne sauve pas directement le fichier, ça sera fait plus tard via Export
            Else
                gTransaction = gTransaction And AddNew(actionPad, True, Not actionPad.IsSystem.Value)   ' Si système on ne sauve pas directement le fichier, ça sera fait plus tard via Export
            End If
        Next
        Return gTransaction
    End Function

#End Region

#Region "Not SQL Methods"
#End Region

#Region "Private Methods"
#End Region

#Region "Notifications"
#End Region

#Region "Enum"
    Private Enum EError
        E
    End Enum
#End Region
End Class
