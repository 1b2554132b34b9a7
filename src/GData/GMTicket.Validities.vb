' Stores, changes and reads two kinds of records: ParamTicket rows, keyed by company, price group,
' ticket and minimum unit, and Validity rows, keyed by company, code and usage. Each method builds
' its SQL text by joining literals from the object's fields and runs it through MDB. Every writing
' method takes GCommit: when it is True the method opens its own transaction and closes it with
' the final outcome, and when it is False the statements run inside whatever transaction the
' caller holds. A failure returns False and records the class, method and key values in GDI.Error.
' The readers map rows to GValidity objects through InitWithResult and close the result set
' afterwards.
Imports GBasic
Imports GBasic.GDeclaration
Imports GData.GDeclaration

Partial Friend Class GMTicket

    ''' <summary>
    ''' Inserts one ParamTicket row from every field of ParamTicket and returns True only if the
    ''' optional transaction start and the insert both succeed.
    ''' </summary>
    Public Function AddNewParamTicket(ByVal ParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        Dim ReturnValue As Boolean = True
        Dim lQuery As String

        ' The column list and the VALUES list below are matched by position, so a column added
        ' here needs its value at the same place in the VALUES list, or values land in the wrong
        ' columns.
        lQuery = " INSERT INTO ParamTicket (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,"
        lQuery = lQuery & "Ticket_MinUnit,ValidityDateType,Duration,DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,"
        lQuery = lQuery & "OnePrinting,Duplicate,PriceMode,Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,"
        lQuery = lQuery & "Calendar_CompanyCode,Calendar_Code,Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,"
        lQuery = lQuery & "CRetraining,CRetrainingType,CDuplicate,CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        lQuery = lQuery & "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,ReloadGroupTicket_CompanyCode,"
        lQuery = lQuery & "ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,DuplicatePrintingFormat_Code,"
        lQuery = lQuery & "DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,PaylaterContractOver_CompanyCode,"
        lQuery = lQuery & "PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        lQuery = lQuery & "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,TomorrowSaleAllowed,DepositRequired,"
        lQuery = lQuery & "EndValidityReference_CompanyCode,EndValidityReference_Code)"

        ' Fields with a VBtoSQL method produce their own SQL literal, while plain members such as
        ' Ticket_MinUnit and ValidityDateType are joined unquoted through implicit string
        ' conversion, so they must hold numeric values.
        lQuery = lQuery & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.PriceGroup_Code.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.Ticket_Code.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.Ticket_MinUnit
        lQuery = lQuery & "," & ParamTicket.ValidityDateType
        lQuery = lQuery & "," & ParamTicket.Duration.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.DurationUnit
        ' These conversions take MDB.BaseType, so the literal written for such values may depend
        ' on the kind of database MDB is connected to.
        lQuery = lQuery & "," & ParamTicket.WithoutUsage.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.ValidityDate.DateVBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.EndSeason.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.Printable.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.OnePrinting.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.Duplicate.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.PriceMode
        lQuery = lQuery & "," & ParamTicket.Tax_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.TaxCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.DefaultPrice.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.ProrataPrice.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.Discount.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.Valid.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.VariableSupport.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.Calendar_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.Calendar_Code.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.Calendar_Type.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.SaleValidityRule
        lQuery = lQuery & "," & ParamTicket.Support_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.Support_Code.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.CRetraining.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.CRetrainingType
        lQuery = lQuery & "," & ParamTicket.CDuplicate.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.CSupport_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.CSupport_Code.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.CVariableSupport.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.RefundTicket_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.RefundTicket_Code.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.RefundTicket_MinUnit.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.ReloadGroupTicket_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.ReloadGroupTicket_Code.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.PermissionType
        lQuery = lQuery & "," & ParamTicket.PermissionNumberOfUnits.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.DuplicatePrintingFormat_Code.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.DuplicatePrintingFormat_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.ExternalRef.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.DepositAllowed.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.B2CRequired.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.PaylaterContractOver_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.PaylaterContractOver_Code.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.PaylaterContractOver_Type
        lQuery = lQuery & "," & ParamTicket.PaylaterContractRefund_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.PaylaterContractRefund_Code.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.PaylaterContractRefund_Type
        lQuery = lQuery & "," & ParamTicket.LinkedCancelable.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.TomorrowSaleAllowed.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.DepositRequired.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & "," & ParamTicket.EndValidityReference_CompanyCode.VBtoSQL
        lQuery = lQuery & "," & ParamTicket.EndValidityReference_Code.VBtoSQL

        lQuery = lQuery & ")"

        ' With GCommit the insert gets its own transaction; without it the caller must already own
        ' one or accept that the statement runs on its own.
        If (GCommit) Then
            ReturnValue = MDB.BeginTransaction
        End If

        ' If BeginTransaction failed, the insert is skipped and the failure flows through to the
        ' error record below.
        If (ReturnValue) Then
            ReturnValue = MDB.ExecuteQuery(lQuery)
        End If

        If (GCommit) Then
            ' EndTransaction is given the outcome, so how the transaction is closed follows
            ' whether the insert succeeded.
            MDB.EndTransaction(ReturnValue)
        End If

        If Not (ReturnValue) Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "AddNewParamTicket"
            ' Str reserves a leading sign position for non-negative numbers, so Ticket_MinUnit 3
            ' gives " 3" and the Info ends with two spaces before the 3.
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.PriceGroup_Code.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit)
        End If

        ' The result is returned by assigning to the function name.
        AddNewParamTicket = ReturnValue
    End Function

    ''' <summary>
    ''' Rewrites every non-key column of one ParamTicket row; the six key columns appear only in the
    ''' WHERE clause, so an update can never move a row to another key.
    ''' </summary>
    Public Function UpdateParamTicket(ByVal ParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        Dim ReturnValue As Boolean = True
        Dim lQuery As String

        lQuery = "UPDATE ParamTicket SET "
        lQuery = lQuery & " ValidityDateType=" & ParamTicket.ValidityDateType
        lQuery = lQuery & ", Duration=" & ParamTicket.Duration.VBtoSQL
        lQuery = lQuery & ", DurationUnit=" & ParamTicket.DurationUnit
        lQuery = lQuery & ", WithoutUsage=" & ParamTicket.WithoutUsage.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", ValidityDate=" & ParamTicket.ValidityDate.DateVBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", EndSeason=" & ParamTicket.EndSeason.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", Printable=" & ParamTicket.Printable.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", OnePrinting=" & ParamTicket.OnePrinting.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", Duplicate=" & ParamTicket.Duplicate.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", PriceMode=" & ParamTicket.PriceMode
        lQuery = lQuery & ", Tax_CompanyCode=" & ParamTicket.Tax_CompanyCode.VBtoSQL
        lQuery = lQuery & ", TaxCode=" & ParamTicket.TaxCode.VBtoSQL
        lQuery = lQuery & ", DefaultPrice=" & ParamTicket.DefaultPrice.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", ProrataPrice=" & ParamTicket.ProrataPrice.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", Discount=" & ParamTicket.Discount.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", Valid=" & ParamTicket.Valid.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", VariableSupport=" & ParamTicket.VariableSupport.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", Calendar_CompanyCode=" & ParamTicket.Calendar_CompanyCode.VBtoSQL
        lQuery = lQuery & ", Calendar_Code=" & ParamTicket.Calendar_Code.VBtoSQL
        lQuery = lQuery & ", Calendar_Type=" & ParamTicket.Calendar_Type.VBtoSQL
        lQuery = lQuery & ", SaleValidityRule=" & ParamTicket.SaleValidityRule
        lQuery = lQuery & ", Support_CompanyCode=" & ParamTicket.Support_CompanyCode.VBtoSQL
        lQuery = lQuery & ", Support_Code=" & ParamTicket.Support_Code.VBtoSQL
        lQuery = lQuery & ", CRetraining=" & ParamTicket.CRetraining.VBtoSQL(MDB.BaseType)
        ' The space before "=" is harmless in SQL; the column is still CRetrainingType.
        lQuery = lQuery & ", CRetrainingType =" & ParamTicket.CRetrainingType
        lQuery = lQuery & ", CDuplicate=" & ParamTicket.CDuplicate.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", CSupport_CompanyCode=" & ParamTicket.CSupport_CompanyCode.VBtoSQL
        lQuery = lQuery & ", CSupport_Code=" & ParamTicket.CSupport_Code.VBtoSQL
        lQuery = lQuery & ", CVariableSupport=" & ParamTicket.CVariableSupport.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", RefundTicket_CompanyCode=" & ParamTicket.RefundTicket_CompanyCode.VBtoSQL
        lQuery = lQuery & ", RefundTicket_Code=" & ParamTicket.RefundTicket_Code.VBtoSQL
        lQuery = lQuery & ", RefundTicket_MinUnit=" & ParamTicket.RefundTicket_MinUnit.VBtoSQL
        lQuery = lQuery & ", ReloadGroupTicket_CompanyCode=" & ParamTicket.ReloadGroupTicket_CompanyCode.VBtoSQL
        lQuery = lQuery & ", ReloadGroupTicket_Code=" & ParamTicket.ReloadGroupTicket_Code.VBtoSQL
        lQuery = lQuery & ", PermissionType=" & ParamTicket.PermissionType
        lQuery = lQuery & ", PermissionNumberOfUnits=" & ParamTicket.PermissionNumberOfUnits.VBtoSQL
        lQuery = lQuery & ", DuplicatePrintingFormat_Code=" & ParamTicket.DuplicatePrintingFormat_Code.VBtoSQL
        lQuery = lQuery & ", DuplicatePrintingFormat_CompanyCode=" & ParamTicket.DuplicatePrintingFormat_CompanyCode.VBtoSQL()
        lQuery = lQuery & ", ExternalRef=" & ParamTicket.ExternalRef.VBtoSQL
        lQuery = lQuery & ", DepositAllowed=" & ParamTicket.DepositAllowed.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", B2CRequired=" & ParamTicket.B2CRequired.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", PaylaterContractOver_CompanyCode=" & ParamTicket.PaylaterContractOver_CompanyCode.VBtoSQL
        lQuery = lQuery & ", PaylaterContractOver_Code=" & ParamTicket.PaylaterContractOver_Code.VBtoSQL
        lQuery = lQuery & ", PaylaterContractOver_Type=" & ParamTicket.PaylaterContractOver_Type
        lQuery = lQuery & ", PaylaterContractRefund_CompanyCode=" & ParamTicket.PaylaterContractRefund_CompanyCode.VBtoSQL
        lQuery = lQuery & ", PaylaterContractRefund_Code=" & ParamTicket.PaylaterContractRefund_Code.VBtoSQL
        lQuery = lQuery & ", PaylaterContractRefund_Type=" & ParamTicket.PaylaterContractRefund_Type
        lQuery = lQuery & ", LinkedCancelable=" & ParamTicket.LinkedCancelable.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", TomorrowSaleAllowed=" & ParamTicket.TomorrowSaleAllowed.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", DepositRequired=" & ParamTicket.DepositRequired.VBtoSQL(MDB.BaseType)
        lQuery = lQuery & ", EndValidityReference_CompanyCode=" & ParamTicket.EndValidityReference_CompanyCode.VBtoSQL
        lQuery = lQuery & ", EndValidityReference_Code=" & ParamTicket.EndValidityReference_Code.VBtoSQL

        ' VBtoSQLEgal follows the column name directly with no "=", so it supplies both the
        ' comparison and the value.
        lQuery = lQuery & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
        lQuery = lQuery & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        lQuery = lQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
        lQuery = lQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        lQuery = lQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
        ' Ticket_MinUnit is a plain number, so the equals sign is written here rather than by a
        ' helper.
        lQuery = lQuery & " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit

        If (GCommit) Then
            ReturnValue = MDB.BeginTransaction
        End If

        If (ReturnValue) Then
            ReturnValue = MDB.ExecuteQuery(lQuery)
        End If

        If (GCommit) Then
            MDB.EndTransaction(ReturnValue)
        End If

        If Not (ReturnValue) Then
            GDI.Error.Class = "GMParamTicket"
            GDI.Error.Method = "UpdateParamTicket"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.PriceGroup_Code.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit)
        End If

        UpdateParamTicket = ReturnValue
    End Function

    ''' <summary>
    ''' Removes a ParamTicket row together with the rows in four other tables that refer to the same
    ''' price group and ticket, all inside one transaction when GCommit is set.
    ''' </summary>
    Public Function DeleteParamTicket(ByVal ParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        Dim ReturnValue As Boolean = True
        Dim lQuery As String

        ' The transaction is opened before the first delete so all five statements stand or fall
        ' together; each later step runs only while every previous step has succeeded.
        If (GCommit) Then
            ReturnValue = MDB.BeginTransaction
        End If

        If (ReturnValue) Then

            ' Dependent rows are removed first, and the ParamTicket row itself only at the end.
            lQuery = "DELETE FROM PriceGroupTicketPrintFormat"
            lQuery = lQuery & " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            lQuery = lQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit
            ReturnValue = MDB.ExecuteQuery(lQuery)
        End If

        If (ReturnValue) Then

            lQuery = " DELETE FROM PriceGroupTicketSupport "
            lQuery = lQuery & " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            lQuery = lQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit

            ReturnValue = MDB.ExecuteQuery(lQuery)
        End If

        If (ReturnValue) Then

            ' These child tables are matched on price group, ticket and minimum unit only, without
            ' the row's own CompanyCode.
            lQuery = "DELETE FROM PriceGroupTicketMoreInfo"
            lQuery = lQuery & " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            lQuery = lQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit
            ReturnValue = MDB.ExecuteQuery(lQuery)
        End If


        If (ReturnValue) Then

            ' In PriceGroupLinkTicket the ticket is matched through the MTicket_ columns.
            lQuery = "DELETE FROM PriceGroupLinkTicket"
            lQuery = lQuery & " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            lQuery = lQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            lQuery = lQuery & " AND MTicket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            lQuery = lQuery & " AND MTicket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            lQuery = lQuery & " AND MTicket_MinUnit=" & ParamTicket.Ticket_MinUnit
            ReturnValue = MDB.ExecuteQuery(lQuery)
        End If

        If (ReturnValue) Then

            ' Only this last delete also filters on CompanyCode, matching the full key used by the
            ' update.
            lQuery = "DELETE FROM ParamTicket"
            lQuery = lQuery & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
            lQuery = lQuery & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            lQuery = lQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            lQuery = lQuery & " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit

            ReturnValue = MDB.ExecuteQuery(lQuery)
        End If

        If (GCommit) Then
            ' A failure at any step skips the remaining deletes, and EndTransaction receives that
            ' failed outcome.
            MDB.EndTransaction(ReturnValue)
        End If

        If Not (ReturnValue) Then
            GDI.Error.Class = "GMParamTicket"
            GDI.Error.Method = "DeleteParamTicket"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.PriceGroup_Code.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit)
        End If

        DeleteParamTicket = ReturnValue
    End Function


