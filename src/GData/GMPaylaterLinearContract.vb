' Stores linear paylater contracts in the PaylaterLinear table and works out a paylater charge
' from them. The add, update and delete methods build SQL from a contract's fields. They run it
' inside their own transaction only when GCommit is set, and on failure they record the class, the
' method and the contract key in GDI.Error. Both finders select the same eleven columns and pass
' each row to initWithResult, which copies them into a GPaylaterLinearContract. GetPaylaterData
' turns a negative remaining credit into whole blocks of the contract's ticket, prices those
' blocks, and then lowers the price to the contract's max ticket when that ticket costs less.
Option Strict Off
Option Explicit On

Imports GBasic

Friend Class GMPaylaterLinearContract
    ''' <summary>
    ''' Passed to GDI.Error.Init in FindContract as the domain of the error it records.
    ''' </summary>
    Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMPaylaterLinearContract

    Private Enum Error_renamed
        EFindContract
    End Enum

    ''' <summary>
    ''' When GCommit is False, the caller owns the transaction and only the insert runs. When it is
    ''' True, the insert is bracketed by BeginTransaction and EndTransaction. Returns False on any
    ''' failure.
    ''' </summary>
    Public Function AddNewContract(ByVal Contract As GPaylaterLinearContract, ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean

        Dim RNow As GBasic.GBDate
        Dim SQL As String

        Result = True

        ' One timestamp is written to both InsertDate and UpdateDate, so a new row starts with the
        ' two dates equal.
        RNow = New GBasic.GBDate(Date.Now)
        SQL = " INSERT INTO PaylaterLinear (CompanyCode,Code,Label,InsertDate,UpdateDate,"
        SQL = SQL & "Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Max_TicketCompanyCode,Max_TicketCode,Max_TicketMinUnit)"
        SQL = SQL & " VALUES (" & Contract.CompanyCode.VBtoSQL
        SQL = SQL & "," & Contract.Code.VBtoSQL
        SQL = SQL & "," & Contract.Label.VBtoSQL
        SQL = SQL & "," & RNow.DateTimeVBtoSQL(MDB.BaseType)
        SQL = SQL & "," & RNow.DateTimeVBtoSQL(MDB.BaseType)
        SQL = SQL & "," & Contract.Ticket_CompanyCode.VBtoSQL
        SQL = SQL & "," & Contract.Ticket_Code.VBtoSQL
        SQL = SQL & "," & CStr(Contract.Ticket_MinUnit)
        SQL = SQL & "," & Contract.Max_TicketCompanyCode.VBtoSQL
        SQL = SQL & "," & Contract.Max_TicketCode.VBtoSQL
        SQL = SQL & "," & CStr(Contract.Max_TicketMinUnit)
        SQL = SQL & ")"

        ' If BeginTransaction fails, Result becomes False and the query is skipped, but
        ' EndTransaction is still called with that False.
        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SQL)
        If GCommit Then MDB.EndTransaction(Result)

        ' The error details are set only on failure. The key is the company code and the contract
        ' code joined by a space.
        If Not Result Then
            GDI.Error.Class = "GMPaylaterLinearContract"
            GDI.Error.Method = "AddNewContract"
            GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        AddNewContract = Result
    End Function


    ''' <summary>
    ''' CompanyCode and Code appear only in the WHERE clause, so the key cannot be changed here.
    ''' InsertDate is left alone and only UpdateDate is refreshed.
    ''' </summary>
    Public Function UpdateContract(ByVal Contract As GPaylaterLinearContract, ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean

        Dim RNow As GBasic.GBDate
        Dim SQL As String

        Result = True

        RNow = New GBasic.GBDate(Date.Now)
        SQL = "UPDATE PaylaterLinear SET Label=" & Contract.Label.VBtoSQL
        SQL = SQL & ",Ticket_CompanyCode = " & Contract.Ticket_CompanyCode.VBtoSQL
        SQL = SQL & ",Ticket_Code = " & Contract.Ticket_Code.VBtoSQL
        SQL = SQL & ",Ticket_MinUnit = " & CStr(Contract.Ticket_MinUnit)
        SQL = SQL & ",Max_TicketCompanyCode = " & Contract.Max_TicketCompanyCode.VBtoSQL
        SQL = SQL & ",Max_TicketCode = " & Contract.Max_TicketCode.VBtoSQL
        SQL = SQL & ",Max_TicketMinUnit = " & CStr(Contract.Max_TicketMinUnit)
        SQL = SQL & ",UpdateDate = " & RNow.DateTimeVBtoSQL(MDB.BaseType)
        ' The text appended here has no "=", so VBtoSQLEgal must supply the comparison operator
        ' together with the value.
        SQL = SQL & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
        SQL = SQL & " AND Code" & Contract.Code.VBtoSQLEgal

        If GCommit Then Result = MDB.BeginTransaction
        If Result Then Result = MDB.ExecuteQuery(SQL)
        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GDI.Error.Class = "GMPaylaterLinearContract"
            GDI.Error.Method = "UpdateContract"
            GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        UpdateContract = Result
    End Function

    ''' <summary>
    ''' Unlike the insert and the update, the DELETE text is built only after the transaction has
    ''' been opened. Failure handling matches the other two methods.
    ''' </summary>
    Public Function DeleteContract(ByVal Contract As GPaylaterLinearContract, ByVal GCommit As Boolean) As Boolean
        Dim Result As Boolean
        Dim SQL As String

        Result = True

        If GCommit Then Result = MDB.BeginTransaction
        If Result Then
            SQL = "DELETE FROM PaylaterLinear"
            SQL = SQL & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            SQL = SQL & " AND Code" & Contract.Code.VBtoSQLEgal
            Result = MDB.ExecuteQuery(SQL)
        End If
        If GCommit Then MDB.EndTransaction(Result)

        If Not Result Then
            GDI.Error.Class = "GMPaylaterLinearContract"
            GDI.Error.Method = "DeleteContract"
            GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        DeleteContract = Result
    End Function


    ''' <summary>
    ''' List is replaced by a new empty collection before the query runs, so the caller loses any
    ''' previous contents even if the query fails. A query that returns no rows gives True with an
    ''' empty list. WithSuppliers is forwarded to Company.ConfigCodeToSQLEgal, which builds the
    ''' CompanyCode condition.
    ''' </summary>
    Public Function FindAllContracts(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef List As GCollectionGAbstractGPaylaterContract) As Boolean
        Dim Result As Boolean
        Dim RdoContracts As GBasic.GMDBResultSet
        Dim NC As Integer
        Dim ReadContract As GPaylaterLinearContract
        Dim SQL As String

        Result = True

        List = New GCollectionGAbstractGPaylaterContract

        SQL = "SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,"
        SQL = SQL & "Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Max_TicketCompanyCode,Max_TicketCode,Max_TicketMinUnit"
        SQL = SQL & " FROM PaylaterLinear "
        SQL = SQL & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)

        Result = MDB.ExecuteQueryWithResult(SQL, RdoContracts, NC)
        If Result Then
            ' A Nothing result set is treated as no rows, and the method still returns True.
            If Not RdoContracts Is Nothing Then
                Do Until RdoContracts.EOF
                    ReadContract = New GPaylaterLinearContract
                    Call initWithResult(RdoContracts, ReadContract)
                    List.Add(ReadContract)
                    ReadContract = Nothing
                    RdoContracts.MoveNext()
                Loop
                ' The result set is closed only after every row has been copied into List.
                RdoContracts.Close()
            End If
        End If

        FindAllContracts = Result
    End Function

    ''' <summary>
    ''' Succeeds only when the query returns exactly one row (NC = 1). Zero rows or several rows
    ''' count as failure, and the error is recorded through GDI.Error.Init. On failure, Contract is
    ''' not assigned.
    ''' </summary>
    Public Function FindContract(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Contract As GPaylaterLinearContract) As Boolean
        Dim OK As Boolean
        Dim RdoContract As GBasic.GMDBResultSet
        Dim NC As Integer
        Dim SQL As String

        SQL = "SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,"
        SQL = SQL & "Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Max_TicketCompanyCode,Max_TicketCode,Max_TicketMinUnit"
        SQL = SQL & " FROM PaylaterLinear "
        SQL = SQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SQL = SQL & " AND Code" & Code.VBtoSQLEgal

        OK = MDB.ExecuteQueryWithResult(SQL, RdoContract, NC)
        ' Run-time check: NC > 1 means the key matched several rows, which fails the same way as
        ' no match.
        If OK Then OK = (NC = 1)

        If OK Then
            If Not RdoContract Is Nothing Then
                Contract = New GPaylaterLinearContract
                Call initWithResult(RdoContract, Contract)
            End If
        End If

        If Not OK Then
            Call GDI.Error.Init(MMessage, MyDomain, 0, GBasic.GDeclaration.EErrorLevel.ELError, "GMPaylaterNoLinearContract", "FindContract", CompanyCode.Value & " " & Code.Value, "", 0, "")
        End If

        ' The result set is closed whatever the outcome, including when the row count check fails.
        If Not RdoContract Is Nothing Then RdoContract.Close()

        FindContract = OK
    End Function

    ''' <summary>
    ''' Returns Nothing, with PermissionNumberOfUnits 0 and Amount 0, whenever a precondition fails.
    ''' The preconditions are: a contract and a price group are present, the credit is negative, the
    ''' contract ticket is in the price group, the ticket has an hour permission with a non-zero,
    ''' non-null unit count, and the ticket has a current price in the main currency.
    ''' </summary>
    Public Function GetPaylaterData(ByVal Contract As GPaylaterLinearContract, ByVal PriceGroup As GPriceGroup, ByVal RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBasic.GBDouble) As GBasic.GTicketCodeUsage
        Dim MinUnit As GBasic.GBDouble
        Dim Ticket As GTicket
        Dim LinkTicket As GTicket
        Dim Group As GGroup
        Dim MaxAmount As GBasic.GBDouble

        ' The outputs are reset first, so every early exit leaves them at zero.
        PermissionNumberOfUnits = 0

        Amount = New GBasic.GBDouble(0)

        If Contract Is Nothing Then
            GetPaylaterData = Nothing

            Exit Function
        End If

        ' Only a debt needs paylater, so a zero or positive credit returns Nothing.
        If RemainingCredit >= 0 Then
            GetPaylaterData = Nothing

            Exit Function
        End If

        If PriceGroup Is Nothing Then
            GetPaylaterData = Nothing

            Exit Function
        End If

        Ticket = New GTicket
        If Not GDI.FindTicketInPG(PriceGroup.CompanyCode, PriceGroup.Code, Contract.Ticket_CompanyCode, Contract.Ticket_Code, Contract.Ticket_MinUnit, Ticket) Then
            Ticket = Nothing
        End If

        If Ticket Is Nothing Then
            GetPaylaterData = Nothing

            Exit Function
        End If

        If Ticket.PermissionType <> GDeclaration.ETicketPermissionType.ETPTHour Then
            GetPaylaterData = Nothing

            Exit Function
        End If
        ' Both the zero check and the null check must pass before the unit count is used as a
        ' divisor below.
        If Ticket.PermissionNumberOfUnits.Value = 0 Then
            GetPaylaterData = Nothing

            Exit Function
        End If
        If Ticket.PermissionNumberOfUnits.LongIsNull Then
            GetPaylaterData = Nothing

            Exit Function
        End If

        MinUnit = New GBasic.GBDouble(0)

        If Not PriceGroup.FindPriceWithDate(Ticket, Ticket.MinUnit, GDI.MainCurrency.Code, New GBasic.GBDate(Date.Now), MinUnit, False) Then
            GetPaylaterData = Nothing

            Exit Function
        End If

        ' Iterations is the debt divided by the ticket's units, rounded up. Example:
        ' RemainingCredit -130 with 60 units gives 130 \ 60 = 2, remainder 10 > 0, so 3. Amount is
        ' then 3 times the ticket price and PermissionNumberOfUnits is 180.
        Dim Iterations As Integer
        Iterations = Math.Abs(RemainingCredit) \ Ticket.PermissionNumberOfUnits.Value
        If Math.Abs(RemainingCredit) Mod Ticket.PermissionNumberOfUnits.Value > 0 Then
            Iterations += 1
        End If


        Amount = New GBasic.GBDouble(MinUnit.Value * Iterations)

        PermissionNumberOfUnits = Ticket.PermissionNumberOfUnits.Value * Iterations

        LinkTicket = New GTicket

        ' When the price group names a group, the max ticket must be found in that group, be one
        ' of its link tickets, and be in the price group. Without a group, membership of the price
        ' group is enough.
        If Not String.IsNullOrEmpty(PriceGroup.Group_CompanyCode.Value) AndAlso Not String.IsNullOrEmpty(PriceGroup.Group_Code.Value) Then
            ' LinkTicket gets the max ticket's key before Group.FindLinkTicket so that the lookup
            ' has a key to match.
            LinkTicket.CompanyCode.Value = Contract.Max_TicketCompanyCode.Value
            LinkTicket.Code.Value = Contract.Max_TicketCode.Value
            LinkTicket.MinUnit = Contract.Max_TicketMinUnit

            Group = New GGroup
            ' The Then branch is empty on purpose: LinkTicket is kept only when all three lookups
            ' succeed. AndAlso stops at the first one that fails.
            If GDI.FindGroup(PriceGroup.Group_CompanyCode, PriceGroup.Group_Type, PriceGroup.Group_Code, Group) AndAlso Group.FindLinkTicket(LinkTicket) AndAlso GDI.FindTicketInPG(PriceGroup.CompanyCode, PriceGroup.Code, Contract.Max_TicketCompanyCode, Contract.Max_TicketCode, Contract.Max_TicketMinUnit, LinkTicket) Then
            Else
                LinkTicket = Nothing
            End If
        Else
            If Not GDI.FindTicketInPG(PriceGroup.CompanyCode, PriceGroup.Code, Contract.Max_TicketCompanyCode, Contract.Max_TicketCode, Contract.Max_TicketMinUnit, LinkTicket) Then
                LinkTicket = Nothing
            End If
        End If

        MaxAmount = New GBasic.GBDouble(0)
        ' Cap: when the max ticket's price is below Amount, Amount becomes that price and the
        ' units become exactly the debt instead of the rounded-up count. Example: 3 blocks at 2
        ' each give 6; a max price of 5 sets Amount to 5 and units to 130.
        If Not LinkTicket Is Nothing AndAlso PriceGroup.FindPriceWithDate(LinkTicket, LinkTicket.MinUnit, GDI.MainCurrency.Code, New GBasic.GBDate(Date.Now), MaxAmount, False) AndAlso MaxAmount.Value < Amount.Value Then
            Amount.Value = MaxAmount.Value
            PermissionNumberOfUnits = Math.Abs(RemainingCredit)
        End If

        ' The returned usage always names the contract's base ticket, even when the amount was
        ' capped by the max ticket.
        GetPaylaterData = New GBasic.GTicketCodeUsage(Ticket.CompanyCode.Value, Ticket.Code.Value, Ticket.MinUnit)
    End Function

    ''' <summary>
    ''' Columns are read by name, so both SELECT lists must keep all eleven columns. The two MinUnit
    ''' values are assigned directly instead of through SQLToVB, relying on the implicit conversion
    ''' that Option Strict Off allows.
    ''' </summary>
    Private Sub initWithResult(ByVal result As GBasic.GMDBResultSet, ByRef contract As GPaylaterLinearContract)
        contract.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        contract.Code.SQLToVB(result.rdoColumns("Code").Value)
        contract.Label.SQLToVB(result.rdoColumns("Label").Value)
        contract.InsertDate.SQLToVB(result.rdoColumns("InsertDate").Value)
        contract.UpdateDate.SQLToVB(result.rdoColumns("UpdateDate").Value)
        contract.Ticket_CompanyCode.SQLToVB(result.rdoColumns("Ticket_CompanyCode").Value)
        contract.Ticket_Code.SQLToVB(result.rdoColumns("Ticket_Code").Value)
        contract.Ticket_MinUnit = result.rdoColumns("Ticket_MinUnit").Value
        contract.Max_TicketCompanyCode.SQLToVB(result.rdoColumns("Max_TicketCompanyCode").Value)
        contract.Max_TicketCode.SQLToVB(result.rdoColumns("Max_TicketCode").Value)
        contract.Max_TicketMinUnit = result.rdoColumns("Max_TicketMinUnit").Value
    End Sub
End Class
