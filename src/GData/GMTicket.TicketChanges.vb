' Writes ticket changes to the database. It updates a ticket's Ticket row and its ParamTicket row,
' renumbers SortOrder across a list of tickets, deletes a ticket together with the rows that
' depend on it, and lists the records that still point at a ticket. Each writing method takes a
' GCommit flag: when it is true, the method opens a transaction on GGlobal.MDB and ends it with
' its success flag; when it is false, the work joins a transaction the caller already holds. Every
' step is chained through GExecute, so the first failure skips all later statements and records
' the class, method and ticket key in GGlobal.GDI.Error. GDCBedDay, when present, is a second
' connection used only for the Contract table.
Partial Friend Class GMTicket
    ''' <summary>
    ''' Returns True only when both the Ticket and the ParamTicket UPDATE succeed. A ticket is keyed
    ''' by CompanyCode, Code and MinUnit, and MinUnit appears only in the WHERE clause, so this
    ''' method can never change the key itself.
    ''' </summary>
    Public Function UpdateTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim GSQL As String
        Dim GExecute As Boolean = True

        ' The SQL is built by concatenation. Helpers called with GGlobal.MDB.BaseType format
        ' booleans, dates and amounts for the current database type. VBtoSQLEgal supplies the
        ' comparison as well as the value, since no "=" is written before it.
        GSQL = " UPDATE Ticket SET "
        GSQL += " MaxUnit=" & Ticket.MaxUnit
        GSQL += ",Label=" & Ticket.Label.VBtoSQL
        GSQL += ",UpdateDate=" & Ticket.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        GSQL += ",UsedForStock=" & Ticket.UsedForStock.VBtoSQL(GGlobal.MDB.BaseType)
        GSQL += ",SortOrder=" & Ticket.SortOrder
        GSQL += " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        GSQL += " AND Code" & Ticket.Code.VBtoSQLEgal
        GSQL += " AND MinUnit=" & Ticket.MinUnit

        ' With GCommit false, GExecute stays True and both statements run inside whatever
        ' transaction the caller has open.
        If GCommit Then
            GExecute = GGlobal.MDB.BeginTransaction
        End If
        If GExecute Then
            GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
        End If

        ' ParamTicket is touched only if the Ticket update worked. GSQL is reused, so from here on
        ' it holds the second statement.
        If GExecute Then
            GSQL = "UPDATE ParamTicket SET "
            GSQL += " ValidityDateType=" & Ticket.ValidityDateType
            GSQL += ", ValidityDate=" & Ticket.ValidityDate.DateVBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", EndSeason=" & Ticket.EndSeason.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", Duration=" & Ticket.Duration.VBtoSQL
            GSQL += ", DurationUnit=" & Ticket.DurationUnit
            GSQL += ", WithoutUsage=" & Ticket.WithoutUsage.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", Printable=" & Ticket.Printable.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", OnePrinting=" & Ticket.OnePrinting.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", Duplicate=" & Ticket.Duplicate.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", PriceMode=" & Ticket.PriceMode
            GSQL += ", Tax_CompanyCode=" & Ticket.Tax_CompanyCode.VBtoSQL
            GSQL += ", TaxCode=" & Ticket.TaxCode.VBtoSQL
            GSQL += ", DefaultPrice=" & Ticket.DefaultPrice.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", ProrataPrice=" & Ticket.ProrataPrice.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", Discount=" & Ticket.Discount.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", Valid=" & Ticket.Valid.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", VariableSupport=" & Ticket.VariableSupport.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", Calendar_CompanyCode=" & Ticket.Calendar_CompanyCode.VBtoSQL
            GSQL += ", Calendar_Code=" & Ticket.Calendar_Code.VBtoSQL
            GSQL += ", Calendar_Type=" & Ticket.Calendar_Type.VBtoSQL
            GSQL += ", SaleValidityRule=" & Ticket.SaleValidityRule
            GSQL += ", Support_CompanyCode=" & Ticket.Support_CompanyCode.VBtoSQL
            GSQL += ", Support_Code=" & Ticket.Support_Code.VBtoSQL
            GSQL += ", CRetraining=" & Ticket.CRetraining.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", CRetrainingType=" & Ticket.CRetrainingType
            GSQL += ", CDuplicate=" & Ticket.CDuplicate.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", CSupport_CompanyCode=" & Ticket.CSupport_CompanyCode.VBtoSQL
            GSQL += ", CSupport_Code=" & Ticket.CSupport_Code.VBtoSQL
            GSQL += ", CVariableSupport=" & Ticket.CVariableSupport.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", RefundTicket_CompanyCode=" & Ticket.RefundTicket_CompanyCode.VBtoSQL
            GSQL += ", RefundTicket_Code=" & Ticket.RefundTicket_Code.VBtoSQL
            GSQL += ", RefundTicket_MinUnit=" & Ticket.RefundTicket_MinUnit.VBtoSQL
            GSQL += ", ReloadGroupTicket_CompanyCode=" & Ticket.ReloadGroupTicket_CompanyCode.VBtoSQL
            GSQL += ", ReloadGroupTicket_Code=" & Ticket.ReloadGroupTicket_Code.VBtoSQL
            GSQL += ", PermissionType=" & Ticket.PermissionType
            GSQL += ", PermissionNumberOfUnits=" & Ticket.PermissionNumberOfUnits.VBtoSQL
            GSQL += ", DuplicatePrintingFormat_Code=" & Ticket.DuplicatePrintingFormat_Code.VBtoSQL
            GSQL += ", DuplicatePrintingFormat_CompanyCode=" & Ticket.DuplicatePrintingFormat_CompanyCode.VBtoSQL
            GSQL += ", ExternalRef=" & Ticket.ExternalRef.VBtoSQL
            GSQL += ", DepositAllowed=" & Ticket.DepositAllowed.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", B2CRequired=" & Ticket.B2CRequired.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", PaylaterContractOver_CompanyCode=" & Ticket.PaylaterContractOver_CompanyCode.VBtoSQL
            GSQL += ", PaylaterContractOver_Code=" & Ticket.PaylaterContractOver_Code.VBtoSQL
            GSQL += ", PaylaterContractOver_Type=" & Ticket.PaylaterContractOver_Type
            GSQL += ", PaylaterContractRefund_CompanyCode=" & Ticket.PaylaterContractRefund_CompanyCode.VBtoSQL
            GSQL += ", PaylaterContractRefund_Code=" & Ticket.PaylaterContractRefund_Code.VBtoSQL
            GSQL += ", PaylaterContractRefund_Type=" & Ticket.PaylaterContractRefund_Type
            GSQL += ", LinkedCancelable=" & Ticket.LinkedCancelable.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", TomorrowSaleAllowed=" & Ticket.TomorrowSaleAllowed.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", DepositRequired=" & Ticket.DepositRequired.VBtoSQL(GGlobal.MDB.BaseType)
            GSQL += ", EndValidityReference_CompanyCode=" & Ticket.EndValidityReference_CompanyCode.VBtoSQL
            GSQL += ", EndValidityReference_Code=" & Ticket.EndValidityReference_Code.VBtoSQL

            ' Only the ParamTicket row that belongs to the reserved price group
            ' GGlobal.GDI.ReservedPriceGroup, in the ticket's own company, is updated. Rows of the
            ' same ticket under other price groups keep their values.
            GSQL += " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQL += " AND PriceGroup_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQL += " AND PriceGroup_Code" & GGlobal.GDI.ReservedPriceGroup.VBtoSQLEgal
            GSQL += " AND Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit
        End If

        If GExecute Then
            GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
        End If

        ' EndTransaction receives GExecute, so how the transaction ends depends on whether both
        ' statements succeeded.
        If GCommit Then
            GGlobal.MDB.EndTransaction(GExecute)
        End If
        If Not GExecute Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "UpdateTicket"
            ' Str gives non-negative numbers a leading space, so MinUnit 3 appears as "  3" after
            ' the separating space.
            GGlobal.GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        UpdateTicket = GExecute
    End Function

    ''' <summary>
    ''' The order of the list becomes the sort order, counting from 1. For example, with tickets A,
    ''' B and C of company X: every X ticket is first set to 0, then A gets 1, B gets 2 and C gets
    ''' 3. Every other X ticket, still at 0, then gets 4, so it sorts after the listed ones. Returns
    ''' False without touching anything if the reset fails.
    ''' </summary>
    Public Function UpdateTicketSortOrder(ByVal Tickets As List(Of GTicket), ByVal GCommit As Boolean) As Boolean
        Dim GSQL As String
        ' Starts False so that a failed reset skips the whole block and is returned as failure.
        Dim GExecute As Boolean = False
        ' Numbering starts at 1 because 0 is the mark ResetTicketSortOrder leaves on tickets that
        ' have not been renumbered.
        Dim GCount As Int64 = 1
        Dim GCompanyCode As New GBasic.GBString

        ' The reset is limited to the company of the last ticket in the list.
        If Tickets.Count > 0 Then GCompanyCode.Value = Tickets(Tickets.Count - 1).CompanyCode.Value
        ' The reset receives the same GCommit. When it is true, the reset opens and ends its own
        ' transaction before this method opens the one for the renumbering.
        If ResetTicketSortOrder(GCommit, GCompanyCode) Then
            GExecute = True
            If GCommit Then
                GExecute = GGlobal.MDB.BeginTransaction
            End If
            For Each GTicket As GTicket In Tickets

                GSQL = "UPDATE Ticket SET"
                ' GCount is the ticket's 1-based position in the list.
                GSQL += " SortOrder=" & GCount
                GSQL += " WHERE CompanyCode" & GTicket.CompanyCode.VBtoSQLEgal
                GSQL += " AND Code" & GTicket.Code.VBtoSQLEgal
                GSQL += " AND MinUnit=" & GTicket.MinUnit

                If GExecute Then
                    GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
                End If

                GCount += 1

                ' Keeps the company of the last ticket processed, the one the reset cleared. The
                ' final update uses it.
                GCompanyCode.Value = GTicket.CompanyCode.Value

                ' Exit For stops at the first failing ticket, and the error names that ticket.
                If Not GExecute Then
                    GGlobal.GDI.Error.Class = "GMTicket"
                    GGlobal.GDI.Error.Method = "UpdateTicketSortOrder"
                    GGlobal.GDI.Error.Info = GTicket.CompanyCode.Value & " " & GTicket.Code.Value & GTicket.MinUnit.ToString()
                    Exit For
                End If

            Next

            ' Every ticket of the company that is still at 0 gets the same value, one more than
            ' the list's length. Three listed tickets put the rest at 4.
            If GExecute Then
                GSQL = "UPDATE Ticket SET"
                GSQL += " SortOrder=" & GCount
                GSQL += " WHERE CompanyCode" & GCompanyCode.VBtoSQLEgal
                GSQL += " AND SortOrder=0"

                GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
                If Not GExecute Then
                    GGlobal.GDI.Error.Class = "GMTicket"
                    GGlobal.GDI.Error.Method = "UpdateTicketSortOrder"
                    GGlobal.GDI.Error.Info = GCompanyCode.Value
                End If
            End If
            ' This transaction covers the per-ticket updates and the final update, but not the
            ' earlier reset.
            If GCommit Then

                GGlobal.MDB.EndTransaction(GExecute)
            End If

        End If

        UpdateTicketSortOrder = GExecute
    End Function

    ''' <summary>
    ''' Deletes a ticket's dependent rows first and its Ticket row last. With All False, the
    ''' deletion is refused when any Contract row on GDCBedDay uses the ticket, and several cleanups
    ''' are skipped. With All True, there is no contract check: contract and support references are
    ''' set to NULL, and links, packages, text fields and group memberships are removed.
    ''' </summary>
    Public Function DeleteTicket(ByVal Ticket As GTicket, ByVal All As Boolean, ByVal GCommit As Boolean) As Boolean
        Dim GRs As GBasic.GMDBResultSet = Nothing
        Dim GSQL As String
        Dim GNb As Int32
        Dim GExecute As Boolean = True

        ' The contract check runs only for a partial delete, and only when the contract connection
        ' exists.
        If Not All Then
            If GGlobal.GDI.GDCBedDay IsNot Nothing Then
                GSQL = "SELECT CompanyCode, Code"
                GSQL += " FROM Contract"
                GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit


                GExecute = GGlobal.GDI.GDCBedDay.ExecuteQueryWithResult(GSQL, GRs, GNb)
                If GExecute Then

                    ' GNb is the number of matching contracts. Any match sets GExecute to False,
                    ' so nothing is deleted and no transaction is opened.
                    If GNb > 0 Then
                        'Impossible de supprimer un service utilisé dans un contrat.
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 16, _
                                               GBasic.GDeclaration.EErrorLevel.ELError, _
                                               "GMTicket", "DeleteTicket", "", "", 0, "")
                        GExecute = False
                    End If
                End If

                ' The result set is closed whether or not the query succeeded.
                If GRs IsNot Nothing Then
                    GRs.Close()
                End If

            End If
        End If

        ' Transactions are opened only after the check passes: first on MDB, then on GDCBedDay
        ' when that connection exists and the MDB transaction started.
        If GExecute Then
            If GCommit Then
                GExecute = GGlobal.MDB.BeginTransaction
                ' "And" evaluates both operands, so the Nothing test is evaluated even after a
                ' failure. The GDCBedDay transaction still starts only when both are true.
                If GExecute And GGlobal.GDI.GDCBedDay IsNot Nothing Then
                    GExecute = GGlobal.GDI.GDCBedDay.BeginTransaction

                End If
            End If

        End If

        ' Print format, support and more-info rows for the ticket are removed for every ticket
        ' type.
        If GExecute Then
            GSQL = " DELETE FROM PriceGroupTicketPrintFormat "
            GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit
            GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
        End If

        If GExecute Then
            GSQL = " DELETE FROM PriceGroupTicketSupport "
            GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit
            GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
        End If

        If GExecute Then
            GSQL = " DELETE FROM PriceGroupTicketMoreInfo "
            GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit
            GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
        End If

        ' For a simple ticket, links where it is the master (MTicket) always go. Links where it is
        ' the linked ticket (LTicket) go only when All is set.
        If Ticket.TType = GDeclaration.ETicketType.ETTSimpleTicket Then
            If GExecute Then
                GSQL = " DELETE FROM PriceGroupLinkTicket "
                GSQL += " WHERE MTicket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQL += " AND MTicket_Code" & Ticket.Code.VBtoSQLEgal
                GSQL += " AND MTicket_MinUnit=" & Ticket.MinUnit
                GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
            End If

            If All Then

                If GExecute Then
                    GSQL = " DELETE FROM PriceGroupLinkTicket "
                    GSQL += " WHERE LTicket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                    GSQL += " AND LTicket_Code" & Ticket.Code.VBtoSQLEgal
                    GSQL += " AND LTicket_MinUnit=" & Ticket.MinUnit
                    GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
                End If


                If GExecute Then
                    ' Removes the package entries where this ticket is a component (STicket).
                    ' Package and component are matched on the same CompanyCode.
                    GSQL = " DELETE FROM Package "
                    GSQL += " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                    GSQL += " AND STicket_Code" & Ticket.Code.VBtoSQLEgal
                    GSQL += " AND STicket_MinUnit=" & Ticket.MinUnit
                    GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
                End If

                If GExecute Then
                    GSQL = " DELETE FROM TextField "
                    GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                    GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                    GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit
                    GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
                End If

                ' Supports are kept but detached: their three ticket columns are set to NULL
                ' rather than the rows being deleted.
                If GExecute Then
                    GSQL = " UPDATE Support SET Ticket_CompanyCode=NULL"
                    GSQL += ",Ticket_Code=NULL"
                    GSQL += ",Ticket_MinUnit=NULL"
                    GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                    GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                    GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit
                    GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
                End If

                ' Contracts are detached the same way, on the GDCBedDay connection. This step is
                ' skipped when that connection is absent.
                If GExecute And GGlobal.GDI.GDCBedDay IsNot Nothing Then
                    GSQL = "UPDATE Contract SET"
                    GSQL += " Ticket_CompanyCode=NULL"
                    GSQL += ",Ticket_Code=NULL"
                    GSQL += ",Ticket_MinUnit=NULL"
                    GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                    GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                    GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit
                    GExecute = GGlobal.GDI.GDCBedDay.ExecuteQuery(GSQL)
                End If
            End If
        End If

        ' A package ticket removes its own content rows, where it is the PTicket.
        If Ticket.TType = GDeclaration.ETicketType.ETTPackage Then
            If GExecute Then
                GSQL = " DELETE FROM Package "
                GSQL += " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQL += " AND PTicket_Code" & Ticket.Code.VBtoSQLEgal
                GSQL += " AND PTicket_MinUnit=" & Ticket.MinUnit
                GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
            End If
        End If

        ' Unlike UpdateTicket, this deletes the ticket's ParamTicket rows for every price group,
        ' not only the reserved one.
        If GExecute Then
            GSQL = " DELETE FROM ParamTicket "
            GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit

            GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
        End If

        ' Group memberships are removed only on a full delete.
        If All Then
            If GExecute Then
                GSQL = " DELETE FROM GroupTicket "
                GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit

                GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
            End If
        End If

        If GExecute Then
            GSQL = " DELETE FROM Price "
            GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit

            GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
        End If

        If GExecute Then
            ' Removes the localized labels stored for this ticket, identified by its three key
            ' parts and the ETicket object type.
            GExecute = MLocalizedLabel.DeleteAll(Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, GDeclaration.ELocalizationObjectType.ETicket, False)
        End If

        ' The Ticket row is deleted last, after every row above that refers to it.
        If GExecute Then
            GSQL = " DELETE FROM Ticket "
            GSQL += " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQL += " AND Code" & Ticket.Code.VBtoSQLEgal
            GSQL += " AND MinUnit=" & Ticket.MinUnit
            GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
        End If

        ' Both connections end with the same flag, MDB first, then GDCBedDay when it exists.
        If GCommit Then
            GGlobal.MDB.EndTransaction(GExecute)
            If GGlobal.GDI.GDCBedDay IsNot Nothing Then
                GGlobal.GDI.GDCBedDay.EndTransaction(GExecute)
            End If
        End If

        If Not GExecute Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "DeleteTicket"
            GGlobal.GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        DeleteTicket = GExecute
    End Function

    ''' <summary>
    ''' Sets SortOrder to 0 on every Ticket row, or on those of CompanyCode when given.
    ''' UpdateTicketSortOrder relies on 0 marking tickets not yet renumbered.
    ''' </summary>
    Public Function ResetTicketSortOrder(ByVal GCommit As Boolean, Optional ByVal CompanyCode As GBasic.GBString = Nothing) As Boolean
        Dim GSQL As String
        Dim GExecute As Boolean = True

        '-- RESET
        GSQL = "UPDATE Ticket SET"
        GSQL += " SortOrder=0"
        ' Without CompanyCode there is no WHERE clause, so every Ticket row in every company is
        ' set to 0.
        If CompanyCode IsNot Nothing Then GSQL += " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        '-- RESET


        If GCommit Then
            ' With GCommit true, this single UPDATE runs in its own transaction, ended right after
            ' it.
            GExecute = GGlobal.MDB.BeginTransaction
        End If

        If GExecute Then
            GExecute = GGlobal.MDB.ExecuteQuery(GSQL)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(GExecute)
        End If

        If Not GExecute Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "ResetTicketSortOrder"
            ' Info is left empty because the reset is not tied to one ticket.
            GGlobal.GDI.Error.Info = ""
        End If

        ResetTicketSortOrder = GExecute
    End Function


    ''' <summary>
    ''' Adds one readable line to Codes for each record that refers to the ticket, and returns True
    ''' when every query succeeded, whether or not any reference was found. Callers judge whether
    ''' links exist from what was added to Codes. Simple tickets are checked against links,
    ''' packages, printing formats, supports and contracts. Every ticket type is checked against
    ''' group memberships.
    ''' </summary>
    Public Function ControlLink(ByVal Ticket As GTicket, ByRef Codes As Collection) As Boolean
        Dim GRs As GBasic.GMDBResultSet = Nothing
        Dim GSQL As String
        Dim GNb As Int32
        Dim GS As String

        Dim GExecute As Boolean = True

        Dim GMTicketMessage As String

        Dim GPackageMessage As String

        Dim GGroupTicketMessage As String

        Dim GPrintingFormatMessage As String
        Dim GSupportMessage As String
        Dim GContractMessage As String
        Dim GIndex As Short

        ' The message texts used as line prefixes are fetched once, by number within MyDomain,
        ' before any query runs.
        GMTicketMessage = GGlobal.MMessage.FindMessage(MyDomain, 9)
        GGroupTicketMessage = GGlobal.MMessage.FindMessage(MyDomain, 10)
        GPackageMessage = GGlobal.MMessage.FindMessage(MyDomain, 11)
        GPrintingFormatMessage = GGlobal.MMessage.FindMessage(MyDomain, 13)
        GSupportMessage = GGlobal.MMessage.FindMessage(MyDomain, 14)
        GContractMessage = GGlobal.MMessage.FindMessage(MyDomain, 15)


        If Ticket.TType = GDeclaration.ETicketType.ETTSimpleTicket Then
            If GExecute Then
                ' Searches for links where this ticket is the linked one (LTicket) and reports the
                ' master tickets that use it.
                GSQL = " SELECT MTicket_CompanyCode,MTicket_Code,MTicket_MinUnit"
                GSQL += " FROM PriceGroupLinkTicket "
                GSQL += " WHERE LTicket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQL += " AND LTicket_Code" & Ticket.Code.VBtoSQLEgal
                GSQL += " AND LTicket_MinUnit=" & Ticket.MinUnit

                GExecute = GGlobal.MDB.ExecuteQueryWithResult(GSQL, GRs, GNb)
            End If

            ' GNb holds the row count of the last query, so the loop runs once per row and not at
            ' all for 0. MoveNext advances through the rows.
            For GIndex = 0 To GNb - 1
                ' Builds the line as prefix, company, " - ", then code and MinUnit joined
                ' directly. Company X, code T1 and MinUnit 2 give "prefix X - T12".
                GS = GMTicketMessage & " " & Trim(GRs.rdoColumns("MTicket_CompanyCode").Value) & " - " _
                     & Trim(GRs.rdoColumns("MTicket_Code").Value) _
                     & Trim(GRs.rdoColumns("MTicket_MinUnit").Value)

                Codes.Add(GS)
                GRs.MoveNext()
            Next
            If GExecute And GRs IsNot Nothing Then
                GRs.Close()
            End If


            If GExecute Then
                GSQL = " SELECT CompanyCode,PTicket_Code"
                GSQL += " FROM Package "
                GSQL += " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQL += " AND STicket_Code" & Ticket.Code.VBtoSQLEgal
                GSQL += " AND STicket_MinUnit=" & Ticket.MinUnit

                ' Reports the packages that contain this ticket as a component, by package company
                ' and code.
                GExecute = GGlobal.MDB.ExecuteQueryWithResult(GSQL, GRs, GNb)
            End If

            For GIndex = 0 To GNb - 1
                GS = GPackageMessage & " " & Trim(GRs.rdoColumns("CompanyCode").Value) & " - " _
                     & Trim(GRs.rdoColumns("PTicket_Code").Value)

                Codes.Add(GS)
                GRs.MoveNext()
            Next
            If GExecute And GRs IsNot Nothing Then
                GRs.Close()
            End If

            If GExecute Then
                ' DISTINCT lists each printing format once, even when several of its text fields
                ' use the ticket.
                GSQL = " SELECT DISTINCT CompanyCode,PrintingFormat_Code FROM TextField "
                GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit

                GExecute = GGlobal.MDB.ExecuteQueryWithResult(GSQL, GRs, GNb)
            End If

            For GIndex = 0 To GNb - 1
                GS = GPrintingFormatMessage & " " & Trim(GRs.rdoColumns("CompanyCode").Value) & " - " _
                     & Trim(GRs.rdoColumns("PrintingFormat_Code").Value)

                Codes.Add(GS)
                GRs.MoveNext()
            Next
            If GExecute And GRs IsNot Nothing Then
                GRs.Close()
            End If

            If GExecute Then
                ' Supports are matched on their own CompanyCode equal to the ticket's company,
                ' together with the ticket code and MinUnit.
                GSQL = " SELECT DISTINCT CompanyCode,Code FROM Support "
                GSQL += " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit

                GExecute = GGlobal.MDB.ExecuteQueryWithResult(GSQL, GRs, GNb)
            End If

            For GIndex = 0 To GNb - 1
                GS = GSupportMessage & " " & Trim(GRs.rdoColumns("CompanyCode").Value) & " - " _
                     & Trim(GRs.rdoColumns("Code").Value)

                Codes.Add(GS)
                GRs.MoveNext()
            Next
            If GExecute And GRs IsNot Nothing Then
                GRs.Close()
            End If

            ' Contracts are checked only when the contract connection exists. Both the contract's
            ' company and its ticket company must equal the ticket's company.
            If GExecute And GGlobal.GDI.GDCBedDay IsNot Nothing Then
                GSQL = "SELECT CompanyCode, Code"
                GSQL += " FROM Contract"
                GSQL += " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQL += " AND Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
                GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit

                GExecute = GGlobal.GDI.GDCBedDay.ExecuteQueryWithResult(GSQL, GRs, GNb)


                ' Counting 1 To GNb also runs GNb times, once per contract row.
                For GIndex = 1 To GNb
                    GS = GContractMessage & " " & Trim(GRs.rdoColumns("CompanyCode").Value) & " - " _
                         & Trim(GRs.rdoColumns("Code").Value)

                    Codes.Add(GS)
                    GRs.MoveNext()
                Next
                If GExecute And GRs IsNot Nothing Then
                    GRs.Close()
                End If
            End If

        End If


        If GExecute Then
            ' Joins GroupTicket to GroupType so that each group membership line can show the group
            ' type's label as GTLabel.
            GSQL = " SELECT CompanyCode,Group_Code,GroupType.Label as GTLabel"
            GSQL += " FROM GroupTicket,GroupType "
            GSQL += " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            GSQL += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            GSQL += " AND Ticket_MinUnit=" & Ticket.MinUnit
            GSQL += " AND Group_Type=GroupType.Code "


            GExecute = GGlobal.MDB.ExecuteQueryWithResult(GSQL, GRs, GNb)
        End If


        ' This loop runs for every ticket type, using the count from the group query.
        For GIndex = 0 To GNb - 1
            GS = GGroupTicketMessage & " " & Trim(GRs.rdoColumns("CompanyCode").Value) & " - " _
                 & Trim(GRs.rdoColumns("Group_Code").Value) & " - " & Trim(GRs.rdoColumns("GTLabel").Value)

            Codes.Add(GS)
            GRs.MoveNext()
        Next
        If GExecute And GRs IsNot Nothing Then
            GRs.Close()
        End If

        ' Only a failed query sets the error. Finding references is not a failure.
        If Not GExecute Then
            GGlobal.GDI.Error.Class = "GMTicket"
            GGlobal.GDI.Error.Method = "ControlLink"
            GGlobal.GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If

        ' Codes is passed ByRef and is only appended to, so entries the caller already had remain.
        ControlLink = GExecute
    End Function

End Class