#Region " Validity"

    ''' <summary>
    ''' Inserts one Validity row; Usage, SortOrder and RefUnit are joined as plain numbers, while
    ''' the other fields supply their own SQL literals.
    ''' </summary>
    Public Function AddNewValidity(ByVal Validity As GValidity, ByVal GCommit As Boolean) As Boolean
        Dim lQuery As String
        Dim ReturnValue As Boolean = True

        lQuery = "INSERT INTO Validity (CompanyCode,Code,Label,Usage,ExternalRef,SortOrder,RefUnit,NumberOfRefUnit)"
        lQuery = lQuery & " VALUES (" & Validity.CompanyCode.VBtoSQL
        lQuery = lQuery & "," & Validity.Code.VBtoSQL
        lQuery = lQuery & "," & Validity.Label.VBtoSQL
        lQuery = lQuery & "," & Validity.Usage
        lQuery = lQuery & "," & Validity.ExternalRef.VBtoSQL
        lQuery = lQuery & "," & Validity.SortOrder
        lQuery = lQuery & "," & Validity.RefUnit
        lQuery = lQuery & "," & Validity.NumberOfRefUnit.VBtoSQL
        lQuery = lQuery & ")"

        If (GCommit) Then
            ReturnValue = MDB.BeginTransaction
        End If

        If (ReturnValue) Then
            ReturnValue = MDB.ExecuteQuery(lQuery)
        End If

        If (GCommit) Then
            MDB.EndTransaction(ReturnValue)
        End If

        If Not (ReturnValue) Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "AddNewValidity"
            GDI.Error.Info = Validity.CompanyCode.Value & " " & Validity.Code.Value & " " & Validity.Usage
        End If

        AddNewValidity = ReturnValue
    End Function

    ''' <summary>
    ''' Updates label, external reference, sort order, reference unit and unit count of one Validity
    ''' row; the key fields CompanyCode, Code and Usage only select the row and are not changed.
    ''' </summary>
    Public Function UpdateValidity(ByVal Validity As GValidity, ByVal GCommit As Boolean) As Boolean
        Dim lQuery As String
        Dim ReturnValue As Boolean = True


        lQuery = "UPDATE Validity SET Label=" & Validity.Label.VBtoSQL
        lQuery = lQuery & ",ExternalRef=" & Validity.ExternalRef.VBtoSQL
        lQuery = lQuery & ",SortOrder=" & Validity.SortOrder
        lQuery = lQuery & ",RefUnit=" & Validity.RefUnit
        lQuery = lQuery & ",NumberOfRefUnit=" & Validity.NumberOfRefUnit.VBtoSQL
        lQuery = lQuery & " WHERE CompanyCode" & Validity.CompanyCode.VBtoSQLEgal
        lQuery = lQuery & " AND Code" & Validity.Code.VBtoSQLEgal
        lQuery = lQuery & " AND Usage=" & Validity.Usage

        If (GCommit) Then
            ReturnValue = MDB.BeginTransaction
        End If

        If (ReturnValue) Then
            ReturnValue = MDB.ExecuteQuery(lQuery)
        End If

        If (GCommit) Then
            MDB.EndTransaction(ReturnValue)
        End If

        If Not (ReturnValue) Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UpdateValidity"
            GDI.Error.Info = Validity.CompanyCode.Value & " " & Validity.Code.Value & " " & Validity.Usage
        End If

        UpdateValidity = ReturnValue
    End Function

    ''' <summary>
    ''' Gives the listed validities SortOrder values 1, 2, 3 in list order and pushes all unlisted
    ''' rows of the last listed company after them.
    ''' </summary>
    Public Function UpdateValiditySortOrder(ByVal Validities As List(Of GValidity), ByVal GCommit As Boolean) As Boolean
        Dim lValidity As GValidity
        Dim lQuery As String
        Dim lOrder As Long = 1
        Dim lCompanyCode As New GBString

        ' The function name is the result; it stays False when GCommit is set and BeginTransaction
        ' fails, in which case nothing runs and no transaction is ended.
        UpdateValiditySortOrder = False

        ' The reset clears SortOrder on every row of each listed company first, so a leftover 0
        ' marks a row that was not in the list. With GCommit the reset runs in the same
        ' transaction as the numbering below.
        If (Not GCommit OrElse MDB.BeginTransaction) Then
            UpdateValiditySortOrder = True

            ' The reset runs once per list entry, so a company with several entries is reset
            ' several times with the same effect; once a reset fails, the remaining ones are
            ' skipped.
            For Each lValidity In Validities
                lQuery = "UPDATE Validity SET SortOrder=0 WHERE CompanyCode" & lValidity.CompanyCode.VBtoSQLEgal
                If (UpdateValiditySortOrder) Then
                    UpdateValiditySortOrder = MDB.ExecuteQuery(lQuery)
                End If
            Next lValidity

            ' lOrder starts at 1 and rises for every entry, even one whose update is skipped, so
            ' positions follow the list exactly.
            For Each lValidity In Validities

                lQuery = "UPDATE Validity SET"
                lQuery = lQuery & " SortOrder=" & lOrder
                lQuery = lQuery & " WHERE CompanyCode" & lValidity.CompanyCode.VBtoSQLEgal
                lQuery = lQuery & " AND Code" & lValidity.Code.VBtoSQLEgal
                lQuery = lQuery & " AND Usage=" & lValidity.Usage

                If (UpdateValiditySortOrder) Then
                    UpdateValiditySortOrder = MDB.ExecuteQuery(lQuery)
                End If

                lOrder = lOrder + 1
                ' Only the company of the last processed entry is remembered; it is the one whose
                ' leftover rows get numbered below.
                lCompanyCode.Value = lValidity.CompanyCode.Value

                ' When a reset already failed, no numbering query runs and this branch fires on
                ' the first entry, so the error info then names that entry.
                If Not (UpdateValiditySortOrder) Then
                    GDI.Error.Class = "GMTicket"
                    GDI.Error.Method = "UpdateValiditySortOrder"
                    GDI.Error.Info = lValidity.CompanyCode.Value & " " & lValidity.Code.Value
                    Exit For
                End If

            Next lValidity

            ' Example: entries A, B, C of company X receive 1, 2 and 3, lOrder ends at 4, and
            ' every X row still at 0 (say D and E) gets 4, so unlisted rows share one value after
            ' the listed ones.
            If (UpdateValiditySortOrder) Then
                lQuery = "UPDATE Validity SET"
                lQuery = lQuery & " SortOrder=" & lOrder
                lQuery = lQuery & " WHERE CompanyCode" & lCompanyCode.VBtoSQLEgal
                lQuery = lQuery & " AND SortOrder=0"

                UpdateValiditySortOrder = MDB.ExecuteQuery(lQuery)

                If Not (UpdateValiditySortOrder) Then
                    GDI.Error.Class = "GMTicket"
                    GDI.Error.Method = "UpdateValiditySortOrder"
                    GDI.Error.Info = lCompanyCode.Value
                End If

            End If

            If (GCommit) Then
                ' The reset, numbering and trailing update are closed together with the final
                ' outcome.
                MDB.EndTransaction(UpdateValiditySortOrder)
            End If

        End If

    End Function

    ''' <summary>
    ''' Deletes a validity's localized labels and then its Validity row, in one transaction when
    ''' GCommit is set.
    ''' </summary>
    Public Function DeleteValidity(ByVal Validity As GValidity, ByVal GCommit As Boolean) As Boolean
        Dim ReturnValue As Boolean = True
        Dim lQuery As String

        If (GCommit) Then
            ReturnValue = MDB.BeginTransaction
        End If

        If (ReturnValue) Then
            ' Labels are removed first, using the same company, code and usage with the validity
            ' object type.
            ReturnValue = MLocalizedLabel.DeleteAll(Validity.CompanyCode, Validity.Code, Validity.Usage, GDeclaration.ELocalizationObjectType.EValidity, False)
        End If

        lQuery = "DELETE FROM Validity"
        lQuery = lQuery & " WHERE CompanyCode" & Validity.CompanyCode.VBtoSQLEgal
        lQuery = lQuery & " AND Code" & Validity.Code.VBtoSQLEgal
        lQuery = lQuery & " AND Usage=" & Validity.Usage

        ' The Validity row is deleted only if the label delete succeeded, so a failed label
        ' removal leaves the validity in place.
        If (ReturnValue) Then
            ReturnValue = MDB.ExecuteQuery(lQuery)
        End If

        If (GCommit) Then
            MDB.EndTransaction(ReturnValue)
        End If

        If Not (ReturnValue) Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteUnit"
            GDI.Error.Info = Validity.CompanyCode.Value & " " & Validity.Code.Value & " " & Validity.Usage
        End If

        DeleteValidity = ReturnValue
    End Function

    ''' <summary>
    ''' Sets SortOrder to 0 on every Validity row; the statement has no WHERE clause, so all
    ''' companies are affected.
    ''' </summary>
    Public Function ResetValiditySortOrder(ByVal GCommit As Boolean) As Boolean
        Dim lQuery As String
        Dim ReturnValue As Boolean

        ReturnValue = True

        lQuery = "UPDATE Validity SET"
        lQuery = lQuery & " SortOrder=0"

        If (GCommit) Then
            ReturnValue = MDB.BeginTransaction
        End If

        If (ReturnValue) Then
            ReturnValue = MDB.ExecuteQuery(lQuery)
        End If

        If (GCommit) Then
            MDB.EndTransaction(ReturnValue)
        End If

        If Not (ReturnValue) Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "ResetValiditySortOrder"
            GDI.Error.Info = String.Empty
        End If

        ResetValiditySortOrder = ReturnValue
    End Function

    ''' <summary>
    ''' Loads one validity by its full key into the caller's Validity object and returns True only
    ''' when exactly one row matches.
    ''' </summary>
    Public Function FindValidity(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Usage As Integer, ByRef Validity As GValidity) As Boolean
        Dim lQuery As String
        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim ReturnValue As Boolean
        Dim NumberOfRecord As Integer

        lQuery = " SELECT CompanyCode,Code,Label,Usage,ExternalRef,SortOrder,RefUnit,NumberOfRefUnit"
        lQuery = lQuery & " FROM Validity"
        lQuery = lQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        lQuery = lQuery & " AND Code" & Code.VBtoSQLEgal
        lQuery = lQuery & " AND Usage=" & Usage

        ' NumberOfRecord is filled by the query call and drives the not-found check.
        ReturnValue = MDB.ExecuteQueryWithResult(lQuery, ResultSet, NumberOfRecord)

        If (ReturnValue) Then
            ' Zero rows and several rows are both reported as "Validity not found", and Validity
            ' is left untouched.
            If (NumberOfRecord <> 1) Then
                GDI.Error.InitWithString("Validity not found", GBasic.GDeclaration.EErrorLevel.ELError, "GMTicket", "", "", "", 0, "")
                ReturnValue = False
            Else

                ' InitWithResult copies the current row's columns into Validity.
                InitWithResult(ResultSet, Validity)

            End If
        End If

        ' The result set is closed whether or not a row was found.
        If Not (ResultSet Is Nothing) Then
            ResultSet.Close()
        End If

        FindValidity = ReturnValue
    End Function

    ''' <summary>
    ''' Returns every validity whose ExternalRef matches, across all companies and usages; the
    ''' result is Nothing when the query fails and an empty collection when nothing matches.
    ''' </summary>
    Public Function FindValidityByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GValidity)
        Dim lQuery As String
        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim NumberOfRecord As Integer
        Dim lValidity As GValidity
        Dim lValidities As GBasic.GGenericCollection(Of GValidity) = Nothing

        lQuery = " SELECT CompanyCode,Code,Label,Usage,ExternalRef,SortOrder,RefUnit,NumberOfRefUnit"
        lQuery = lQuery & " FROM Validity"
        lQuery = lQuery & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        If (MDB.ExecuteQueryWithResult(lQuery, ResultSet, NumberOfRecord)) Then

            lValidities = New GBasic.GGenericCollection(Of GValidity)

            Do While Not (ResultSet.EOF)
                ' Each row gets a new GValidity so the collection entries are distinct objects.
                lValidity = New GValidity()
                InitWithResult(ResultSet, lValidity)
                lValidities.Add(lValidity, Nothing, Nothing, Nothing)
                ResultSet.MoveNext()
            Loop

        End If

        If Not (ResultSet Is Nothing) Then
            ResultSet.Close()
        End If

        FindValidityByExternalRef = lValidities

    End Function

    ''' <summary>
    ''' Appends all validities of one company to the caller's list, in the order from
    ''' GDI.OrderByClause; the list is not cleared first and must not be Nothing.
    ''' </summary>
    Public Function FindAllValidities(
                                     ByVal CompanyCode As GBasic.GBString,
                                     ByRef Validities As List(Of GValidity)
                                     ) As Boolean
        Dim lQuery As String
        Dim rs As GMDBResultSet = Nothing
        Dim lReturnValue As Boolean
        Dim lValidity As New GValidity
        Dim Count As Integer

        Try

            ' SELECT * returns every column, and InitWithResult takes the fields it needs from
            ' each row.
            lQuery = " SELECT * FROM Validity "
            lQuery = lQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            ' The ORDER BY text comes from GDI for this company and the validity category data
            ' type.
            lQuery = lQuery & GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTValidityCategory, "")

            lReturnValue = MDB.ExecuteQueryWithResult(lQuery, rs, Count)

            If lReturnValue Then

                Do While Not (rs.EOF)

                    InitWithResult(rs, lValidity)
                    Validities.Add(lValidity)
                    ' A fresh GValidity is created after each Add; reusing one object would make
                    ' every list entry point to the last row read.
                    lValidity = Nothing
                    lValidity = New GValidity

                    rs.MoveNext()

                Loop

            End If

            ' On a failed query the list is left unchanged and False is returned.
            FindAllValidities = lReturnValue

        Finally
            ' The Finally block closes the result set even if reading a row throws, before the
            ' exception leaves the method.
            If Not (rs Is Nothing) Then
                rs.Close()
            End If
        End Try

    End Function

#End Region

End Class
