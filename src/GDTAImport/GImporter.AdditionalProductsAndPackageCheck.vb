' Rewrites ticket-to-support links for imported tickets and decides whether catalogue packages can
' be imported. ChangeAddProductInSupport walks every ticket with an external reference for the
' import company. For each one, it removes non-mandatory links to tickets that back one of the
' given supports, re-links the rest, and points the ticket at the matching support. CheckPackage
' runs structural checks first. Unless asked for only those, it also checks the package items and
' the whole catalogue against a cached list of ticket codes taken from the company's supports.
' IsAdditionalProduct is a standalone lookup over a product's additional-item map.
Imports GWSDTACommon
Imports GBasic
Imports GData
Imports GDevice
Imports SelraLia

Partial Public Class GImporter

    ''' <summary>
    ''' Each ticket's links are matched against the tickets that back these supports. The ticket
    ''' object supp is reused as the cursor for FindFirst/FindNext, so its fields reflect the
    ''' current ticket.
    ''' </summary>
    Private Sub ChangeAddProductInSupport(ByVal Supports As GBasic.GGenericCollection(Of GSupport))
        ' Tickets whose current support code is in this list still get their links rewritten but
        ' skip the support reassignment below.
        Dim barcodeSupports As List(Of String) = GetBarcodeSupport()
        'Devo cancellare tutti i link attuali dello scontrino
        Dim ritb As Boolean
        Dim LTB As Boolean
        Dim supp As New GTicket
        ritb = GGlobal.MyGdata.GD.FindFirstTicketWithExternalRef(GGlobal.GDTAI.Company, True, supp)
        Dim listDeleted As New GGenericCollection(Of LinkedTicket)
        Dim TicCU As GTicketCodeUsage
        While ritb
            ' Recomputed for each ticket.
            Dim toDel As Boolean = False
            If Not String.IsNullOrEmpty(supp.Support_Code.Value) Then
                If barcodeSupports.Contains(supp.Support_Code.Value) Then toDel = True
            End If
            'Devo memorizzare che link ho tolto in modo da rifarli
            Dim SupportServer As GSupport = Nothing
            ' Reset for each ticket. Despite its name, it holds the links to keep, which are
            ' re-created after all links are removed.
            listDeleted = New GGenericCollection(Of LinkedTicket)
            Dim actualLtick As New LinkedTicket
            Dim isAdditionalProduct As Boolean
            ' A new LinkedTicket is created before each read, giving each entry added to
            ' listDeleted its own object.
            LTB = supp.FindFirstLinkTicket(actualLtick.Ltick, actualLtick.Loptional, actualLtick.onePrinting, actualLtick.Freelinked, actualLtick.qtydeducted, actualLtick.quantity, actualLtick.moreInfolink, actualLtick.supportUsed)
            While LTB
                isAdditionalProduct = True
                For Each loopSupport As GSupport In Supports
                    ' A link matches a support when company code, ticket code and minimum unit
                    ' equal the support's ticket fields and the link is not mandatory. When
                    ' several match, the last match across all links and supports becomes
                    ' SupportServer.
                    If actualLtick.Ltick.CompanyCode.Value = loopSupport.Ticket_CompanyCode.Value AndAlso
                      actualLtick.Ltick.Code.Value = loopSupport.Ticket_Code.Value AndAlso
                        actualLtick.Ltick.MinUnit = loopSupport.Ticket_MinUnit.Value And
                        actualLtick.Loptional <> GData.GDeclaration.ELinkTicketType.ELTTMandatory Then
                        SupportServer = loopSupport
                        isAdditionalProduct = False
                    End If
                Next
                ' Links that match no support are kept for re-linking; matched links are not, so
                ' they disappear after DeleteAllLinkTickets. Example: optional link L1 backs
                ' support S1 and link L2 matches nothing; afterwards only L2 is linked and S1 is
                ' SupportServer.
                If isAdditionalProduct Then
                    listDeleted.Add(actualLtick)
                End If
                actualLtick = New LinkedTicket
                LTB = supp.FindNextLinkTicket(actualLtick.Ltick, actualLtick.Loptional, actualLtick.onePrinting, actualLtick.Freelinked, actualLtick.qtydeducted, actualLtick.quantity, actualLtick.moreInfolink, actualLtick.supportUsed)
            End While
            ' Tickets with no matching link are left untouched, links included.
            If SupportServer Is Nothing = False Then
                supp.DeleteAllLinkTickets(False)
                'Rimetto i link che non erano additional
                If listDeleted.Count > 0 Then
                    For Each el As LinkedTicket In listDeleted
                        TicCU = New GTicketCodeUsage(el.Ltick.CompanyCode.Value, el.Ltick.Code.Value, el.Ltick.MinUnit)
                        supp.LinkTicket(TicCU, el.Loptional, el.onePrinting, el.Freelinked, el.qtydeducted, el.quantity, el.moreInfolink, el.supportUsed, False)
                    Next
                End If
                If Not toDel Then
                    'Gestione domande supporto variabili
                    Dim actualSupprt As GSupport = Nothing
                    Dim listVarSupp As List(Of GSupport)
                    If Not String.IsNullOrEmpty(supp.Support_Code.Value) Then
                        actualSupprt = New GSupport
                        GGlobal.MyGdata.GD.FindSupport(supp.Support_CompanyCode, supp.Support_Code, actualSupprt)
                    End If
                    Dim foundSup As Boolean
                    ' Runs only when the ticket has no support or its support is backed by a
                    ' different ticket than SupportServer.
                    If actualSupprt Is Nothing OrElse actualSupprt.Ticket_Code.Value <> SupportServer.Ticket_Code.Value Then
                        'Cerco il codice della domanda
                        Dim codSupp As String = String.Empty
                        Dim codCom As String = String.Empty
                        ' Takes the code and company of the last support in Supports backed by the
                        ' same ticket code as SupportServer. SupportServer itself comes from
                        ' Supports, so at least one entry matches.
                        For Each l1 As GSupport In Supports
                            If l1.Ticket_Code.Value = SupportServer.Ticket_Code.Value Then
                                codSupp = l1.Code.Value
                                codCom = l1.CompanyCode.Value
                            End If
                        Next
                        'Se lo trovo verifico che lo scontrino ce l'abbia altrimenti lo linko
                        listVarSupp = New List(Of GSupport)
                        foundSup = False
                        ' The support is linked as a simple support only if the ticket does not
                        ' already list one with that code, so no duplicate link is added.
                        LTB = supp.FindAllSupports(GData.GDeclaration.ETicketSupportType.Simple, listVarSupp)
                        For Each l1 As GSupport In listVarSupp
                            If l1.Code.Value = codSupp Then foundSup = True
                        Next
                        If foundSup = False Then
                            supp.LinkSupport(GData.GDeclaration.ETicketSupportType.Simple, New GBasic.GBString(codCom), New GBasic.GBString(codSupp), False)
                        End If
                        ' The ticket's own support fields are set and saved whether or not the
                        ' link already existed.
                        supp.Support_Code.Value = codSupp
                        supp.Support_CompanyCode.Value = codCom
                        supp.Update(True)
                    End If
                End If
            End If
            ' Advances the ticket cursor after the current ticket's changes have been written.
            ritb = GGlobal.MyGdata.GD.FindNextTicketWithExternalRef(supp)
        End While
    End Sub
    ''' <summary>
    ''' Returns True when any entry of the product's additional-item map has the given consumer
    ''' category id and additional product id. A null product or a null or empty map gives False.
    ''' </summary>
    Private Function IsAdditionalProduct(ByVal ticProd As TicketProduct, ByVal consumerId As String, ByVal addProdId As String) As Boolean
        If ticProd Is Nothing Then Return False
        If ticProd.AdditionalProductItems Is Nothing OrElse ticProd.AdditionalProductItems.Length = 0 Then Return False
        For Each mapItem In ticProd.AdditionalProductItems
            If mapItem.Key.ConsumerCategoryId = consumerId AndAlso mapItem.Value.AdditionalProductItem.ProductId = addProdId Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns False, with a trace message, on the first rule the package breaks. FirstLevelCheck
    ''' limits the work to the package's own fields; otherwise its items and the whole catalogue are
    ''' scanned too.
    ''' </summary>
    Private Function CheckPackage(ByVal ContCat As ContractorCatalogue, ByVal cat As Catalog, ByVal prod As PackageProduct, ByVal FirstLevelCheck As Boolean) As Boolean
        If cat Is Nothing Then Return False
        If prod Is Nothing Then Return False
        'Non supportare prodotti additional
        If prod.IsAdditionalProductOnly Then GGlobal.Trace.Print(TraceLevel.Info, "Package [" & GetLocText(prod.Name) & "] is additional product only") : Return False
        If prod.PackageItems Is Nothing OrElse prod.PackageItems.Length = 0 Then GGlobal.Trace.Print(TraceLevel.Info, "Package [" & GetLocText(prod.Name) & "] has no items") : Return False
        ' A package is rejected if any of its additional items has usage type Additional; other
        ' usage types pass.
        If prod.AdditionalProductItems IsNot Nothing AndAlso prod.AdditionalProductItems.Length > 0 Then
            For Each addProd In prod.AdditionalProductItems
                If addProd.Value.AdditionalProductItem.UsageType = AdditionalProductUsageEnum.Additional Then GGlobal.Trace.Print(TraceLevel.Info, "Package [" & GetLocText(prod.Name) & "] has additional products") : Return False
            Next
        End If
        If FirstLevelCheck Then Return True
        ' deposits is a class field. It is filled once, on the first deep check, with the distinct
        ' non-empty ticket codes of all the company's supports, and later calls reuse it without
        ' reloading.
        If deposits Is Nothing Then
            deposits = New List(Of String)
            Dim supp As New GSupport
            Dim bb As Boolean = GGlobal.MyGdata.GD.FindFirstSupport(GGlobal.GDTAI.Company.Code, supp)
            While bb
                If Not String.IsNullOrEmpty(supp.Ticket_Code.Value) AndAlso Not deposits.Contains(supp.Ticket_Code.Value) Then
                    deposits.Add(supp.Ticket_Code.Value)
                End If
                bb = GGlobal.MyGdata.GD.FindNextSupport(supp)
            End While
        End If

        Dim myprod As Product
        Dim additionalProd As Product
        Dim key As String
        Dim founded As GTicket
        'verifico che tutti i prodotti del pacchetto non abbiano additional
        For Each packageItem In prod.PackageItems
            ' If GetProduct yields Nothing, both TypeOf tests are False and the item is accepted
            ' without further checks.
            myprod = GetProduct(cat, packageItem.ProductId)
            If TypeOf (myprod) Is PackageProduct Then GGlobal.Trace.Print(TraceLevel.Info, "Package item [" & GetLocText(myprod.Name) & "] is a package") : Return False
            If TypeOf (myprod) Is MerchandizeProduct Then
                Dim msp As MerchandizeProduct = myprod
                'Verifico che tutti i prodotti non abbiano additional final

                If msp.AdditionalProductItems IsNot Nothing AndAlso msp.AdditionalProductItems.Length > 0 Then
                    For Each addP As AdditionalProductItemMapItem In msp.AdditionalProductItems
                        ' The key combines the contractor catalogue id with the consumer category
                        ' id and is used to resolve the additional product to a ticket.
                        key = GGBasic.FormatId(New GBString(ContCat.CatalogId), New GBString(addP.Key.ConsumerCategoryId))
                        additionalProd = GetProduct(cat, addP.Value.AdditionalProductItem.ProductId)
                        founded = GetProduct(ContCat, additionalProd, key)
                        ' Each additional product of an item must resolve to a ticket whose code
                        ' backs some support. For example, if the supports are backed by tickets
                        ' "A" and "B", an additional product that resolves to ticket "C", or to no
                        ' ticket, rejects the package.
                        If founded Is Nothing OrElse Not deposits.Contains(founded.Code.Value) Then
                            GGlobal.Trace.Print(TraceLevel.Info, "Package item [" & GetLocText(myprod.Name) & "] has additional products") : Return False
                        End If
                    Next
                End If
            End If

        Next
        'verifico che il pacchetto non sia usato come additional in qualche prodotto
        For Each p As Product In cat.Products
            ' The package is rejected if any merchandise product in the catalogue lists it as an
            ' additional product.
            If TypeOf (p) Is MerchandizeProduct Then
                Dim mp As MerchandizeProduct = p
                If mp.AdditionalProductItems IsNot Nothing AndAlso mp.AdditionalProductItems.Length > 0 Then
                    For Each addp As AdditionalProductItemMapItem In mp.AdditionalProductItems
                        If addp.Value.AdditionalProductItem.ProductId = prod.Id Then GGlobal.Trace.Print(TraceLevel.Info, "Package [" & GetLocText(prod.Name) & "] is additional product of product " & GetLocText(p.Name)) : Return False
                    Next
                End If
            End If
        Next
        ' Reached only when every check has passed.
        Return True
    End Function
End Class
