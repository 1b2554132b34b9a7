' Maintains two tables through SQL strings run on MDB: the price-group link-ticket table, which
' ties a main ticket to a linked ticket within a price group, and the per-ticket more-info table.
' Each update, delete and copy takes a GCommit flag. When it is True, the method opens and ends
' its own transaction around its statements; otherwise the work runs inside whatever transaction
' the caller holds. Reading works like a cursor over the shared LinkTicketResult field:
' FindFirstLinkTicket stores the price group in the PriceGroupCode fields and opens the set,
' FindNextLinkTicket advances it, and InitLinkTicket turns the current row into a GTicket filled
' with its price-group settings. FindNextLinkTicket therefore depends on a prior
' FindFirstLinkTicket that returned True. Failures leave the class, method and key values in
' GDI.Error and return False instead of raising.
Imports GBasic

Partial Friend Class GMTicket
    '**********************************************************

    ' Mise a jour d'un billet liable d'un groupe tarif

    '**********************************************************
    Public Function UpdateLinkTicket(ByVal ParamTicket As GParamTicket, ByVal LTicket As GTicket, ByVal LinkTicketType As ELinkTicketType, ByVal OnePrinting As GBBoolean, ByVal FreeLink As GBBoolean, _
                               ByVal QuantityDeducted As GBBoolean, ByVal Quantity As Short, ByVal MoreInfoLink As GBBoolean, ByVal SupportUsed As GBBoolean, ByVal GCommit As Boolean) As Boolean
        ' Rewrites the link attributes of one PriceGroupLinkTicket row. The row is located by nine
        ' key columns: the company, price group and main ticket from ParamTicket, plus the
        ' company, code and MinUnit of LTicket.
        Dim UpdateStatement As String
        Dim Success As Boolean
        Success = True

        ' CStr on the enum writes its numeric value, so the column stores the number rather than
        ' the member name.
        UpdateStatement = " UPDATE PriceGroupLinkTicket SET LinkTicketType=" & CStr(LinkTicketType)
        ' Boolean flags are rendered by VBtoSQL with MDB.BaseType, so each literal follows the
        ' connected database type rather than one fixed spelling.
        UpdateStatement = UpdateStatement & ", OnePrinting=" & OnePrinting.VBtoSQL(MDB.BaseType)
        UpdateStatement = UpdateStatement & ", FreeLink=" & FreeLink.VBtoSQL(MDB.BaseType)
        UpdateStatement = UpdateStatement & ", QuantityDeducted=" & QuantityDeducted.VBtoSQL(MDB.BaseType)
        UpdateStatement = UpdateStatement & ", Quantity=" & CStr(Quantity)
        UpdateStatement = UpdateStatement & ", MoreInfoLink=" & MoreInfoLink.VBtoSQL(MDB.BaseType)

        ' VBtoSQLEgal supplies both the comparison and the literal, which is why no "=" follows
        ' the column name here. The numeric MinUnit tests instead write an explicit "=" before
        ' CStr.
        UpdateStatement = UpdateStatement & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
        UpdateStatement = UpdateStatement & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        UpdateStatement = UpdateStatement & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
        UpdateStatement = UpdateStatement & " AND MTicket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        UpdateStatement = UpdateStatement & " AND MTicket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
        UpdateStatement = UpdateStatement & " AND MTicket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
        UpdateStatement = UpdateStatement & " AND LTicket_CompanyCode" & LTicket.CompanyCode.VBtoSQLEgal
        UpdateStatement = UpdateStatement & " AND LTicket_Code" & LTicket.Code.VBtoSQLEgal
        UpdateStatement = UpdateStatement & " AND LTicket_MinUnit=" & CStr(LTicket.MinUnit)
        ' With GCommit the method owns the transaction. If BeginTransaction fails, the update is
        ' skipped and Success stays False, so the failure is reported below.
        If GCommit Then Success = MDB.BeginTransaction
        If Success Then Success = MDB.ExecuteQuery(UpdateStatement)
        ' The extra parentheses pass Success by value, so EndTransaction cannot alter the result
        ' returned. It receives True after a successful update and False otherwise.
        If GCommit Then MDB.EndTransaction((Success))
        If Not Success Then
            ' No exception is raised: the caller sees False and can read the context left in
            ' GDI.Error.
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UpdateLinkTicket"
            ' Str puts a leading space before non-negative numbers, so the info text can show two
            ' spaces before each MinUnit.
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & _
                Str(ParamTicket.Ticket_MinUnit) & " " & LTicket.Code.Value & " " & Str(LTicket.MinUnit)
        End If
        UpdateLinkTicket = Success

    End Function

    '**********************************************************

    ' Suppression d'un billet liable d'un groupe tarif

    '**********************************************************
    Public Function UnLinkTicket(ByVal ParamTicket As GParamTicket, ByVal ticketKey As GBasic.GTicketCodeUsage, ByVal GCommit As Boolean) As Boolean
        ' Deletes one link row. The main ticket and price group come from ParamTicket, while the
        ' linked ticket is given by a GTicketCodeUsage whose Usage fills the LTicket_MinUnit test.
        Dim DeleteStatement As String
        Dim Success As Boolean
        Success = True

        DeleteStatement = " DELETE FROM PriceGroupLinkTicket "
        DeleteStatement = DeleteStatement & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
        DeleteStatement = DeleteStatement & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        DeleteStatement = DeleteStatement & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
        DeleteStatement = DeleteStatement & " AND MTicket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        DeleteStatement = DeleteStatement & " AND MTicket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
        DeleteStatement = DeleteStatement & " AND MTicket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
        ' The GBString.VBtoSQLEgal form called on the type is used because the key holds plain
        ' strings rather than GBString members.
        DeleteStatement = DeleteStatement & " AND LTicket_CompanyCode" & GBString.VBtoSQLEgal(ticketKey.CompanyCode)
        DeleteStatement = DeleteStatement & " AND LTicket_Code" & GBString.VBtoSQLEgal(ticketKey.Code)
        DeleteStatement = DeleteStatement & " AND LTicket_MinUnit=" & CStr(ticketKey.Usage)
        ' Same transaction contract as UpdateLinkTicket: True wraps the delete in its own
        ' transaction, False leaves it to the caller.
        If GCommit Then Success = MDB.BeginTransaction
        If Success Then Success = MDB.ExecuteQuery(DeleteStatement)
        If GCommit Then MDB.EndTransaction((Success))
        If Not Success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UnLinkTicket"
            ' Here the linked ticket's code and usage come from the key, so the info text names
            ' the link that could not be removed.
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & _
                Str(ParamTicket.Ticket_MinUnit) & " " & ticketKey.Code & " " & ticketKey.Usage.ToString
        End If
        UnLinkTicket = Success

    End Function

    '*********************************************************************

    ' Recherche du prochain billet liable d'un groupe de tarif

    '*********************************************************************
    Public Function FindNextLinkTicket(ByVal MATicket As GTicket, ByRef LTicket As GTicket, ByRef LinkTicketType As ELinkTicketType, _
                                       ByRef OnePrinting As GBBoolean, ByRef FreeLink As GBBoolean, ByRef QuantityDeducted As GBBoolean, _
                                       ByRef Quantity As Short, ByRef MoreInfoLink As GBBoolean, ByRef SupportUsed As GBBoolean) As Boolean
        ' Relies on LinkTicketResult and on the PriceGroupCompanyCode and PriceGroupCode fields
        ' that FindFirstLinkTicket set.
        Dim Found As Boolean
        Found = True

        ' MoveNext comes before the EOF test because FindFirstLinkTicket already consumed the
        ' first row. With three rows, two calls return rows two and three, and the third call
        ' reaches EOF.
        LinkTicketResult.MoveNext()
        If LinkTicketResult.EOF Then
            ' Closing on EOF releases the cursor once the list is exhausted, and the False result
            ' ends the caller's loop.
            LinkTicketResult.Close()
            Found = False
        End If

        ' The price group stored by FindFirstLinkTicket is what InitLinkTicket uses to find the
        ' linked ticket's settings. If no settings exist, this returns False even though a row was
        ' read, and the set is not closed here.
        If Found Then Found = InitLinkTicket(PriceGroupCompanyCode, PriceGroupCode, LTicket, LinkTicketType, _
                                             OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)

        FindNextLinkTicket = Found

    End Function
    '*********************************************************************

    ' Recherche du billet liable d'un groupe de tarif
    ' à partir d'un billet de base

    '*********************************************************************
    Public Function FindLinkTicket(ByVal PriceGroupKey As GBasic.GCodeAndCompany, ByVal MainKey As GBasic.GTicketCodeUsage, _
                                   ByVal LinkKey As GBasic.GTicketCodeUsage, ByRef LinkTicketType As ELinkTicketType, _
                                   ByRef OnePrinting As GBBoolean, ByRef FreeLink As GBBoolean, ByRef QuantityDeducted As GBBoolean, _
                                   ByRef Quantity As Short, ByRef MoreInfoLink As GBBoolean, ByRef SupportUsed As GBBoolean) As Boolean
        ' Looks up one specific link from the price group, main ticket and linked ticket keys, and
        ' returns its attributes through the ByRef arguments.
        Dim SelectStatement As String
        Dim RowsNumber As Integer
        Dim Found As Boolean
        ' The linked ticket is filled into this local GTicket, so only the link attributes reach
        ' the caller.
        Dim Ticket As New GTicket
        Found = True

        ' The T columns describe the linked ticket and the LT columns describe the link.
        ' InitLinkTicket reads both sets by exactly these names.
        SelectStatement = " SELECT T.CompanyCode,T.Code,T.MinUnit,T.MaxUnit,T.Type,T.Label,"
        SelectStatement = SelectStatement & "T.InsertDate,T.UpdateDate,T.ProductType_Code,T.CustomerType_Code,T.Unit_Code," & _
                                "T.ProductType_CompanyCode,T.CustomerType_CompanyCode,T.Unit_CompanyCode,T.SortOrder,"
        ' The link's flag is aliased LTOnePrinting, the name InitLinkTicket reads, which keeps it
        ' apart from the ticket's own printing setting.
        SelectStatement = SelectStatement & "LT.LinkTicketType,LT.OnePrinting as LTOnePrinting,LT.FreeLink,"
        SelectStatement = SelectStatement & "LT.QuantityDeducted,LT.Quantity, LT.MoreInfoLink "
        SelectStatement = SelectStatement & " FROM Ticket T,PriceGroupLinkTicket LT "
        SelectStatement = SelectStatement & " WHERE LT.PriceGroup_CompanyCode" & GBasic.GBString.VBtoSQLEgal(PriceGroupKey.CompanyCode)
        SelectStatement = SelectStatement & " AND LT.PriceGroup_Code" & GBasic.GBString.VBtoSQLEgal(PriceGroupKey.Code)
        SelectStatement = SelectStatement & " AND LT.MTicket_CompanyCode" & GBasic.GBString.VBtoSQLEgal(MainKey.CompanyCode)
        SelectStatement = SelectStatement & " AND LT.MTicket_Code" & GBasic.GBString.VBtoSQLEgal(MainKey.Code)
        SelectStatement = SelectStatement & " AND LT.MTicket_MinUnit=" & CStr(MainKey.Usage)

        SelectStatement = SelectStatement & " AND LT.LTicket_CompanyCode" & GBasic.GBString.VBtoSQLEgal(LinkKey.CompanyCode)
        SelectStatement = SelectStatement & " AND LT.LTicket_Code" & GBasic.GBString.VBtoSQLEgal(LinkKey.Code)
        SelectStatement = SelectStatement & " AND LT.LTicket_MinUnit=" & CStr(LinkKey.Usage)
        ' These three equalities join each link row to the Ticket row of its linked ticket.
        SelectStatement = SelectStatement & " AND LT.LTicket_CompanyCode=T.CompanyCode "
        SelectStatement = SelectStatement & " AND LT.LTicket_Code=T.Code "
        SelectStatement = SelectStatement & " AND LT.LTicket_MinUnit=T.MinUnit "


        ' The query works on the shared LinkTicketResult field, the same one FindFirstLinkTicket
        ' and FindNextLinkTicket step through. Calling this during such a loop changes what
        ' FindNextLinkTicket reads.
        Found = MDB.ExecuteQueryWithResult(SelectStatement, LinkTicketResult, RowsNumber)
        If Found Then
            ' With no matching row the set is closed at once and False is returned. A failed query
            ' also returns False without touching the set.
            If RowsNumber = 0 Then
                LinkTicketResult.Close()
                Found = False
            Else
                ' The key's plain strings are wrapped in new GBString objects because
                ' InitLinkTicket takes GBString parameters.
                Found = InitLinkTicket(New GBString(PriceGroupKey.CompanyCode), New GBString(PriceGroupKey.Code), Ticket, LinkTicketType, _
                          OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
            End If
        End If

        FindLinkTicket = Found

    End Function
    '*********************************************************************

    ' Recherche du premier billet liable d'un groupe de tarif

    '*********************************************************************
    Public Function FindFirstLinkTicket(ByVal PGCompanyCode As GBString, ByVal PGCode As GBString, ByVal MATicket As GTicket, _
                                        ByRef LTicket As GTicket, ByRef LinkTicketType As ELinkTicketType, _
                                        ByRef OnePrinting As GBBoolean, ByRef FreeLink As GBBoolean, ByRef QuantityDeducted As GBBoolean, _
                                        ByRef Quantity As Short, ByRef MoreInfoLink As GBBoolean, ByRef SupportUsed As GBBoolean) As Boolean
        Dim SelectStatement As String
        Dim RowsNumber As Integer
        Dim Found As Boolean
        Found = True

        ' Copied into the class fields so FindNextLinkTicket can pass the same price group to
        ' InitLinkTicket for each following row.
        PriceGroupCode.Value = PGCode.Value
        PriceGroupCompanyCode.Value = PGCompanyCode.Value

        SelectStatement = " SELECT T.CompanyCode,T.Code,T.MinUnit,T.MaxUnit,T.Type,T.Label,"
        SelectStatement = SelectStatement & "T.InsertDate,T.UpdateDate,T.ProductType_Code,T.CustomerType_Code,T.Unit_Code," & _
                                            "T.ProductType_CompanyCode,T.CustomerType_CompanyCode,T.Unit_CompanyCode,T.SortOrder,"
        SelectStatement = SelectStatement & "LT.LinkTicketType,LT.OnePrinting as LTOnePrinting,LT.FreeLink,"
        SelectStatement = SelectStatement & "LT.QuantityDeducted,LT.Quantity, LT.MoreInfoLink "
        SelectStatement = SelectStatement & " FROM Ticket T,PriceGroupLinkTicket LT "
        ' The main ticket is fixed by MATicket's company, code and MinUnit, so the result lists
        ' every ticket linked to it in this group.
        SelectStatement = SelectStatement & " WHERE LT.PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal
        SelectStatement = SelectStatement & " AND LT.PriceGroup_Code" & PGCode.VBtoSQLEgal
        SelectStatement = SelectStatement & " AND LT.MTicket_CompanyCode" & MATicket.CompanyCode.VBtoSQLEgal
        SelectStatement = SelectStatement & " AND LT.MTicket_Code" & MATicket.Code.VBtoSQLEgal
        SelectStatement = SelectStatement & " AND LT.MTicket_MinUnit=" & CStr(MATicket.MinUnit)

        SelectStatement = SelectStatement & " AND LT.LTicket_CompanyCode=T.CompanyCode "
        SelectStatement = SelectStatement & " AND LT.LTicket_Code=T.Code "
        ' Ordering by the linked ticket's code fixes the order in which FindFirstLinkTicket and
        ' FindNextLinkTicket return the links.
        SelectStatement = SelectStatement & " AND LT.LTicket_MinUnit=T.MinUnit ORDER BY T.Code"


        ' On success LinkTicketResult stays open on the row InitLinkTicket reads next, and
        ' FindNextLinkTicket continues from there.
        Found = MDB.ExecuteQueryWithResult(SelectStatement, LinkTicketResult, RowsNumber)
        If Found Then
            If RowsNumber = 0 Then
                LinkTicketResult.Close()
                Found = False
            Else
                ' The first row is converted at once, so a True result already fills LTicket and
                ' the link attributes.
                Found = InitLinkTicket(PGCompanyCode, PGCode, LTicket, LinkTicketType, _
                          OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
            End If
        End If

        FindFirstLinkTicket = Found

    End Function
    '*********************************************************************

    ' On vérifie que le billet est paramétré pour le groupe tarif et que
    ' le billet à au moins un paramétrage.
    ' Si aucun paramétrage et qu'un groupe réservé existe on vérifie encore
    ' avec ce groupe.
    '*********************************************************************
    Private Function InitLinkTicket(ByVal PGCompanyCode As GBString, ByVal PGCode As GBString, ByRef Ticket As GTicket, ByRef LinkTicketType As ELinkTicketType, _
                                    ByRef OnePrinting As GBBoolean, ByRef FreeLink As GBBoolean, ByRef QuantityDeducted As GBBoolean, _
                                    ByRef Quantity As Short, ByRef MoreInfoLink As GBBoolean, ByRef SupportUsed As GBBoolean) As Boolean
        ' Receives its settings from MTicket.FindParamTicket below. The row itself is read at the
        ' current position of LinkTicketResult without moving it, so callers must position the
        ' cursor first.
        Dim ParamTicket As New GParamTicket

        ' Text and date columns go through SQLToVB into the ticket's existing members, while
        ' numeric columns are assigned directly.
        Ticket.CompanyCode.SQLToVB(LinkTicketResult.rdoColumns("CompanyCode").Value)
        Ticket.Code.SQLToVB(LinkTicketResult.rdoColumns("Code").Value)
        Ticket.MinUnit = LinkTicketResult.rdoColumns("MinUnit").Value
        Ticket.MaxUnit = LinkTicketResult.rdoColumns("MaxUnit").Value
        Ticket.TType = LinkTicketResult.rdoColumns("Type").Value
        Ticket.Label.SQLToVB(LinkTicketResult.rdoColumns("Label").Value)
        Ticket.InsertDate.SQLToVB(LinkTicketResult.rdoColumns("InsertDate").Value)
        Ticket.UpdateDate.SQLToVB(LinkTicketResult.rdoColumns("UpdateDate").Value)
        Ticket.ProductType_Code.SQLToVB(LinkTicketResult.rdoColumns("ProductType_Code").Value)
        Ticket.CustomerType_Code.SQLToVB(LinkTicketResult.rdoColumns("CustomerType_Code").Value)
        Ticket.Unit_Code.SQLToVB(LinkTicketResult.rdoColumns("Unit_Code").Value)
        Ticket.ProductType_CompanyCode.SQLToVB(LinkTicketResult.rdoColumns("ProductType_CompanyCode").Value)
        Ticket.CustomerType_CompanyCode.SQLToVB(LinkTicketResult.rdoColumns("CustomerType_CompanyCode").Value)
        Ticket.Unit_CompanyCode.SQLToVB(LinkTicketResult.rdoColumns("Unit_CompanyCode").Value)
        Ticket.SortOrder = LinkTicketResult.rdoColumns("SortOrder").Value

        ' These link attributes come from the PriceGroupLinkTicket side of the join. LTOnePrinting
        ' is the aliased column.
        LinkTicketType = LinkTicketResult.rdoColumns("LinkTicketType").Value
        OnePrinting.SQLToVB(LinkTicketResult.rdoColumns("LTOnePrinting").Value, MDB.BaseType)
        FreeLink.SQLToVB(LinkTicketResult.rdoColumns("FreeLink").Value, MDB.BaseType)
        QuantityDeducted.SQLToVB(LinkTicketResult.rdoColumns("QuantityDeducted").Value, MDB.BaseType)
        Quantity = LinkTicketResult.rdoColumns("Quantity").Value
        MoreInfoLink.SQLToVB(LinkTicketResult.rdoColumns("MoreInfoLink").Value, MDB.BaseType)

        ' The ticket is first tagged with the requested price group; it is replaced by the
        ' reserved group only when the fallback below is taken.
        Ticket.PriceGroupCode = PGCode.Value
        ' Existe t-il un paramétrage pour le groupe ?
        If Not MTicket.FindParamTicket(PGCompanyCode, PGCode, Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, ParamTicket) Then
            ' No settings exist for the requested group, so the reserved price group is tried
            ' next, looked up under the ticket's own company code. Example: group G1 has no entry
            ' for ticket T, so T's entry in the reserved group is used and PriceGroupCode holds
            ' the reserved code. If neither group has an entry, False is returned and the settings
            ' below are not copied.
            Ticket.PriceGroupCode = GDI.ReservedPriceGroup.Value
            ' Si Pas de paramétrage et que le groupe géré retourné est le groupe reservé
            ' vérifier si le billet a été paramétré
            If Not MTicket.FindParamTicket(Ticket.CompanyCode, GDI.ReservedPriceGroup, Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, ParamTicket) Then
                ' On ne trouvera jamais un paramétrage
                Return False
            End If
        End If
        ' Copies the price-group settings found into the ticket, so callers receive the validity,
        ' price, tax, calendar, support, permission and payment settings along with the linked
        ' ticket. Members with .Value are written into the ticket's existing objects; the others
        ' are assigned directly.
        Ticket.ValidityDateType = ParamTicket.ValidityDateType
        Ticket.Duration.Value = ParamTicket.Duration.Value
        Ticket.DurationUnit = ParamTicket.DurationUnit
        Ticket.WithoutUsage.Value = ParamTicket.WithoutUsage.Value
        Ticket.Printable.Value = ParamTicket.Printable.Value
        Ticket.ValidityDate.Value = ParamTicket.ValidityDate.Value
        Ticket.EndSeason.Value = ParamTicket.EndSeason.Value
        Ticket.OnePrinting.Value = ParamTicket.OnePrinting.Value
        Ticket.Duplicate.Value = ParamTicket.Duplicate.Value
        Ticket.PriceMode = ParamTicket.PriceMode
        Ticket.Tax_CompanyCode.Value = ParamTicket.Tax_CompanyCode.Value
        Ticket.TaxCode.Value = ParamTicket.TaxCode.Value
        Ticket.DefaultPrice.Value = ParamTicket.DefaultPrice.Value
        Ticket.ProrataPrice.Value = ParamTicket.ProrataPrice.Value
        Ticket.Discount.Value = ParamTicket.Discount.Value
        Ticket.Valid.Value = ParamTicket.Valid.Value
        Ticket.Calendar_CompanyCode.Value = ParamTicket.Calendar_CompanyCode.Value
        Ticket.Calendar_Code.Value = ParamTicket.Calendar_Code.Value
        Ticket.Calendar_Type.Value = ParamTicket.Calendar_Type.Value
        Ticket.Support_CompanyCode.Value = ParamTicket.Support_CompanyCode.Value
        Ticket.Support_Code.Value = ParamTicket.Support_Code.Value
        Ticket.VariableSupport.Value = ParamTicket.VariableSupport.Value
        Ticket.CRetraining.Value = ParamTicket.CRetraining.Value
        Ticket.CDuplicate.Value = ParamTicket.CDuplicate.Value
        Ticket.CSupport_CompanyCode.Value = ParamTicket.CSupport_CompanyCode.Value
        Ticket.CSupport_Code.Value = ParamTicket.CSupport_Code.Value
        Ticket.CVariableSupport.Value = ParamTicket.CVariableSupport.Value
        ' The reload group, permission and duplicate-format members are assigned whole, without
        ' .Value.
        Ticket.ReloadGroupTicket_CompanyCode = ParamTicket.ReloadGroupTicket_CompanyCode
        Ticket.ReloadGroupTicket_Code = ParamTicket.ReloadGroupTicket_Code
        Ticket.PermissionType = ParamTicket.PermissionType
        Ticket.PermissionNumberOfUnits = ParamTicket.PermissionNumberOfUnits
        Ticket.DuplicatePrintingFormat_Code = ParamTicket.DuplicatePrintingFormat_Code
        Ticket.DuplicatePrintingFormat_CompanyCode = ParamTicket.DuplicatePrintingFormat_CompanyCode
        Ticket.DepositAllowed.Value = ParamTicket.DepositAllowed.Value
        Ticket.B2CRequired.Value = ParamTicket.B2CRequired.Value
        Ticket.PaylaterContractOver_CompanyCode.Value = ParamTicket.PaylaterContractOver_CompanyCode.Value
        Ticket.PaylaterContractOver_Code.Value = ParamTicket.PaylaterContractOver_Code.Value
        Ticket.PaylaterContractOver_Type = ParamTicket.PaylaterContractOver_Type
        Ticket.PaylaterContractRefund_CompanyCode.Value = ParamTicket.PaylaterContractRefund_CompanyCode.Value
        Ticket.PaylaterContractRefund_Code.Value = ParamTicket.PaylaterContractRefund_Code.Value
        Ticket.PaylaterContractRefund_Type = ParamTicket.PaylaterContractRefund_Type
        Ticket.LinkedCancelable.Value = ParamTicket.LinkedCancelable.Value
        Ticket.TomorrowSaleAllowed.Value = ParamTicket.TomorrowSaleAllowed.Value
        Ticket.DepositRequired.Value = ParamTicket.DepositRequired.Value
        Ticket.EndValidityReference_CompanyCode.Value = ParamTicket.EndValidityReference_CompanyCode.Value
        Ticket.EndValidityReference_Code.Value = ParamTicket.EndValidityReference_Code.Value
        Ticket.ExternalRef.Value = ParamTicket.ExternalRef.Value

        ' True means the row was read and settings were found in either the requested or the
        ' reserved group.
        Return True
    End Function
    '*********************************************************************

    ' Suppression de toutes les informations supplémentaires de tous les
    ' paramétrages d'un billet 

    '*********************************************************************
    Friend Function DeleteAllMIForTicket(ByVal Ticket As GTicket, ByVal Gcommit As Boolean) As Boolean
        ' Removes the ticket's more-info rows in every price group and company, because only the
        ' three ticket columns are filtered. DeleteAllMoreInfos, by contrast, limits the delete to
        ' one price-group setting.
        Dim DeleteStatement As String
        Dim Success As Boolean
        Success = True


        ' The delete is built and run only once the transaction has opened, so a failed
        ' BeginTransaction skips it entirely.
        If Gcommit Then Success = MDB.BeginTransaction
        If Success Then

            DeleteStatement = " DELETE FROM PriceGroupTicketMoreInfo "
            DeleteStatement = DeleteStatement & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            DeleteStatement = DeleteStatement & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            DeleteStatement = DeleteStatement & " AND Ticket_MinUnit=" & CStr(Ticket.MinUnit)
            Success = MDB.ExecuteQuery(DeleteStatement)
        End If

        If Gcommit Then MDB.EndTransaction((Success))
        If Not Success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllMoreInfos"
            ' The info text names only the ticket key, since no price group is involved in this
            ' delete.
            GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit)
        End If
        DeleteAllMIForTicket = Success
    End Function
    '*********************************************************************

    ' Suppression de toutes les informations supplémentaires d'un billet 

    '*********************************************************************
    Public Function DeleteAllMoreInfos(ByVal ParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean
        ' Deletes the more-info rows of one ticket setting, matched on company, price group and
        ' the ticket's company, code and MinUnit.
        Dim DeleteStatement As String
        Dim Success As Boolean
        Success = True

        ' Same contract as above: with GCommit the delete runs in its own transaction and is
        ' skipped if that transaction fails to open.
        If GCommit Then Success = MDB.BeginTransaction
        If Success Then

            DeleteStatement = " DELETE FROM PriceGroupTicketMoreInfo "
            DeleteStatement = DeleteStatement & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
            DeleteStatement = DeleteStatement & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            DeleteStatement = DeleteStatement & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            DeleteStatement = DeleteStatement & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            DeleteStatement = DeleteStatement & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            DeleteStatement = DeleteStatement & " AND Ticket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
            Success = MDB.ExecuteQuery(DeleteStatement)
        End If

        If GCommit Then MDB.EndTransaction((Success))
        If Not Success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllMoreInfos"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str(ParamTicket.Ticket_MinUnit)
        End If
        DeleteAllMoreInfos = Success
    End Function
    '*********************************************************************

    ' Copie des informations supplémentaires d'un billet 

    '*********************************************************************
    Public Function CopyMoreInfos(ByVal ParamTicket As GParamTicket, ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean
        ' Copies each more-info row of CopyParamTicket (the source) to ParamTicket (the target).
        ' Every source row is inserted again under the target's company, price group and ticket
        ' keys, keeping its flags, dates and order.
        Dim SelectStatement As String
        Dim InsertStatement As String
        ' Starts as Nothing so the closing step can tell whether a result set was ever created.
        Dim rdoMoreInfos As GBasic.GMDBResultSet = Nothing
        Dim RowsNumber As Integer
        Dim Store As New GBBoolean
        Dim Obligatory As New GBBoolean
        Dim ApplyForAll As New GBBoolean
        Dim StartDate As New GBDate
        Dim EndDate As New GBDate
        Dim Use As Short
        Dim MIOrder As Short
        Dim i As Short
        Dim Success As Boolean
        Success = True

        ' With GCommit, the read and all inserts share one transaction, and EndTransaction is
        ' handed the outcome of the whole copy.
        If GCommit Then Success = MDB.BeginTransaction
        SelectStatement = " SELECT MoreInfo_CompanyCode, MoreInfo_Code,Store,Obligatory,StartDate,EndDate,[Use],MIOrder,ApplyForAll "
        SelectStatement = SelectStatement & " FROM PriceGroupTicketMoreInfo "
        ' Source rows are selected by price group and ticket only, with no CompanyCode test.
        SelectStatement = SelectStatement & " WHERE PriceGroup_CompanyCode" & CopyParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        SelectStatement = SelectStatement & " AND PriceGroup_Code" & CopyParamTicket.PriceGroup_Code.VBtoSQLEgal
        SelectStatement = SelectStatement & " AND Ticket_CompanyCode" & CopyParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        SelectStatement = SelectStatement & " AND Ticket_Code" & CopyParamTicket.Ticket_Code.VBtoSQLEgal
        SelectStatement = SelectStatement & " AND Ticket_MinUnit=" & CStr(CopyParamTicket.Ticket_MinUnit)

        If Success Then Success = MDB.ExecuteQueryWithResult(SelectStatement, rdoMoreInfos, RowsNumber)
        If Success Then
            ' RowsNumber 0 leaves the loop empty, so the copy succeeds with nothing inserted.
            For i = 0 To RowsNumber - 1
                Store.SQLToVB(rdoMoreInfos.rdoColumns("Store").Value, MDB.BaseType)
                Obligatory.SQLToVB(rdoMoreInfos.rdoColumns("Obligatory").Value, MDB.BaseType)
                StartDate.SQLToVB(rdoMoreInfos.rdoColumns("StartDate").Value)
                EndDate.SQLToVB(rdoMoreInfos.rdoColumns("EndDate").Value)
                MIOrder = rdoMoreInfos.rdoColumns("MIOrder").Value
                ApplyForAll.SQLToVB(rdoMoreInfos.rdoColumns("ApplyForAll").Value, MDB.BaseType)
                Use = rdoMoreInfos.rdoColumns("Use").Value
                ' Use is raised to the target's MinUnit when lower: copying Use 1 to a target with
                ' MinUnit 3 stores 3, while Use 5 stays 5.
                If Use < ParamTicket.Ticket_MinUnit Then Use = ParamTicket.Ticket_MinUnit
                ' [Use] is bracketed because USE is a reserved SQL keyword.
                InsertStatement = " INSERT INTO PriceGroupTicketMoreInfo (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,"
                InsertStatement = InsertStatement & "MoreInfo_CompanyCode,MoreInfo_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Store,"
                InsertStatement = InsertStatement & "Obligatory,StartDate,EndDate,[Use],MIOrder,ApplyForAll) "
                InsertStatement = InsertStatement & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
                InsertStatement = InsertStatement & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
                InsertStatement = InsertStatement & "," & ParamTicket.PriceGroup_Code.VBtoSQL
                ' The more-info codes are written as quoted literals by hand: trimmed, with single
                ' quotes doubled so that O'K becomes 'O''K'.
                InsertStatement = InsertStatement & ",'" & Replace(Trim(rdoMoreInfos.rdoColumns("MoreInfo_CompanyCode").Value), "'", "''") & "'"
                InsertStatement = InsertStatement & ",'" & Replace(Trim(rdoMoreInfos.rdoColumns("MoreInfo_Code").Value), "'", "''") & "'"
                ' The ticket key columns take the target's values, so the copied rows belong to
                ' ParamTicket rather than the source.
                InsertStatement = InsertStatement & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
                InsertStatement = InsertStatement & "," & ParamTicket.Ticket_Code.VBtoSQL
                InsertStatement = InsertStatement & "," & CStr(ParamTicket.Ticket_MinUnit)
                InsertStatement = InsertStatement & "," & Store.VBtoSQL(MDB.BaseType)
                InsertStatement = InsertStatement & "," & Obligatory.VBtoSQL(MDB.BaseType)
                InsertStatement = InsertStatement & "," & StartDate.DateVBtoSQL(MDB.BaseType)
                InsertStatement = InsertStatement & "," & EndDate.DateVBtoSQL(MDB.BaseType)
                InsertStatement = InsertStatement & "," & CStr(Use)
                InsertStatement = InsertStatement & "," & CStr(MIOrder)
                InsertStatement = InsertStatement & "," & ApplyForAll.VBtoSQL(MDB.BaseType)
                InsertStatement = InsertStatement & ")"
                Success = MDB.ExecuteQuery(InsertStatement)
                ' The cursor advances before the failure check. The loop stops at the first failed
                ' insert and leaves Success False.
                rdoMoreInfos.MoveNext()
                If Not Success Then Exit For
            Next i
        End If

        ' The transaction ends before the result set is closed, and EndTransaction gets the
        ' Success of the last statement run.
        If GCommit Then MDB.EndTransaction((Success))
        ' The Nothing check covers the case where no result set was created, for instance when the
        ' transaction could not be opened.
        If rdoMoreInfos IsNot Nothing Then
            rdoMoreInfos.Close()
        End If
        If Not Success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "CopyMoreInfos"
            ' CStr, unlike the Str used in the other methods, adds no leading space before
            ' MinUnit.
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & CStr(ParamTicket.Ticket_MinUnit)
        End If
        CopyMoreInfos = Success

    End Function

End Class
