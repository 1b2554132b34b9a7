' Exports free-time tickets into a temporary table, one row for each ticket unit. Run looks up the
' export line and its column expressions, then writes the head line when one is required. It then
' loads the free-time management models from the card component and creates the Tmp table from the
' line. Next it walks model, contract price group, ticket and unit, filling every column
' expression and passing the line to InsertInTmp, which turns the current values into one INSERT.
' The column expressions on NewLine are shared state: Run overwrites them for each row, and
' InsertInTmp adjusts them in place before building the SQL.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports GBasic.GBString
Imports GBasic.GBBoolean
Imports GBasic.GBDouble
Imports GBasic.GBDate
Imports GBasic.GDeclaration
Imports GBCard.GCardComponent
Imports GData.GPriceGroup
Imports GData.GTicket
Imports GFreeTime.GContractPriceGroup
Imports GFreeTime.GManagementModel
Friend Class GWTFreeTimeTickets
	Implements GWTInterface

	''' <summary>
	''' Returns True on success. Every failure jumps to L99, which raises the error level and traces
	''' the global error message.
	''' </summary>
	Public Function Run(ByRef TableExp As GTableExp) As Boolean Implements GWTInterface.Run
        Dim TmpColExp As GColExp
        Dim ContractCard As GBCard.GCardComponent
        Dim ContractPriceGroup As GFreeTime.GContractPriceGroup
        Dim Res, ContinueLoop As Boolean
        Dim i, MinUnit, MaxUnit As Short
        Dim NewLine As New GLine
        Dim ManModel As GFreeTime.GManagementModel
        Dim ManModels As New Collection
        Dim UsageCode As String
        Dim Count As Integer
        Dim PriceGroup As New GData.GPriceGroup
        Dim Ticket As New GData.GTicket

        TableExp.Trace(GGlobal.MMessage.FindMessage(33, 1)) 'Run GWTFreeTimeTickets

        GCardGCGlobal_definst.GC.Allow(GGlobal.GGEXPI.Company.Code)

        'Get tariff informations
        Res = NewLine.Find(TableExp.CompanyCode, TableExp.Line_Code)

        ' If the line is not found, Res stays False and every later block is skipped down to the
        ' error trace at L99.
        If (Res) Then
            Res = NewLine.GetAllColExp
            'Check if there are ColExps
            ' If it is, get all of them
            If NewLine.ColExpList.Count = 0 Then
                ' A line with no column expressions leaves Run here with the result of
                ' GetAllColExp, so no table is created and no error is reported unless that call
                ' failed.
                GoTo L99
            End If
        End If

        'Write head line in exported file
        If Res And (Not GGlobal.MExport.RunningExport.GroupTableExp.Value) And (TableExp.HeadLineType <> GDeclaration.EHeadLineType.EHLTNone) Then
            ' The head line is written only for a line found, in a non-grouped export with a header
            ' type; its result gates every later step.
            Res = GGlobal.MTableExp.WriteHeadLine(TableExp.HeadLineType, NewLine)
        End If

        If (Res) Then
            ' A missing free-time card component turns Res False and stops the run before any
            ' model is loaded.
            ContractCard = GCardGCGlobal_definst.GC.GetCardComponent(GData.GDeclaration.ECardType.EFREETIME)
            Res = (Not ContractCard Is Nothing)
        End If

        'Creates a local managed tariffs cursor
        If (Res) Then
            ' ManModels is filled by the card component and is the only source of rows below.
            Res = ContractCard.GetAllManagementModel(GGlobal.GGEXPI.Company.Code.Value, GData.GDeclaration.ECardType.EFREETIME, ManModels)
        End If

        If (Res) Then
            TableExp.Trace(GGlobal.MMessage.FindMessage(33, 7)) 'Create Table
            ' The Tmp table is built from NewLine, and InsertInTmp writes positional VALUES in
            ' ColExpList order, so both depend on the same list and order.
            Res = GGlobal.MLine.CreateTmpTable(NewLine)
        End If

        ' Creates a local Ticket cursor
        If (Res) Then

            TableExp.Trace(GGlobal.MMessage.FindMessage(33, 8)) 'Fill Table

            ' The nesting fixes the row order: each model, then each of its contract price groups,
            ' then each ticket, then each unit.
            For Each ManModel In ManModels
                For Each ContractPriceGroup In ManModel.ContractPriceGroups
                    ' PriceGroup is one object refilled on each call. A price group that cannot be
                    ' found aborts the whole export, not just this model.
                    Res = GDataGDGlobal_definst.GD.FindPriceGroup(GGlobal.GGEXPI.Company.Code, _
                                                                    ContractPriceGroup.PriceGroup_Code, PriceGroup)
                    If (Not Res) Then
                        GoTo L99
                    End If

                    ' FindFirstTicket and FindNextTicket load each ticket of the price group into
                    ' the same Ticket object until they return False.
                    ContinueLoop = PriceGroup.FindFirstTicket(Ticket)

                    While (ContinueLoop)

                        ' Loop on MinUnit, MaxUnit
                        MinUnit = Ticket.MinUnit
                        MaxUnit = Ticket.MaxUnit
                        ' Produces one row per unit. For example, MinUnit 1 and MaxUnit 3 give
                        ' three rows with usage "01", "02" and "03". When MinUnit is greater than
                        ' MaxUnit, the ticket produces no rows.
                        For i = MinUnit To MaxUnit
                            UsageCode = VB6.Format(i, "00")
                            ' Loop on ColExps
                            For Each TmpColExp In NewLine.ColExpList

                                ' Each column's value is overwritten for the current row. Column
                                ' types without a case here keep whatever they held before.
                                Select Case TmpColExp.RefInfo_Code
                                    Case GDeclaration.ERefInfoCode.ERIPriceGroupCode
                                        TmpColExp.Val.Value = PriceGroup.Code.Value
                                    Case GDeclaration.ERefInfoCode.ERI_Ticket_FullCode
                                        ' The full code appends MinUnit rather than the current
                                        ' unit, so it is the same on every row of a ticket; code
                                        ' "AB" with MinUnit 1 gives "AB1".
                                        TmpColExp.Val.Value = Ticket.Code.Value & Ticket.MinUnit
                                    Case GDeclaration.ERefInfoCode.ERI_Ticket_ShortCode
                                        TmpColExp.Val.Value = Ticket.Code.Value
                                    Case GDeclaration.ERefInfoCode.ERI_Ticket_MinUnit
                                        TmpColExp.Val.Value = Ticket.MinUnit
                                    Case GDeclaration.ERefInfoCode.ERI_Ticket_MaxUnit
                                        TmpColExp.Val.Value = Ticket.MaxUnit
                                    Case GDeclaration.ERefInfoCode.ERI_Ticket_UsageCode
                                        ' Uses the padded current unit, so code "AB" at unit 2
                                        ' gives "AB02".
                                        TmpColExp.Val.Value = Ticket.Code.Value & UsageCode
                                    Case GDeclaration.ERefInfoCode.ERI_Ticket_Usage
                                        TmpColExp.Val.Value = UsageCode
                                    Case GDeclaration.ERefInfoCode.ERI_Contract_Code
                                        TmpColExp.Val.Value = ManModel.Code.Value
                                    Case GDeclaration.ERefInfoCode.ERI_Contract_Label
                                        TmpColExp.Val.Value = ManModel.Label.Value


                                    Case GDeclaration.ERefInfoCode.ERI_Ticket_SD_CustomerType
                                        ' This case and the validity case below are the only ones
                                        ' that set Res. A failed lookup for the current unit ends
                                        ' the export.
                                        Res = GGlobal.GetSDCustomerType(Ticket.Code.Value, i, TmpColExp.Val)

                                    Case GDeclaration.ERefInfoCode.ERI_Ticket_SD_Validity
                                        Res = GGlobal.GetSDValidity(Ticket.Code.Value, i, TmpColExp.Val)

                                    Case GDeclaration.ERefInfoCode.ERI_Ticket_Label
                                        TmpColExp.Val.Value = Ticket.Label.Value

                                    ' Fixed columns are left untouched here because InsertInTmp
                                    ' replaces their value with the column default.
                                    Case GDeclaration.ERefInfoCode.ERIFixedText, _
                                         GDeclaration.ERefInfoCode.ERIFixedDate, GDeclaration.ERefInfoCode.ERIFixedNumber, GDeclaration.ERefInfoCode.ERISeparator

                                        ' Do nothing

                                    Case Else
                                        ' An unexpected reference code records an error that names
                                        ' the field, then stops the export.
                                        GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.ERunGlobalErrMsg.ERGEMFieldNotValid, True), _
                                            0, "GWTFreeTimeTickets", "Run", GGlobal.MMessage.FindMessage(0, TmpColExp.RefInfo_Code), "", 0, "")
                                        Res = False
                                End Select

                                If Not Res Then
                                    GoTo L99
                                End If
                            Next TmpColExp

                            ' Insert in TMP
                            Res = InsertInTmp(NewLine)

                            If (Not Res) Then
                                GoTo L99
                            End If

                            Count = Count + 1
                            ' Refreshes the progress display once every ten inserted rows.
                            If Count Mod 10 = 0 Then
                                frmWorking.DefInstance.DisplayStatus(Count & " " & GGlobal.MMessage.FindMessage(33, 9))
                            End If

                        Next i 'MinUnit, MaxUnit

                        ContinueLoop = PriceGroup.FindNextTicket(Ticket)
                    End While
                Next ContractPriceGroup
            Next ManModel

            TableExp.Trace(GGlobal.MMessage.FindMessage(33, 8) & ": " & Count & _
            " " & GGlobal.MMessage.FindMessage(33, 9))

            ' The line is run only when at least one row was inserted. With zero rows, Res stays
            ' True and the export succeeds without running the line.
            If Count > 0 Then
                Res = NewLine.Run
            End If
        End If

