' Reads and writes the package composition rows in the Package table and the price-group ticket
' links in PriceGroupLinkTicket, and computes when a ticket's validity ends. Each query is built
' by concatenating key values through the GB* types' VBtoSQL helpers and is run through MDB. Every
' package and link writer takes a GCommit flag: when it is True the method opens its own
' transaction and ends it with its own success flag, and when it is False the statement runs
' inside whatever transaction the caller holds. On failure these writers fill GDI.Error's Class,
' Method and Info with the keys involved, so the caller can report which row failed. The two copy
' methods read all rows of a source key and reinsert them one by one under a target key, stopping
' at the first failed insert. ValidLinkPackage checks after editing that a package's RateTax
' shares add up to 100.
Imports GData.GGlobal
Imports GData.GDeclaration
Imports GBasic
Imports GBasic.GBasic
Imports GBasic.GGBasic
Imports GBasic.GDeclaration
Imports GSafe.GSafe
Imports GSafe.GSDeclaration
Imports GDevice.GDevice
Imports GDevice.GDDeclaration


Partial Friend Class GMTicket

    ''' <summary>
    ''' Points the ticket parameters of a company at that company's "EXO" tax. The company and tax
    ''' lookups decide only whether Company.ValidateTax is called. The UPDATE runs whatever their
    ''' outcome, and the function returns only the UPDATE's result.
    ''' </summary>
    Public Function RazTax(ByVal CompanyCode As GBString) As Boolean
        Dim Tax As New GTax
        Dim Company As New GCompany
        Dim bRes As Boolean
        Dim SQLQuery As String

        bRes = GDI.FindCompany(CompanyCode, Company)
        If bRes Then
            ' The tax is looked up only when the company was found, so a missing company also
            ' leads to the ValidateTax call below.
            bRes = GDI.FindTax(CompanyCode, New GBasic.GBString("EXO"), Tax)
        End If
        If bRes = False Then
            Company.ValidateTax()
        End If

        ' The WHERE clause is concatenated into the format string before formatting, so {0} and
        ' {1} fill only the SET values. VBtoSQLEgal supplies the comparison for CompanyCode,
        ' because no "=" precedes it.
        SQLQuery = String.Format("UPDATE ParamTicket SET Tax_CompanyCode={0}, TaxCode={1} WHERE CompanyCode" & CompanyCode.VBtoSQLEgal, CompanyCode.VBtoSQL, New GBasic.GBString("EXO").VBtoSQL())
        Return MDB.ExecuteQuery(SQLQuery)
    End Function

    ''' <summary>
    ''' Computes the last valid day from the ticket's ValidityDateType and returns it through
    ''' StopValidityDate. It returns False when a lookup fails, when the unit count is negative,
    ''' when a reference label is not a date, or when the mode is unknown. StopValidityDate is
    ''' cleared first, so on failure it stays null unless a branch already assigned it.
    ''' </summary>
    Public Function CalculateStopValidityDate(ByVal PriceGroup_CompanyCode As GBasic.GBString, _
                                              ByVal PriceGroupCode As GBasic.GBString, _
                                              ByVal Ticket As GTicket, _
                                              ByVal StartValidityDate As GBasic.GBDate, _
                                              ByVal TicketUsage As Int16, _
                                              ByRef StopValidityDate As GBasic.GBDate) As Boolean
        Dim Unit As New GUnit
        Dim ParamTicket As New GParamTicket
        Dim sRefUnit As String = String.Empty
        Dim bRes As Boolean
        Dim Order As Double

        ' Starts as True, so the fixed-date branch and the cash-desk fallback always succeed.
        bRes = True
        Call StopValidityDate.SetDateNull()

        If Ticket.ValidityDateType = EValidityDateMode.EVDMUnit Then
            bRes = FindUnit(Ticket.Unit_CompanyCode, Ticket.Unit_Code, Unit)
            If bRes Then
                ' A negative reference-unit count is rejected without any error being initialised
                ' here.
                If Unit.NumberOfRefUnit.Value < 0 Then bRes = False
            End If
            If bRes Then
                ' A zero count means the ticket expires on the day it starts, so no interval
                ' lookup is needed.
                If Unit.NumberOfRefUnit.Value = 0 Then
                    StopValidityDate.Value = StartValidityDate.Value
                Else
                    ' Maps the unit's reference unit to a DateAdd interval string. That string is
                    ' used in the next call instead of a DateInterval value.
                    bRes = GDI.UnitRefInterval(Unit.RefUnit, sRefUnit)
                    If bRes Then
                        ' The length grows with usage: a unit of 2 reference units used 3 times
                        ' adds 6 intervals to the start date.
                        StopValidityDate.Value = DateAdd(sRefUnit, TicketUsage * Unit.NumberOfRefUnit.Value, StartValidityDate.Value)
                        ' Makes the end inclusive: a one-month ticket starting on day 10 would end
                        ' on day 10 of the next month, so one day is removed and it ends on day 9.
                        ' A zero-length result keeps the start day, because the day difference is
                        ' not positive.
                        If DateDiff(DateInterval.Day, StartValidityDate.Value, StopValidityDate.Value) > 0 Then
                            StopValidityDate.Value = DateAdd(DateInterval.Day, -1, StopValidityDate.Value)
                        End If
                    End If
                End If
            End If

        ElseIf Ticket.ValidityDateType = EValidityDateMode.EVDMTicket Then
            ' The duration comes from the ticket's parameters in the given price group, keyed by
            ' ticket company, code and MinUnit.
            bRes = FindParamTicket(PriceGroup_CompanyCode, PriceGroupCode, Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, ParamTicket)
            If bRes Then
                bRes = GDI.UnitRefInterval(ParamTicket.DurationUnit, sRefUnit)
            End If
            If bRes Then
                ' With WithoutUsage set, the duration is fixed. Otherwise it scales by usage over
                ' MinUnit: a duration of 6 with usage 4 and MinUnit 2 gives 12 intervals. IIf
                ' evaluates both branches, so the scaled expression is always computed.
                Order = IIf(ParamTicket.WithoutUsage.Value, _
                            ParamTicket.Duration.Value, _
                            ParamTicket.Duration.Value * TicketUsage / Ticket.MinUnit)
                StopValidityDate.Value = DateAdd(sRefUnit, Order, StartValidityDate.Value)
                ' Same inclusive-end adjustment as in the unit branch.
                If DateDiff(DateInterval.Day, StartValidityDate.Value, StopValidityDate.Value) > 0 Then
                    StopValidityDate.Value = DateAdd(DateInterval.Day, -1, StopValidityDate.Value)
                End If
            End If

        ElseIf Ticket.ValidityDateType = EValidityDateMode.EVDMFixedDate Then
            ' EndSeason selects the configured season end date for every such ticket. Otherwise
            ' the ticket's own fixed ValidityDate is used.
            StopValidityDate.Value = IIf(Ticket.EndSeason.Value, _
                                         GDI.GDConfig.EndDate.Value, _
                                         Ticket.ValidityDate.Value)
        ElseIf Ticket.ValidityDateType = EValidityDateMode.EVDMReferenceList Then
            Dim infoListItem As New GInfoListItem
            ' The end date is stored as the label of an item in the configured end-validity list,
            ' found by the ticket's reference company and code.
            bRes = GDI.FindInfoListItem(Ticket.EndValidityReference_CompanyCode, GDI.GDConfig.EndValidityList_Code, Ticket.EndValidityReference_Code, infoListItem)
            If bRes Then
                Dim refValidity As DateTime
                ' TryParse uses the current culture, so the label must be written in a date format
                ' that culture accepts.
                If DateTime.TryParse(infoListItem.Label.Value, refValidity) Then
                    StopValidityDate.Value = refValidity
                Else
                    bRes = False
                    ' Message 28 reports the ticket whose reference label is not a date, keyed by
                    ' company, code and MinUnit.
                    GDI.Error.Init(MMessage, MyDomain, 28, EErrorLevel.ELError, "GMTicket", "CalculateStopValidityDate", Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit))
                End If
            End If
        ElseIf GGBasic.IsNewCashDesk Then
            StopValidityDate.Value = StartValidityDate.Value
        Else
            bRes = False
            ' Message 12 is raised for a validity mode that no branch handles.
            GDI.Error.Init(MMessage, MyDomain, 12, EErrorLevel.ELError, "GMTicket", "CalculateStopValidityDate", Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit))
        End If

        Return bRes
    End Function

    ''' <summary>
    ''' Returns True when at least one ticket parameter row of the company uses reference-list
    ''' validity. It returns False when there are none or the query fails.
    ''' </summary>
    Public Function CheckIfTicketHaveValidityByList(ByVal companyCode As GBasic.GBString) As Boolean
        Dim SQLQuery As String

        SQLQuery = "SELECT * FROM ParamTicket WHERE CompanyCode" & companyCode.VBtoSQLEgal
        ' The enum member is concatenated as its numeric value.
        SQLQuery = SQLQuery & " AND ValidityDateType=" & GDeclaration.EValidityDateMode.EVDMReferenceList

        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim Count As Integer
        Dim Ok As Boolean
        ' And evaluates both sides, so Count is read even when the query fails; it then stays 0.
        If MDB.ExecuteQueryWithResult(SQLQuery, ResultSet, Count) And Count > 0 Then
            Ok = True
        Else
            Ok = False
        End If

        ' The result set is closed on every path where the query produced one, including when no
        ' rows matched.
        If ResultSet IsNot Nothing Then ResultSet.Close()

        Return Ok
    End Function

    ''' <summary>
    ''' Finds the one ticket code that matches a company, product type, customer type and validity
    ''' unit. It succeeds only when exactly one distinct code matches. With zero or several matches
    ''' it returns False and leaves Code unchanged.
    ''' </summary>
    Public Shared Function GetTicketCode(ByVal Company As GCompany, _
                                         ByVal Product As GProductType, _
                                         ByVal Consumer As GCustomerType, _
                                         ByVal Validity As GValidity, _
                                         ByRef Code As String) As Boolean
        Dim SQLQuery As String

        ' DISTINCT collapses rows that share a code, so several MinUnit variants of the same code
        ' still count as one match.
        SQLQuery = "SELECT DISTINCT Code FROM Ticket WHERE CompanyCode" & Company.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND ProductType_CompanyCode" & Product.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND ProductType_Code" & Product.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CustomerType_CompanyCode" & Consumer.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CustomerType_Code" & Consumer.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Unit_CompanyCode" & Validity.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Unit_Code" & Validity.Code.VBtoSQLEgal

        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim Count As Integer
        Dim Ok As Boolean
        If MDB.ExecuteQueryWithResult(SQLQuery, ResultSet, Count) = True Then
            If Count = 1 Then
                ' The first row is read directly, because Count = 1 guarantees it is the only one.
                Code = GBString.ConvertFromSQL(ResultSet.rdoColumns("Code").Value)
                Ok = True
            Else
                Ok = False
            End If
        Else
            Ok = False
        End If

        If ResultSet IsNot Nothing Then ResultSet.Close()

        Return Ok
    End Function

    ''' <summary>
    ''' Gives Package the same component tickets as CopyPackage. It reads CopyPackage's Package rows
    ''' and inserts each one under Package's company, code and MinUnit, keeping quantity, tax share,
    ''' link flag and use. Existing rows of Package are not removed first. When the source has no
    ''' rows, nothing is inserted and the result is True.
    ''' </summary>
    Public Function CopyLinkPackages(ByRef Package As GTicket, _
                                     ByRef CopyPackage As GTicket, _
                                     ByRef GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim SQLQueryBis As String
        Dim ResultSet As GBasic.GMDBResultSet
        Dim Count As Integer
        Dim GResult As Boolean
        Dim WithLink As New GBasic.GBBoolean
        Dim RateTax As New GBasic.GBDouble
        Dim i As Int16

        ResultSet = Nothing

        GResult = True
        ' When the transaction cannot be opened, the SELECT and the inserts are skipped, but
        ' EndTransaction below still receives False.
        If GCommit = True Then GResult = MDB.BeginTransaction

        ' Use is a reserved word in SQL, hence the brackets.
        SQLQuery = " SELECT STicket_Code,STicket_MinUnit,Quantity,RateTax,WithLink,[Use] "
        SQLQuery = SQLQuery & " FROM Package "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CopyPackage.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PTicket_Code" & CopyPackage.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PTicket_MinUnit=" & CopyPackage.MinUnit
        If GResult = True Then GResult = MDB.ExecuteQueryWithResult(SQLQuery, ResultSet, Count)

        If GResult = True Then
            For i = 0 To Count - 1

                ' Boolean and double columns are converted through GB types, so each is written
                ' back in the form the current MDB.BaseType expects.
                WithLink.SQLToVB(ResultSet.rdoColumns("WithLink").Value, MDB.BaseType)
                RateTax.SQLToVB(ResultSet.rdoColumns("RateTax").Value)

                SQLQueryBis = " INSERT INTO Package (CompanyCode,PTicket_Code,PTicket_MinUnit,"
                SQLQueryBis = SQLQueryBis & "STicket_Code,STicket_MinUnit,"
                SQLQueryBis = SQLQueryBis & "Quantity,RateTax,WithLink,[Use])"
                SQLQueryBis = SQLQueryBis & " VALUES (" & Package.CompanyCode.VBtoSQL
                SQLQueryBis = SQLQueryBis & "," & Package.Code.VBtoSQL
                SQLQueryBis = SQLQueryBis & "," & Package.MinUnit
                ' The component code is the only text value taken straight from the row. Its
                ' apostrophes are doubled so that it stays one SQL literal, and the & "" turns a
                ' null into an empty string.
                SQLQueryBis = SQLQueryBis & ",'" & Replace(ResultSet.rdoColumns("STicket_Code").Value & "", "'", "''") & "'"
                ' Numeric columns are copied as their raw text, without any conversion.
                SQLQueryBis = SQLQueryBis & "," & ResultSet.rdoColumns("STicket_MinUnit").Value
                SQLQueryBis = SQLQueryBis & "," & ResultSet.rdoColumns("Quantity").Value
                SQLQueryBis = SQLQueryBis & "," & RateTax.VBtoSQL
                SQLQueryBis = SQLQueryBis & "," & WithLink.VBtoSQL(MDB.BaseType)
                SQLQueryBis = SQLQueryBis & "," & ResultSet.rdoColumns("Use").Value
                SQLQueryBis = SQLQueryBis & ")"
                GResult = MDB.ExecuteQuery(SQLQueryBis)

                ' The cursor advances before the failure check, and the loop then stops at the
                ' first failed insert. Rows already inserted stay unless the transaction here
                ' rolls them back.
                ResultSet.MoveNext()
                If GResult = False Then Exit For
            Next
        End If

        ' The outcome is passed to EndTransaction only when this method opened the transaction.
        ' Otherwise the caller decides what happens to partial inserts.
        If GCommit = True Then MDB.EndTransaction(GResult)

        If ResultSet IsNot Nothing Then ResultSet.Close()

        ' Only Class, Method and Info are set here. They identify the target package by company,
        ' code and MinUnit.
        If GResult = False Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "CopyLinkPackages"
            GDI.Error.Info = Package.CompanyCode.Value & " " & Package.Code.Value & " " & Package.MinUnit
        End If

        Return GResult

    End Function

    ''' <summary>
    ''' Adds one component ticket to a package with its quantity, tax share, link flag and use. The
    ''' component is stored under the package's company, because only the ticket's code and MinUnit
    ''' are written.
    ''' </summary>
    Public Function LinkPackage(ByRef Package As GTicket, _
                                ByRef Ticket As GTicket, _
                                ByRef WithLink As GBasic.GBBoolean, _
                                ByRef RateTax As GBasic.GBDouble, _
                                ByRef Quantity As Int16, _
                                ByRef Use As Int16, _
                                ByRef GCommit As Boolean) As Boolean
        Dim GResult As Boolean = True
        Dim SQLQuery As String

        SQLQuery = " INSERT INTO Package (CompanyCode,PTicket_Code,PTicket_MinUnit,STicket_Code,"
        SQLQuery = SQLQuery & "STicket_MinUnit,Quantity,RateTax,WithLink,[Use])"
        SQLQuery = SQLQuery & " VALUES (" & Package.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Package.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Package.MinUnit
        SQLQuery = SQLQuery & "," & Ticket.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Ticket.MinUnit
        SQLQuery = SQLQuery & "," & Quantity
        SQLQuery = SQLQuery & "," & RateTax.VBtoSQL
        SQLQuery = SQLQuery & "," & WithLink.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Use
        SQLQuery = SQLQuery & ")"

        ' The SQL is built before the transaction opens, so a failed BeginTransaction skips only
        ' the execution.
        If GCommit = True Then GResult = MDB.BeginTransaction
        If GResult = True Then GResult = MDB.ExecuteQuery(SQLQuery)
        If GCommit = True Then MDB.EndTransaction(GResult)

        If GResult = False Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "LinkPackage"
            GDI.Error.Info = Package.CompanyCode.Value & " " & Package.Code.Value & " " & Str(Package.MinUnit) & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        Return GResult
    End Function

    ''' <summary>
    ''' Checks that a package's components share out 100 of RateTax. For example, shares of 60 and
    ''' 40 pass, while 60 and 30 raise message 8 and return False. A package with no component rows
    ''' passes, because Count is 0.
    ''' </summary>
    Public Function ValidLinkPackage(ByRef Package As GTicket) As Boolean
        Dim GResult As Boolean
        Dim ResultSet As GBasic.GMDBResultSet
        Dim Count As Integer
        Dim SQLQuery As String

        ResultSet = Nothing

        GResult = True

        SQLQuery = " SELECT SUM(RateTax) AS Res"
        SQLQuery = SQLQuery & " FROM Package"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Package.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PTicket_Code" & Package.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PTicket_MinUnit=" & Package.MinUnit
        ' Grouping on the full package key gives at most one row, so only the first row's Res is
        ' read.
        SQLQuery = SQLQuery & " GROUP BY CompanyCode,PTicket_Code,PTicket_MinUnit"

        GResult = MDB.ExecuteQueryWithResult(SQLQuery, ResultSet, Count)

        If GResult = True Then
            If Count <> 0 Then
                ' The sum is compared exactly with 100, so rounding in fractional shares can fail
                ' the check.
                If ResultSet.rdoColumns("Res").Value <> 100 Then
                    GDI.Error.Init(MMessage, MyDomain, 8, EErrorLevel.ELError, "GMTicket", "EValidLinkPackage")
                    GResult = False
                End If
            End If
        End If

        If ResultSet IsNot Nothing Then ResultSet.Close()

        Return GResult
    End Function

    ''' <summary>
    ''' Rewrites the tax share, quantity, use and link flag of one component row. The row is found
    ''' by the package key plus the component's code and MinUnit, under the package's company.
    ''' </summary>
    Public Function UpdateLinkPackage(ByRef Package As GTicket, _
                                      ByRef Ticket As GTicket, _
                                      ByRef WithLink As GBasic.GBBoolean, _
                                      ByRef RateTax As GBasic.GBDouble, _
                                      ByRef Quantity As Int16, _
                                      ByRef Use As Int16, _
                                      ByRef GCommit As Boolean) As Boolean

        Dim GResult As Boolean = True
        Dim SQLQuery As String

        SQLQuery = " UPDATE Package SET RateTax=" & RateTax.VBtoSQL
        SQLQuery = SQLQuery & ", Quantity=" & Quantity
        SQLQuery = SQLQuery & ", [Use]=" & Use
        SQLQuery = SQLQuery & ", WithLink=" & WithLink.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Package.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PTicket_Code" & Package.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PTicket_MinUnit=" & Package.MinUnit
        SQLQuery = SQLQuery & " AND STicket_Code" & Ticket.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND STicket_MinUnit=" & Ticket.MinUnit

        If GCommit = True Then GResult = MDB.BeginTransaction
        If GResult = True Then GResult = MDB.ExecuteQuery(SQLQuery)
        If GCommit = True Then MDB.EndTransaction(GResult)

        If GResult = False Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UpdateLinkPackage"
            GDI.Error.Info = Package.CompanyCode.Value & " " & Package.Code.Value & " " & Str(Package.MinUnit) & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        Return GResult
    End Function


    ''' <summary>
    ''' Removes every link row whose main ticket is this ticket, across all price groups and owning
    ''' companies. It returns False when the transaction cannot be opened or the delete fails.
    ''' </summary>
    Friend Function DeleteAllLTForTicket(ByVal Ticket As GTicket, _
                                         ByVal GCommit As Boolean) As Boolean
        Dim Ok As Boolean = True
        Dim SQLQuery As String

        ' A failed BeginTransaction leaves Ok False, so the delete is skipped.
        If GCommit Then Ok = MDB.BeginTransaction

        If (Ok) Then
            SQLQuery = " DELETE FROM PriceGroupLinkTicket "
            SQLQuery = SQLQuery & " WHERE MTicket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND MTicket_Code" & Ticket.Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND MTicket_MinUnit=" & Ticket.MinUnit
            Ok = MDB.ExecuteQuery(SQLQuery)
        End If

        If (GCommit) Then MDB.EndTransaction(Ok)

        If Not Ok Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllLTForTicket"
            GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        Return Ok
    End Function
    ''' <summary>
    ''' Removes the link rows of one main ticket within one price group and owning company, as given
    ''' by ParamTicket. DeleteAllLTForTicket does the same across all price groups.
    ''' </summary>
    Public Function DeleteAllLinkTickets(ByVal ParamTicket As GParamTicket, _
                                         ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim Ok As Boolean

        Ok = True
        If GCommit = True Then Ok = MDB.BeginTransaction

        If Ok Then
            SQLQuery = " DELETE FROM PriceGroupLinkTicket "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND MTicket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND MTicket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND MTicket_MinUnit=" & ParamTicket.Ticket_MinUnit
            Ok = MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit = True Then MDB.EndTransaction(Ok)

        If Ok = False Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllLinkTickets"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit)
        End If

        Return Ok
    End Function
    ''' <summary>
    ''' Copies the ticket links that CopyParamTicket's main ticket has in its price group to
    ''' ParamTicket's main ticket and price group. Each inserted row takes ParamTicket's
    ''' CompanyCode. Existing links of the target are not removed first. With no source rows, the
    ''' result is True.
    ''' </summary>
    Public Function CopyLinkTickets(ByVal ParamTicket As GParamTicket, _
                                    ByVal CopyParamTicket As GParamTicket, _
                                    ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String
        Dim SQLQueryBis As String
        Dim ResultSet As GBasic.GMDBResultSet
        Dim Count As Integer
        Dim GResult As Boolean

        Dim OnePrinting As New GBasic.GBBoolean
        Dim FreeLink As New GBasic.GBBoolean
        Dim WithQuantityDeducted As New GBasic.GBBoolean
        Dim MoreInfoLink As New GBasic.GBBoolean
        Dim i As Int16

        ResultSet = Nothing

        GResult = True
        If GCommit = True Then GResult = MDB.BeginTransaction

        SQLQuery = " SELECT LTicket_CompanyCode,LTicket_Code,LTicket_MinUnit,LinkTicketType,OnePrinting,FreeLink,"
        SQLQuery = SQLQuery & "QuantityDeducted,Quantity,MoreInfoLink"
        SQLQuery = SQLQuery & " FROM PriceGroupLinkTicket "
        ' The source rows are filtered by price group and main ticket only, not by the row's own
        ' CompanyCode, so links owned by any company are copied.
        SQLQuery = SQLQuery & " WHERE PriceGroup_CompanyCode" & CopyParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PriceGroup_Code" & CopyParamTicket.PriceGroup_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND MTicket_CompanyCode" & CopyParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND MTicket_Code" & CopyParamTicket.Ticket_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND MTicket_MinUnit=" & CopyParamTicket.Ticket_MinUnit
        If GResult = True Then GResult = MDB.ExecuteQueryWithResult(SQLQuery, ResultSet, Count)

        If GResult = True Then
            For i = 0 To Count - 1
                OnePrinting.SQLToVB(ResultSet.rdoColumns("OnePrinting").Value, MDB.BaseType)
                FreeLink.SQLToVB(ResultSet.rdoColumns("FreeLink").Value, MDB.BaseType)
                WithQuantityDeducted.SQLToVB(ResultSet.rdoColumns("QuantityDeducted").Value, MDB.BaseType)
                MoreInfoLink.SQLToVB(ResultSet.rdoColumns("MoreInfoLink").Value, MDB.BaseType)

                SQLQueryBis = " INSERT INTO PriceGroupLinkTicket (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,"
                SQLQueryBis = SQLQueryBis & "MTicket_CompanyCode,MTicket_Code,MTicket_MinUnit,LTicket_CompanyCode,LTicket_Code,LTicket_MinUnit,"
                SQLQueryBis = SQLQueryBis & "LinkTicketType,OnePrinting,FreeLink,QuantityDeducted,Quantity,"
                SQLQueryBis = SQLQueryBis & "MoreInfoLink)"
                SQLQueryBis = SQLQueryBis & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
                SQLQueryBis = SQLQueryBis & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
                SQLQueryBis = SQLQueryBis & "," & ParamTicket.PriceGroup_Code.VBtoSQL
                SQLQueryBis = SQLQueryBis & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
                SQLQueryBis = SQLQueryBis & "," & ParamTicket.Ticket_Code.VBtoSQL
                SQLQueryBis = SQLQueryBis & "," & ParamTicket.Ticket_MinUnit
                ' The linked ticket's company and code are trimmed, and their apostrophes doubled,
                ' before being quoted as literals.
                SQLQueryBis = SQLQueryBis & ",'" & Replace(Trim(ResultSet.rdoColumns("LTicket_CompanyCode").Value), "'", "''") & "'"
                SQLQueryBis = SQLQueryBis & ",'" & Replace(Trim(ResultSet.rdoColumns("LTicket_Code").Value), "'", "''") & "'"
                ' LinkTicketType and the quantities are copied as raw numeric text.
                SQLQueryBis = SQLQueryBis & "," & ResultSet.rdoColumns("LTicket_MinUnit").Value
                SQLQueryBis = SQLQueryBis & "," & ResultSet.rdoColumns("LinkTicketType").Value
                SQLQueryBis = SQLQueryBis & "," & OnePrinting.VBtoSQL(MDB.BaseType)
                SQLQueryBis = SQLQueryBis & "," & FreeLink.VBtoSQL(MDB.BaseType)
                SQLQueryBis = SQLQueryBis & "," & WithQuantityDeducted.VBtoSQL(MDB.BaseType)
                SQLQueryBis = SQLQueryBis & "," & ResultSet.rdoColumns("Quantity").Value
                SQLQueryBis = SQLQueryBis & "," & MoreInfoLink.VBtoSQL(MDB.BaseType)
                SQLQueryBis = SQLQueryBis & ")"
                GResult = MDB.ExecuteQuery(SQLQueryBis)

                ' As in CopyLinkPackages, the cursor advances first and the first failed insert
                ' ends the loop.
                ResultSet.MoveNext()
                If GResult = False Then Exit For
            Next
        End If

        ' A transaction opened here is ended with the loop's outcome. Without GCommit, rows
        ' already inserted are left to the caller.
        If GCommit = True Then MDB.EndTransaction(GResult)

        If ResultSet IsNot Nothing Then ResultSet.Close()


        If GResult = False Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "CopyLinkTickets"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & ParamTicket.Ticket_MinUnit
        End If

        Return GResult

    End Function

    ''' <summary>
    ''' Deletes one component row of a package, keyed by the package's company, code and MinUnit and
    ''' the component's code and MinUnit.
    ''' </summary>
    Public Function UnLinkPackage(ByRef Package As GTicket, _
                                  ByRef Ticket As GTicket, _
                                  ByRef GCommit As Boolean) As Boolean
        Dim GResult As Boolean = True
        Dim SQLQuery As String

        SQLQuery = " DELETE FROM Package "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Package.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PTicket_Code" & Package.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PTicket_MinUnit=" & Package.MinUnit
        SQLQuery = SQLQuery & " AND STicket_Code" & Ticket.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND STicket_MinUnit=" & Ticket.MinUnit

        If GCommit = True Then GResult = MDB.BeginTransaction
        If GResult = True Then GResult = MDB.ExecuteQuery(SQLQuery)
        If GCommit = True Then MDB.EndTransaction(GResult)

        If GResult = False Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UnLinkPackage"
            GDI.Error.Info = Package.CompanyCode.Value & " " & Package.Code.Value & " " & Str(Package.MinUnit) & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        Return GResult

    End Function

    ''' <summary>
    ''' Inserts one link from ParamTicket's main ticket, in its price group, to the ticket named by
    ''' ticketKey. The flags are written in the boolean form for MDB.BaseType.
    ''' </summary>
    Public Function LinkTicket(ByVal ParamTicket As GParamTicket, _
                               ByVal ticketKey As GBasic.GTicketCodeUsage, _
                               ByVal LinkTicketType As ELinkTicketType, _
                               ByVal OnePrinting As GBasic.GBBoolean, _
                               ByVal FreeLink As GBasic.GBBoolean, _
                               ByVal QuantityDeducted As GBasic.GBBoolean, _
                               ByVal Quantity As Int16, _
                               ByVal MoreInfoLink As GBasic.GBBoolean, _
                               ByVal SupportUsed As GBasic.GBBoolean, _
                               ByVal GCommit As Boolean) As Boolean

        Dim GResult As Boolean = True
        Dim SQLQuery As String

        SQLQuery = " INSERT INTO PriceGroupLinkTicket (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,"
        SQLQuery = SQLQuery & "MTicket_CompanyCode,MTicket_Code,MTicket_MinUnit,LTicket_CompanyCode,LTicket_Code,"
        SQLQuery = SQLQuery & "LTicket_MinUnit,LinkTicketType,OnePrinting,FreeLink,QuantityDeducted,Quantity,MoreInfoLink)"
        SQLQuery = SQLQuery & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.PriceGroup_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.Ticket_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.Ticket_MinUnit
        ' The linked ticket's company and code are plain strings, so they are quoted through the
        ' shared GBString.VBtoSQL. ticketKey.Usage fills the LTicket_MinUnit column.
        SQLQuery = SQLQuery & "," & GBasic.GBString.VBtoSQL(ticketKey.CompanyCode)
        SQLQuery = SQLQuery & "," & GBasic.GBString.VBtoSQL(ticketKey.Code)
        SQLQuery = SQLQuery & "," & ticketKey.Usage
        ' The link type enum is concatenated as its numeric value.
        SQLQuery = SQLQuery & "," & LinkTicketType
        SQLQuery = SQLQuery & "," & OnePrinting.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & FreeLink.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & QuantityDeducted.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Quantity
        SQLQuery = SQLQuery & "," & MoreInfoLink.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ")"

        If GCommit = True Then GResult = MDB.BeginTransaction
        If GResult = True Then GResult = MDB.ExecuteQuery(SQLQuery)
        If GCommit = True Then MDB.EndTransaction(GResult)

        If GResult = False Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "LinkTicket"
            ' Info names the main ticket and the linked ticket's code and usage, so the failing
            ' link can be identified.
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit) & " " & ticketKey.Code & " " & ticketKey.Usage
        End If

        Return GResult
    End Function

End Class
