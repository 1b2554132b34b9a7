' Reads and writes ticketing reference rows (units, tickets with their default parameter row, and
' customer types) by building SQL text and running it through MDB. Each value is formatted by its
' own VBtoSQL-style helper, and key filters are built from VBtoSQLEgal suffixes. Write methods
' take a GCommit flag: when True they open and close their own transaction, and when False they
' run inside the caller's transaction. On failure they fill GDI.Error with class, method and key.
' FindFirstUnit and FindNextUnit share one open result set, so FindFirstUnit must succeed before
' FindNextUnit is called.
Imports GBasic
Imports GBasic.GDeclaration

Partial Friend Class GMTicket

    ''' <summary>
    ''' Copies one customer-type row from the current result-set position into CustomerType, which
    ''' the caller must already have created, since only its members are assigned.
    ''' </summary>
    Private Sub InitCustomerTypeFromResultSet(ByVal CustomerTypeResult As GMDBResultSet, ByRef CustomerType As GCustomerType)
        CustomerType.CompanyCode.SQLToVB(CustomerTypeResult.rdoColumns("CompanyCode").Value)
        CustomerType.Code.SQLToVB(CustomerTypeResult.rdoColumns("Code").Value)
        CustomerType.Label.SQLToVB(CustomerTypeResult.rdoColumns("Label").Value)
        ' A NULL age bound is stored as -1 so the integer field always holds a value; for example,
        ' a row with AgeMin NULL and AgeMax 12 gives AgeMin -1 and AgeMax 12.
        If CustomerTypeResult.rdoColumns("AgeMin").Value IsNot System.DBNull.Value Then
            CustomerType.AgeMin = CustomerTypeResult.rdoColumns("AgeMin").Value
        Else
            CustomerType.AgeMin = -1
        End If
        If CustomerTypeResult.rdoColumns("AgeMax").Value IsNot System.DBNull.Value Then
            CustomerType.AgeMax = CustomerTypeResult.rdoColumns("AgeMax").Value
        Else
            CustomerType.AgeMax = -1
        End If

        CustomerType.InsertDate.SQLToVB(CustomerTypeResult.rdoColumns("InsertDate").Value)
        CustomerType.UpdateDate.SQLToVB(CustomerTypeResult.rdoColumns("UpdateDate").Value)
        CustomerType.ExternalRef.SQLToVB(CustomerTypeResult.rdoColumns("ExternalRef").Value)
        CustomerType.SortOrder = CustomerTypeResult.rdoColumns("SortOrder").Value
    End Sub

    '---------------------------------------
    ' Procedure:    MTicket.AddNewUnit
    '
    ' Description : Add a unit to the database
    '
    ' Parameters:   (In)GUnit
    ' Return value: True if success
    ' Modifications:
    '---------------------------------------
    Public Function AddNewUnit(ByVal Unit As GUnit, ByVal GCommit As Boolean) As Boolean
        Dim SqlQuery As String
        Dim Success As Boolean = True

        ' The column list and the VALUES list are built in the same order, so adding a column
        ' means adding its value at the matching position.
        SqlQuery = " INSERT INTO Unit (CompanyCode,Code,Label,RefUnit,NumberOfRefUnit,"
        SqlQuery += "InsertDate,UpdateDate,ExternalRef)"
        SqlQuery += " VALUES (" & Unit.CompanyCode.VBtoSQL
        SqlQuery += "," & Unit.Code.VBtoSQL
        SqlQuery += "," & Unit.Label.VBtoSQL
        ' RefUnit is written through CStr as a bare number with no quoting, unlike the GB-typed
        ' members that format themselves.
        SqlQuery += "," & CStr(Unit.RefUnit)
        SqlQuery += "," & Unit.NumberOfRefUnit.VBtoSQL
        SqlQuery += "," & Unit.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        SqlQuery += "," & Unit.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        SqlQuery += "," & Unit.ExternalRef.VBtoSQL
        SqlQuery += ")"

        ' With GCommit False no transaction is opened here, and Success stays True from its
        ' initialisation, so the insert runs inside whatever transaction the caller holds.
        If GCommit Then Success = MDB.BeginTransaction

        If Success Then Success = MDB.ExecuteQuery(SqlQuery)

        ' The outcome is passed to EndTransaction whether the failure came from BeginTransaction
        ' or from the query itself.
        If GCommit Then MDB.EndTransaction(Success)

        ' The error context names the class, the method and the company/code key so the caller can
        ' report which unit failed.
        If Not Success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "AddNewUnit"
            GDI.Error.Info = Unit.CompanyCode.Value + " " + Unit.Code.Value
        End If
        AddNewUnit = Success
    End Function

    '---------------------------------------
    ' Procedure:    MTicket.UpdateUnit
    '
    ' Description : Update a unit in the database
    '
    ' Parameters:   (In)GUnit
    ' Return value: True if success
    ' Modifications:
    '---------------------------------------
    Public Function UpdateUnit(ByVal Unit As GUnit, ByVal GCommit As Boolean) As Boolean
        Dim SqlQuery As String
        Dim Success As Boolean = True

        ' Only the descriptive columns and UpdateDate are rewritten. InsertDate and the key
        ' columns stay as stored, so a unit's key cannot be changed through this method.
        SqlQuery = " UPDATE Unit SET"
        SqlQuery += " Label = " & Unit.Label.VBtoSQL
        SqlQuery += ", RefUnit = " & CStr(Unit.RefUnit)
        SqlQuery += ", NumberOfRefUnit = " & Unit.NumberOfRefUnit.VBtoSQL
        SqlQuery += ", UpdateDate = " & Unit.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        SqlQuery += ",ExternalRef=" & Unit.ExternalRef.VBtoSQL
        ' VBtoSQLEgal supplies the comparison and literal that follow the column name. CompanyCode
        ' plus Code form the row key used by every single-unit query here.
        SqlQuery += " WHERE CompanyCode" & Unit.CompanyCode.VBtoSQLEgal
        SqlQuery += " AND Code" & Unit.Code.VBtoSQLEgal

        If GCommit Then Success = MDB.BeginTransaction

        If Success Then Success = MDB.ExecuteQuery(SqlQuery)

        If GCommit Then MDB.EndTransaction(Success)

        If Not Success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UpdateUnit"
            GDI.Error.Info = Unit.CompanyCode.Value + " " + Unit.Code.Value
        End If
        UpdateUnit = Success
    End Function

    '---------------------------------------
    ' Procedure:    MTicket.DeleteUnit
    '
    ' Description : Delete a Unit from the database
    '
    ' Parameters:   (In)Unit
    ' Return value: True if success
    ' Modifications:
    '---------------------------------------
    Public Function DeleteUnit(ByVal Unit As GUnit, ByVal GCommit As Boolean) As Boolean
        Dim SqlQuery As String
        Dim Success As Boolean = True

        ' Dependent data is removed before the Unit row, in this order: localized labels for the
        ' unit, localized labels for its validities, then the validities themselves. Each step
        ' passes False for its own commit so all of them share this transaction, and each step
        ' runs only if the previous one succeeded.
        If GCommit Then Success = MDB.BeginTransaction
        If Success Then Success = MLocalizedLabel.DeleteAll(Unit.CompanyCode, Unit.Code, 0, GDeclaration.ELocalizationObjectType.EUnit, False)
        If Success Then Success = MLocalizedLabel.DeleteAll(Unit.CompanyCode, Unit.Code, GDeclaration.ELocalizationObjectType.EValidity, False)
        If Success Then Success = GGlobal.MTicket.DeleteValidities(Unit.CompanyCode, Unit.Code, False)

        ' The Unit row itself is deleted last, after its dependents.
        SqlQuery = "DELETE FROM Unit"
        SqlQuery += " WHERE CompanyCode" & Unit.CompanyCode.VBtoSQLEgal
        SqlQuery += " AND Code" & Unit.Code.VBtoSQLEgal
        If Success Then Success = MDB.ExecuteQuery(SqlQuery)

        If GCommit Then MDB.EndTransaction(Success)

        If Not Success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteUnit"
            GDI.Error.Info = Unit.CompanyCode.Value + " " + Unit.Code.Value
        End If

        DeleteUnit = Success
    End Function

    '---------------------------------------
    ' Procedure:    MTicket.FindUnit
    '
    ' Description : Find a unit identified by CompanyCode and Code
    '
    ' Parameters:   (In)CompanyCode
    '               (In)Code
    '               (Out)Unit
    ' Return value: True if found
    ' Modifications:
    '---------------------------------------
    Public Function FindUnit(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Unit As GUnit) As Boolean
        Dim SqlQuery As String
        Dim UnitResult As GMDBResultSet = Nothing
        Dim Found As Boolean
        Dim Count As Integer

        ' The selected columns match those read by InitUnitFromResultSet, which reads by column
        ' name.
        SqlQuery = " SELECT CompanyCode,Code,Label,RefUnit,NumberOfRefUnit,InsertDate,UpdateDate,ExternalRef"
        SqlQuery += " FROM Unit "
        SqlQuery += " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SqlQuery += " AND Code" & Code.VBtoSQLEgal

        ' Unit is filled only when exactly one row comes back; otherwise it is left as the caller
        ' passed it.
        Found = MDB.ExecuteQueryWithResult(SqlQuery, UnitResult, Count)

        If Found Then
            ' Any row count other than one, including zero, is treated as not found. It raises a
            ' small-warning error whose info is the company code and code joined with no
            ' separator, for example "C1" and "KM" give "C1KM".
            If Count = 1 Then
                InitUnitFromResultSet(UnitResult, Unit)
            Else
                GDI.Error.Init(MMessage, MyDomain, 2, EErrorLevel.EHSmallWarning, _
                "GMTicket", "FindUnit", CompanyCode.Value + Code.Value, "", 0, "")
                Found = False
            End If
        End If

        ' The result set is closed on every path because this method does not keep a cursor open.
        If Not UnitResult Is Nothing Then UnitResult.Close()

        FindUnit = Found
    End Function

    '---------------------------------------
    ' Procedure:    MTicket.FindUnitByExternalRef
    '
    ' Description : find unit(s) by the given external ref.
    '
    ' Parameters:   (In)ExternalRef
    ' Return value: Collection of unit.
    ' Modifications:
    '---------------------------------------
    Public Function FindUnitByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GUnit)
        Dim SqlQuery As String
        Dim UnitResult As GMDBResultSet = Nothing
        Dim Count As Integer
        Dim Output As GGenericCollection(Of GUnit) = Nothing

        SqlQuery = " SELECT CompanyCode,Code,Label,RefUnit,NumberOfRefUnit,InsertDate,UpdateDate,ExternalRef"
        SqlQuery += " FROM Unit "
        ' ExternalRef is not part of the key, so several units, possibly across companies, can
        ' match and all are returned.
        SqlQuery += " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        ' Output stays Nothing when the query reports failure, so callers must test for Nothing
        ' before using the collection.
        If MDB.ExecuteQueryWithResult(SqlQuery, UnitResult, Count) Then
            Output = New GGenericCollection(Of GUnit)
            While Not UnitResult.EOF
                ' A new GUnit is created for each row because the collection keeps the object
                ' itself; reusing one instance would leave every entry pointing at the last row.
                Dim Unit As New GUnit()
                InitUnitFromResultSet(UnitResult, Unit)
                Output.Add(Unit, Nothing, Nothing, Nothing)
                UnitResult.MoveNext()
            End While
        End If

        If Not UnitResult Is Nothing Then UnitResult.Close()

        Return Output
    End Function

    '---------------------------------------
    ' Procedure:    MTicket.FindFirstUnit
    '
    ' Description : Find the first unit of the given company
    '
    ' Parameters:   (In)Company
    '               (In)WithSuppliers
    '               (Out)Unit
    ' Return value: 
    ' Modifications:
    '---------------------------------------
    Public Function FindFirstUnit(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Unit As GUnit) As Boolean
        Dim SqlQuery As String
        Dim Count As Integer
        Dim Success As Boolean

        ' Rows are ordered by Code, so FindFirstUnit followed by repeated FindNextUnit calls walks
        ' the company's units in code order.
        SqlQuery = " SELECT CompanyCode,Code,Label,RefUnit,NumberOfRefUnit,InsertDate,UpdateDate,ExternalRef"
        SqlQuery += " FROM Unit "
        SqlQuery += " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        SqlQuery += " ORDER BY Code"

        ' UnitResult here is not a local: it is the cursor that FindNextUnit continues from. On
        ' success it is deliberately left open.
        Success = MDB.ExecuteQueryWithResult(SqlQuery, UnitResult, Count)

        ' A zero-row result is turned into failure, and the cursor is closed at once because
        ' FindNextUnit will not be called for it.
        If Count = 0 Then
            If Not UnitResult Is Nothing Then
                UnitResult.Close()
            End If
            Success = False
        End If

        If Success Then
            InitUnitFromResultSet(UnitResult, Unit)
        End If

        If Not Success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "FindFirstUnit"
            GDI.Error.Info = Company.Code.Value
        End If

        FindFirstUnit = Success
    End Function

    '---------------------------------------
    ' Procedure:    MTicket.FindNextUnit
    '
    ' Description : find next unit. see FindFirstUnit
    '
    ' Parameters:   (Out)Unit
    ' Return value: 
    ' Modifications:
    '---------------------------------------
    Public Function FindNextUnit(ByRef Unit As GUnit) As Boolean
        ' Advances the cursor opened by FindFirstUnit and fills Unit from the new row. At end of
        ' data it closes the cursor and returns False, leaving Unit unchanged.
        Dim Success As Boolean = True
        UnitResult.MoveNext()
        If UnitResult.EOF Then
            Success = False
            UnitResult.Close()
        End If
        If Success Then
            InitUnitFromResultSet(UnitResult, Unit)
        End If
        FindNextUnit = Success
    End Function

    ''' <summary>
    ''' Fills an existing GUnit from the current row; the caller must create Unit, since only its
    ''' members are set.
    ''' </summary>
    Private Sub InitUnitFromResultSet(ByVal UnitResult As GMDBResultSet, ByRef Unit As GUnit)
        Unit.CompanyCode.SQLToVB(UnitResult.rdoColumns("CompanyCode").Value)
        Unit.Code.SQLToVB(UnitResult.rdoColumns("Code").Value)
        Unit.Label.SQLToVB(UnitResult.rdoColumns("Label").Value)
        Unit.RefUnit = UnitResult.rdoColumns("RefUnit").Value
        Unit.NumberOfRefUnit.Value = UnitResult.rdoColumns("NumberOfRefUnit").Value
        Unit.InsertDate.SQLToVB(UnitResult.rdoColumns("InsertDate").Value)
        Unit.UpdateDate.SQLToVB(UnitResult.rdoColumns("UpdateDate").Value)
        Unit.ExternalRef.SQLToVB(UnitResult.rdoColumns("ExternalRef").Value)
    End Sub

    ''' <summary>
    ''' Recomputes each ticket's Label from its product type, customer type and validity (or unit)
    ''' labels and saves it. It stops at the first lookup or update failure, and with GCommit the
    ''' whole batch shares one transaction.
    ''' </summary>
    Public Function RebuildAllTicketsLabels(ByVal Tickets As GCollectionGTicket, ByVal GCommit As Boolean) As Boolean
        Dim loTicket As GTicket
        Dim loValidity As New GValidity
        Dim loCustomerType As New GCustomerType
        Dim loProductType As New GProductType
        Dim loUnit As New GUnit
        Dim lsValidity As String = ""
        Dim gbSuccess As Boolean = True

        ' An empty collection opens no transaction and returns True.
        If Tickets.Count > 0 Then
            If GCommit Then gbSuccess = MDB.BeginTransaction
            For Each loTicket In Tickets
                If gbSuccess Then gbSuccess = GDI.FindCustomerType(loTicket.CustomerType_CompanyCode, loTicket.CustomerType_Code, loCustomerType)
                If gbSuccess Then gbSuccess = GDI.FindProductType(loTicket.ProductType_CompanyCode, loTicket.ProductType_Code, loProductType)
                If gbSuccess Then
                    ' A validity matching the unit and the ticket's MinUnit supplies the third
                    ' part of the label. Only when none is found does the unit's own label serve
                    ' instead, and a missing unit then fails the whole rebuild.
                    If GDI.FindValidity(loTicket.Unit_CompanyCode, loTicket.Unit_Code, loTicket.MinUnit, loValidity) Then
                        lsValidity = loValidity.Label.Value
                    Else
                        gbSuccess = GDI.FindUnit(loTicket.Unit_CompanyCode, loTicket.Unit_Code, loUnit)
                        If gbSuccess Then lsValidity = loUnit.Label.Value
                    End If
                End If
                If gbSuccess Then
                    ' Parts are joined with single spaces; for example, product type "Ski",
                    ' customer type "Adult" and validity "Day" give "Ski Adult Day".
                    loTicket.Label.Value = loProductType.Label.Value & " " & loCustomerType.Label.Value & " " & lsValidity
                    gbSuccess = loTicket.Update(False)
                End If
                ' The loop exits on the first failure, so later tickets keep their old labels, and
                ' the False result is handed to EndTransaction.
                If Not gbSuccess Then Exit For
            Next
            If GCommit Then MDB.EndTransaction(gbSuccess)
        End If
        Return gbSuccess
    End Function

    '---------------------------------------
    ' Procedure:    MTicket.AddNewTicket
    '
    ' Description : Add a ticket to the database
    '
    ' Parameters:   (In)Ticket
    ' Return value: True if success
    ' Modifications:
    '---------------------------------------
    Public Function AddNewTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim SqlQuery As String
        Dim Success As Boolean = True

        ' Creates the Ticket row and then a default ParamTicket row for the reserved price group.
        ' Both inserts run in one transaction when GCommit is True.
        SqlQuery = " INSERT INTO Ticket (CompanyCode,Code,MinUnit,MaxUnit,Type,Label,InsertDate,UpdateDate,"
        SqlQuery += "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        SqlQuery += "Unit_CompanyCode,Unit_Code,UsedForStock,SortOrder)"
        SqlQuery += " VALUES (" & Ticket.CompanyCode.VBtoSQL
        SqlQuery += "," & Ticket.Code.VBtoSQL
        SqlQuery += "," & CStr(Ticket.MinUnit)
        SqlQuery += "," & CStr(Ticket.MaxUnit)
        SqlQuery += "," & CStr(Ticket.TType)
        SqlQuery += "," & Ticket.Label.VBtoSQL
        SqlQuery += "," & Ticket.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        SqlQuery += "," & Ticket.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        SqlQuery += "," & Ticket.ProductType_CompanyCode.VBtoSQL
        SqlQuery += "," & Ticket.ProductType_Code.VBtoSQL
        SqlQuery += "," & Ticket.CustomerType_CompanyCode.VBtoSQL
        SqlQuery += "," & Ticket.CustomerType_Code.VBtoSQL
        SqlQuery += "," & Ticket.Unit_CompanyCode.VBtoSQL
        SqlQuery += "," & Ticket.Unit_Code.VBtoSQL
        SqlQuery += "," & Ticket.UsedForStock.VBtoSQL(MDB.BaseType)
        SqlQuery += "," & CStr(Ticket.SortOrder)
        SqlQuery += ")"

        If GCommit Then Success = MDB.BeginTransaction

        If Success Then Success = MDB.ExecuteQuery(SqlQuery)

        ' The ParamTicket query is built only after the Ticket insert succeeds. When it fails, the
        ' old query text is not reused because the execute at the end is also guarded by Success.
        If Success Then
            SqlQuery = "INSERT INTO ParamTicket (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,"
            SqlQuery += "Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,ValidityDateType,Duration,"
            SqlQuery += "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,"
            SqlQuery += "PriceMode,Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,"
            SqlQuery += "Calendar_CompanyCode,Calendar_Code,Calendar_Type,SaleValidityRule,Support_CompanyCode,"
            SqlQuery += "Support_Code,CRetraining,CRetrainingType,CDuplicate,CSupport_CompanyCode,"
            SqlQuery += "CSupport_Code,CVariableSupport,RefundTicket_CompanyCode,RefundTicket_Code,"
            SqlQuery += "RefundTicket_MinUnit,ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code,"
            SqlQuery += "PermissionType, PermissionNumberOfUnits,DuplicatePrintingFormat_Code,"
            SqlQuery += "DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,PaylaterContractOver_CompanyCode,"
            SqlQuery += "PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,PaylaterContractRefund_Code,"
            SqlQuery += "PaylaterContractRefund_Type,LinkedCancelable,TomorrowSaleAllowed,DepositRequired,EndValidityReference_CompanyCode,"
            SqlQuery += "EndValidityReference_Code)"
            ' The ticket's company code is used three times, as the ParamTicket company, the
            ' price-group company and the ticket company. The price-group code is the global
            ' reserved one, and the ticket key is repeated with MinUnit.
            SqlQuery += " VALUES (" & Ticket.CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.CompanyCode.VBtoSQL
            SqlQuery += "," & GGlobal.GDI.ReservedPriceGroup.VBtoSQL
            SqlQuery += "," & Ticket.CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.Code.VBtoSQL
            SqlQuery += "," & CStr(Ticket.MinUnit)
            SqlQuery += "," & CStr(Ticket.ValidityDateType)
            SqlQuery += "," & Ticket.Duration.VBtoSQL
            SqlQuery += "," & CStr(Ticket.DurationUnit)
            SqlQuery += "," & Ticket.WithoutUsage.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.ValidityDate.DateVBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.EndSeason.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.Printable.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.OnePrinting.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.Duplicate.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & CStr(Ticket.PriceMode)
            SqlQuery += "," & Ticket.Tax_CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.TaxCode.VBtoSQL
            SqlQuery += "," & Ticket.DefaultPrice.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.ProrataPrice.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.Discount.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.Valid.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.VariableSupport.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.Calendar_CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.Calendar_Code.VBtoSQL
            SqlQuery += "," & Ticket.Calendar_Type.VBtoSQL
            SqlQuery += "," & CStr(Ticket.SaleValidityRule)
            SqlQuery += "," & Ticket.Support_CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.Support_Code.VBtoSQL
            SqlQuery += "," & Ticket.CRetraining.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & CStr(Ticket.CRetrainingType)
            SqlQuery += "," & Ticket.CDuplicate.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.CSupport_CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.CSupport_Code.VBtoSQL
            SqlQuery += "," & Ticket.CVariableSupport.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.RefundTicket_CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.RefundTicket_Code.VBtoSQL
            SqlQuery += "," & Ticket.RefundTicket_MinUnit.VBtoSQL
            SqlQuery += "," & Ticket.ReloadGroupTicket_CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.ReloadGroupTicket_Code.VBtoSQL
            SqlQuery += "," & CStr(Ticket.PermissionType)
            SqlQuery += "," & Ticket.PermissionNumberOfUnits.VBtoSQL
            SqlQuery += "," & Ticket.DuplicatePrintingFormat_Code.VBtoSQL
            SqlQuery += "," & Ticket.DuplicatePrintingFormat_CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.ExternalRef.VBtoSQL
            SqlQuery += "," & Ticket.DepositAllowed.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.B2CRequired.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.PaylaterContractOver_CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.PaylaterContractOver_Code.VBtoSQL
            SqlQuery += "," & CStr(Ticket.PaylaterContractOver_Type)
            SqlQuery += "," & Ticket.PaylaterContractRefund_CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.PaylaterContractRefund_Code.VBtoSQL
            SqlQuery += "," & CStr(Ticket.PaylaterContractRefund_Type)
            SqlQuery += "," & Ticket.LinkedCancelable.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.TomorrowSaleAllowed.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.DepositRequired.VBtoSQL(MDB.BaseType)
            SqlQuery += "," & Ticket.EndValidityReference_CompanyCode.VBtoSQL
            SqlQuery += "," & Ticket.EndValidityReference_Code.VBtoSQL
            SqlQuery += ")"
        End If

        ' This executes the ParamTicket insert; the Ticket insert already ran above.
        If Success Then Success = MDB.ExecuteQuery(SqlQuery)

        If GCommit Then MDB.EndTransaction(Success)

        If Not Success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "AddNewTicket"
            ' Str reserves a leading sign position for non-negative numbers, so the info text for
            ' MinUnit 1 ends with two spaces before the digit.
            GDI.Error.Info = Ticket.CompanyCode.Value + " " + Ticket.Code.Value + " " & Str(Ticket.MinUnit)
        End If

        AddNewTicket = Success
    End Function

End Class