L99:
        ' The success path also reaches L99; only a False result raises the error level.
        If (Not Res) Then
            GGlobal.GGEXPI.Error.Level = GBasic.GDeclaration.EErrorLevel.ELError
            TableExp.Trace(GGlobal.ErrMessage)
        End If

        TableExp.Trace(GGlobal.MMessage.FindMessage(33, 5)) 'End Run GWTFreeTimeTickets

        Run = Res
    End Function

    ''' <summary>
    ''' This and the following capability checks return False for every export type.
    ''' </summary>
    Public Function IsOperationAllowed(ByRef TypeExp As GDeclaration.EExportType) As Boolean Implements GWTInterface.IsOperationAllowed
        IsOperationAllowed = False
    End Function

    Public Function IsLateFunctionAllowed(ByRef TypeExp As GDeclaration.EExportType) As Boolean Implements GWTInterface.IsLateFunctionAllowed
        IsLateFunctionAllowed = False
    End Function

    Public Function IsEarlyFunctionAllowed(ByRef TypeExp As GDeclaration.EExportType) As Boolean Implements GWTInterface.IsEarlyFunctionAllowed
        IsEarlyFunctionAllowed = False
    End Function

    Public Function IsBalancingAllowed(ByRef TypeExp As GDeclaration.EExportType) As Boolean Implements GWTInterface.IsBalancingAllowed
        IsBalancingAllowed = False
    End Function

    Public Function IsLimitAllowed(ByRef TypeExp As GDeclaration.EExportType) As Boolean Implements GWTInterface.IsLimitAllowed
        IsLimitAllowed = False
    End Function


    ''' <summary>
    ''' Builds a single INSERT INTO Tmp with one value per column expression, in list order. The
    ''' result is True only if every column was translated and the query ran.
    ''' </summary>
    Private Function InsertInTmp(ByRef Line As GLine) As Boolean
        Dim Val As New GBasic.GBString
        Dim i As Short
        Dim ColExp As GColExp
        Dim Res As Boolean
        Dim SQL As String
        Dim BIsNum As New GBasic.GBBoolean
        Dim DateVal As New GBasic.GBDate

        SQL = "INSERT INTO Tmp VALUES ("
        For i = 1 To Line.ColExpList.Count
            ColExp = Line.ColExpList.Item(i)

            If i > 1 Then
                SQL = SQL & ","
            End If

            Res = True

            ' Columns not backed by the database have their value set by SetNoDBVal before the
            ' default and translation steps.
            If Not GGlobal.MRefInfo.IsDBRefInfo(Line.ColExpList.Item(i).RefInfo_Code) Then
                ColExp.SetNoDBVal()
            End If

            ' An empty value, or any fixed column, takes the column default. This is where fixed
            ' text, dates, numbers and separators get their content.
            If (ColExp.Val.Value = "") Or GGlobal.MRefInfo.IsFixedRefInfo(ColExp.RefInfo_Code) Then
                ColExp.Val.Value = ColExp.DefaultValue
            End If

            If ColExp.RefInfo.IsNumeric Then
                Select Case ColExp.EarlyFunction
                    Case GDeclaration.EEarlyFunction.EEFMinus
                        ' Negation applies only to numeric values, so "5" becomes -5, while a
                        ' non-numeric value is left as it is.
                        If IsNumeric(ColExp.Val.Value) Then
                            ColExp.Val.Value = -ColExp.Val.Value
                        End If
                End Select
            End If

            ' Columns whose late function is a sign skip Translate, so their Res stays True.
            If ColExp.LateFunction <> GDeclaration.ELateFunction.ELFSign Then
                Res = ColExp.Translate
            End If

            If (Res) Then
                ' Each value is formatted for SQL according to the declared data type of its
                ' reference info.
                Select Case Line.ColExpList.Item(i).RefInfo.DataType
                    Case EDataType.EDTText
                        Val = New GBasic.GBString
                        Val.Value = Line.ColExpList.Item(i).Val.Value
                        SQL = SQL & GGlobal.VBToSQLWithPipe(Val)

                    Case EDataType.EDTNum, EDataType.EDTAmount
                        SQL = SQL & GGlobal.DblVBToSQL(Line.ColExpList.Item(i).Val.Value)

                    Case EDataType.EDTDate
                        DateVal = New GBasic.GBDate
                        ' A value that is not a date is written as a null date instead of raising
                        ' an error.
                        If IsDate(Line.ColExpList.Item(i).Val.Value) Then
                            DateVal.Value = CDate(Line.ColExpList.Item(i).Val.Value)
                        Else
                            DateVal.SetDateNull()
                        End If
                        SQL = SQL & DateVal.DateTimeVBtoSQL(GGlobal.WMDB.BaseType)

                    Case EDataType.EDTBoolean
                        BIsNum = New GBasic.GBBoolean
                        BIsNum.Value = CBool(Line.ColExpList.Item(i).Val.Value)
                        SQL = SQL & BIsNum.VBtoSQL(GGlobal.WMDB.BaseType)

                End Select
            End If

            If Not Res Then
                ' The first column that fails translation stops the loop, and no query is
                ' executed.
                Exit For
            End If
        Next
        If Res Then
            SQL = SQL & ")"
            ' The statement runs only once all values are appended. Res then reflects whether the
            ' database accepted the row.
            Res = GGlobal.WMDB.ExecuteQuery(SQL)
        End If
        InsertInTmp = Res
    End Function

End Class
