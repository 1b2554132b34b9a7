' Reads and writes DataPresentation rows for GDataPresentation objects through GGlobal.MDB,
' building each SQL statement by string concatenation. AddNew, Update and Delete share one
' pattern: optionally open a transaction, run the statement, close the transaction with the
' outcome, and on failure fill the class, method and info of GGlobal.GDI.Error. Find and both
' FindAll overloads copy result rows into GDataPresentation objects through InitDataPresentation,
' then close the result set. Rows are identified by company code together with data type.
Option Strict Off
Option Explicit On

Imports GBasic

Public Class GMDataPresentation

    Public Function AddNew(ByVal dataPresentation As GDataPresentation, ByVal commit As Boolean) As Boolean

        Dim SQL As String
        Dim Success As Boolean
        Success = True

        SQL = " INSERT INTO DataPresentation(CompanyCode, DataType, Representation, SortOrder)"
        SQL = SQL & " VALUES("
        ' VBtoSQL supplies the SQL literal for the company code; the three enums are written as
        ' their integer values.
        SQL = SQL & " " & dataPresentation.CompanyCode.VBtoSQL
        SQL = SQL & ", " & CInt(dataPresentation.DataType)
        SQL = SQL & ", " & CInt(dataPresentation.Representation)
        SQL = SQL & ", " & CInt(dataPresentation.SortOrder)
        SQL = SQL & " )"
        ' When commit is False, no transaction is begun or ended here. When it is True and
        ' BeginTransaction fails, the statement is skipped and EndTransaction receives False.
        If commit Then
            Success = GGlobal.MDB.BeginTransaction
        End If
        If Success Then Success = GGlobal.MDB.ExecuteQuery(SQL)
        If commit Then
            GGlobal.MDB.EndTransaction(Success)
        End If
        ' On failure only Class, Method and Info of the shared error are filled; the method label
        ' reported is AddNewDataPresentation.
        If Not Success Then
            GGlobal.GDI.Error.Class = "GMDataPresentation"
            GGlobal.GDI.Error.Method = "AddNewDataPresentation"
            GGlobal.GDI.Error.Info = dataPresentation.CompanyCode.Value & " " & CInt(dataPresentation.DataType)
        End If
        AddNew = Success

    End Function

    Public Function Delete(ByVal dataPresentation As GDataPresentation, ByVal commit As Boolean) As Boolean

        Dim SQL As String
        Dim Success As Boolean
        Success = True
        SQL = " DELETE FROM DataPresentation "
        ' VBtoSQLEgal is appended directly after the column name, so it must supply the comparison
        ' operator as well as the value.
        SQL = SQL & " WHERE CompanyCode" & dataPresentation.CompanyCode.VBtoSQLEgal
        SQL = SQL & " AND DataType=" & CInt(dataPresentation.DataType)


        If commit Then
            Success = GGlobal.MDB.BeginTransaction
        End If
        If Success Then Success = GGlobal.MDB.ExecuteQuery(SQL)
        If commit Then GGlobal.MDB.EndTransaction(Success)

        If Not Success Then
            GGlobal.GDI.Error.Class = "GMDataPresentation"
            GGlobal.GDI.Error.Method = "DeleteDataPresentation"
            GGlobal.GDI.Error.Info = dataPresentation.CompanyCode.Value & " " & CInt(dataPresentation.DataType)
        End If
        Delete = Success

    End Function

    Public Function Update(ByVal dataPresentation As GDataPresentation, ByVal commit As Boolean) As Boolean

        Dim SQL As String
        Dim Success As Boolean

        Success = True
        SQL = " UPDATE DataPresentation SET "
        ' Only Representation and SortOrder change; CompanyCode and DataType serve solely to pick
        ' the row, so they cannot be changed through this method.
        SQL = SQL & " Representation=" & CInt(dataPresentation.Representation)
        SQL = SQL & ", SortOrder=" & CInt(dataPresentation.SortOrder)
        SQL = SQL & " WHERE CompanyCode" & dataPresentation.CompanyCode.VBtoSQLEgal
        SQL = SQL & " AND DataType=" & CInt(dataPresentation.DataType)

        If commit Then
            Success = GGlobal.MDB.BeginTransaction
        End If
        If Success Then Success = GGlobal.MDB.ExecuteQuery(SQL)
        If commit Then
            GGlobal.MDB.EndTransaction(Success)
        End If
        If Not Success Then
            GGlobal.GDI.Error.Class = "GMDataPresentation"
            GGlobal.GDI.Error.Method = "UpdateDataPresentation"
            GGlobal.GDI.Error.Info = dataPresentation.CompanyCode.Value & " " & CInt(dataPresentation.DataType)
        End If
        Update = Success

    End Function

    Public Function Find(ByVal companyCode As GBString, ByVal dataType As EDataType, ByRef dataPresentation As GDataPresentation) As Boolean

        Dim SQL As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbrOfEnrg As Integer
        Dim success As Boolean
        success = True

        SQL = " SELECT * FROM DataPresentation"
        SQL = SQL & " WHERE CompanyCode" & companyCode.VBtoSQLEgal
        SQL = SQL & " AND DataType=" & CInt(dataType)

        success = GGlobal.MDB.ExecuteQueryWithResult(SQL, rs, nbrOfEnrg)

        ' Exactly one row counts as found. Example: two rows for the same company and type give
        ' nbrOfEnrg = 2, so success becomes False and dataPresentation is left unfilled. A failed
        ' query also returns False.
        If success AndAlso nbrOfEnrg = 1 Then
            InitDataPresentation(rs, dataPresentation)
        ElseIf nbrOfEnrg <> 1 Then
            success = False
        End If

        ' Runs on both the found and the not-found paths.
        If rs IsNot Nothing Then
            rs.Close()
        End If

        Find = success

    End Function

    ''' <summary>
    ''' Under Option Strict Off, the CInt results are converted implicitly to the enum property
    ''' types. CompanyCode is filled through SQLToVB on the existing GBString.
    ''' </summary>
    Private Sub InitDataPresentation(result As GBasic.GMDBResultSet, ByRef dataPresentation As GDataPresentation)
        dataPresentation.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        dataPresentation.DataType = CInt(result.rdoColumns("DataType").Value)
        dataPresentation.Representation = CInt(result.rdoColumns("Representation").Value)
        dataPresentation.SortOrder = CInt(result.rdoColumns("SortOrder").Value)
    End Sub

    ''' <summary>
    ''' Appends to the list passed in without clearing it. A Nothing list is replaced by a new one,
    ''' which the caller receives because the parameter is ByRef.
    ''' </summary>
    Public Overloads Function FindAll(companyCode As GBString, ByRef dataPresentations As System.Collections.Generic.List(Of GDataPresentation)) As Boolean
        Dim SQL As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim success As Boolean = True

        If dataPresentations Is Nothing Then
            dataPresentations = New System.Collections.Generic.List(Of GDataPresentation)()
        End If

        ' The Finally block closes rs even when a row conversion throws, after the rows already
        ' read have been added.
        Try
            SQL = " SELECT * FROM DataPresentation"
            SQL = SQL & " WHERE CompanyCode" & companyCode.VBtoSQLEgal

            success = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQL, rs)
            If success Then
                Do While Not rs.EOF
                    Dim dataPresentation As New GDataPresentation()
                    InitDataPresentation(rs, dataPresentation)
                    dataPresentations.Add(dataPresentation)
                    rs.MoveNext()
                Loop
            End If

            Return success

        Finally
            If rs IsNot Nothing Then
                rs.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, but with no WHERE clause, so rows for every company are
    ''' returned.
    ''' </summary>
    Public Overloads Function FindAll(ByRef dataPresentations As System.Collections.Generic.List(Of GDataPresentation)) As Boolean
        Dim SQL As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim success As Boolean = True

        If dataPresentations Is Nothing Then
            dataPresentations = New System.Collections.Generic.List(Of GDataPresentation)()
        End If

        Try
            SQL = " SELECT * FROM DataPresentation"

            success = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQL, rs)
            If success Then
                Do While Not rs.EOF
                    Dim dataPresentation As New GDataPresentation()
                    InitDataPresentation(rs, dataPresentation)
                    dataPresentations.Add(dataPresentation)
                    rs.MoveNext()
                Loop
            End If

            Return success

        Finally
            If rs IsNot Nothing Then
                rs.Close()
            End If
        End Try
    End Function

End Class
