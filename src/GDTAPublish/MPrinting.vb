' Builds PrintMask objects, media ids and printing attribute names from the GD printing formats of
' a catalog's ticket price groups. PublishPrintMask walks each price group and printing type and
' fetches the formats. For each format it either builds a new mask or, when a mask with that Id is
' already in the shared list, only records attributes through SetPrintValue. A new mask gets text
' items from PublishTextField or PublishLTextField, then bitmap items from PublishImageField. Text
' fields become fixed text, runtime placeholders or attribute names, and TranslateTextProperties
' sets their geometry. The PrintMasks list, the PrintAttributes collection and the catalog
' MediaList are shared across calls.
Option Strict On
Option Explicit On

Imports GDTAPublish.GDTACommon
Imports GDevice.GDeclaration
Imports GData
Imports GD = GData

Module MPrinting
#Region "Declarations"

    ''' <summary>
    ''' Scale factor applied to field heights. TranslateTextProperties multiplies the text field's
    ''' YDim by it to get the font size, and TranslateFrame multiplies the field's XDim by it to get
    ''' the frame thickness. A field 4 mm high therefore gets a 4.4 mm font. Changing it moves every
    ''' text item's frame, and through TranslateCoordinate its location as well.
    ''' </summary>
    Private Const MODIFFONT As Double = 1.1

#End Region

#Region "PrintMask"

    ''' <summary>
    ''' Maps the GD printer type of a format to the printer type string stored on the mask. Both
    ''' co460 and co460BonCadeau give "CO460" and coX70 gives "COX70". Any other value yields an
    ''' empty string rather than an error, so an unknown printer type never stops publication.
    ''' </summary>
    Private Function GetDTAPrinterType(PrinterType As EPrinterType) As String
        If PrinterType = EPrinterType.co460 Then
            Return "CO460"
        ElseIf PrinterType = EPrinterType.co460BonCadeau Then
            Return "CO460"
        ElseIf PrinterType = EPrinterType.coX70 Then
            Return "COX70"
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Publishes the masks for one product and returns False on the first blocking error, after
    ''' InitError has logged it. PrintMasks is the list accumulated across products; a mask is
    ''' appended only when no entry with the same Id exists yet. PrintAttributes collects every
    ''' attribute name any mask refers to. The method also adds map ids to each price group and
    ''' linked ticket, adds media ids to the catalog, and may flag one product of the catalog as the
    ''' deposit.
    ''' </summary>
    Friend Function PublishPrintMask(ByVal catalogTMP As GTmpCatalog, _
                                ByVal productTMP As GTmpProduct, _
                                ByVal languageList As List(Of GDta.GSupportedLanguage), _
                                ByVal defaultLanguage As GD.GDeclaration.EListLanguage, _
                                ByRef PrintMasks As List(Of PrintMask), _
                                ByRef PrintAttributes As GBasic.GGenericCollection(Of String) _
                                ) _
                                As Boolean

        ' Starts as True, so a product with no price groups, or with nothing to print, reports
        ' success. On success paths the value returned is whatever the last lookup or branch left
        ' here.
        Dim retour As Boolean = True
        Dim key As GTmpKey
        ' Filled by FindPrintingFormatForOPOS with the formats matching a price group, ticket and
        ' printing type. It is reused for every lookup in this method.
        Dim pfList As GBasic.GGenericCollection(Of GD.GPrintingFormat) = Nothing
        Dim pf As GD.GPrintingFormat
        Dim pm As PrintMask
        Dim foundPrintMask As Boolean
        Dim supportAdded As Boolean
        Dim publishPM As Boolean
        Dim pmMapId As GPrintmaskMapId

        ' A single text-field buffer reused by the FindFirstTextField and FindNextTextField walks
        ' in the branches for masks that already exist.
        Dim tf As New GTextField

        foundPrintMask = False
        supportAdded = True

        ' Logs a title carrying the product key, so any errors and warnings that follow can be
        ' traced to this product.
        MLog.LogTitle(String.Format("PublishPrintMask {0}", productTMP.GetKey()))

        For Each tpg As GTmpTicketPriceGroup In productTMP.TicketPriceGroupList
            supportAdded = True
            ' A ticket that is linked and issued on the same ticket as its parent gets no support,
            ' deposit or format processing of its own here. Its content reaches the parent's mask
            ' through text fields that carry a Ticket_Code, which LinkedTicketPrintMask handles.
            If tpg.Ticket.IsLinkedTicket AndAlso DirectCast(tpg.Ticket, GTmpLinkedTicket).IssueOnSameTicket Then
                supportAdded = False
            End If

            If supportAdded Then
                ' Iterates every EPFType value from EPFTSale up to EPFTCancel. Only the sale and
                ' cancel values pass the printable test below, but the linked-ticket loop at the
                ' end of the body runs for each value in the range.
                For printingType As GD.GDeclaration.EPFType = GD.GDeclaration.EPFType.EPFTSale To GD.GDeclaration.EPFType.EPFTCancel
                    ' Deposit detection runs only for the sale type. It gathers the supports of
                    ' the ticket: the single variable support when VariableSupport is set,
                    ' otherwise every sale support defined for the price group.
                    If printingType = GD.GDeclaration.EPFType.EPFTSale Then
                        Dim supportlist As New List(Of GData.GSupport)
                        If tpg.Ticket.VariableSupport.Value Then
                            Dim support As New GData.GSupport

                            ' When the lookup fails, the support list stays empty and no deposit
                            ' check happens for this price group.
                            retour = GGlobal.GDataGDGlobal_definst.GD.FindSupport(tpg.Ticket.Support_CompanyCode, tpg.Ticket.Support_Code, support)
                            If retour Then
                                supportlist.Add(support)
                            End If
                        Else
                            retour = tpg.Ticket.FindAllSupportsInPG(tpg.PriceGroup.CompanyCode, tpg.PriceGroup.Code, GData.GDeclaration.ETicketSupportType.ETSTSale, supportlist)
                        End If

                        ' A support pointing to a ticket is checked against the catalog. A
                        ' temporary ticket is built with that company, code and minimum unit only
                        ' to compute the same key the catalog's product list uses.
                        If retour Then
                            For Each supp As GData.GSupport In supportlist
                                If Not String.IsNullOrEmpty(supp.Ticket_CompanyCode.Value) Then
                                    Dim tmpTicket As New GTmpTicket
                                    tmpTicket.CompanyCode.Value = supp.Ticket_CompanyCode.Value
                                    tmpTicket.Code.Value = supp.Ticket_Code.Value
                                    tmpTicket.Usage = supp.Ticket_MinUnit.Value
                                    If catalogTMP.ProducList.ExistItem(tmpTicket.GetKey) Then
                                        Dim tmpProductTicket As GTmpProduct = catalogTMP.ProducList.FindItem(tmpTicket.GetKey)
                                        ' Only one deposit product is allowed per catalog, and
                                        ' NbGarantee counts it. The first support ticket found
                                        ' among the catalog products is flagged as the deposit and
                                        ' the count goes to 1. A second, different product
                                        ' reaching this point stops publication with
                                        ' ETooMuchDeposit. A product already flagged is skipped,
                                        ' so several price groups pointing at the same deposit
                                        ' ticket cause no error.
                                        If Not tmpProductTicket.IsDeposit Then
                                            If catalogTMP.NbGarantee = 0 Then
                                                tmpProductTicket.IsDeposit = True
                                                catalogTMP.NbGarantee = 1
                                            Else
                                                InitError(GGlobal.EPublishMessages.ETooMuchDeposit, tpg.Ticket.GetKey, System.Reflection.MethodBase.GetCurrentMethod.Name)
                                                Return False
                                            End If
                                        End If
                                    End If
                                End If
                            Next supp
                        End If
                    End If

                    ' Sale formats are fetched only for printable tickets and cancel formats only
                    ' when CRetraining is set. Since And binds tighter than OrElse, each test
                    ' pairs the printing type with its own flag.
                    If printingType = GD.GDeclaration.EPFType.EPFTSale And tpg.Ticket.Printable.Value OrElse (printingType = GD.GDeclaration.EPFType.EPFTCancel And tpg.Ticket.CRetraining.Value) Then
                        pf = New GD.GPrintingFormat
                        ' The format instance created on the line above is replaced as soon as the
                        ' For Each loop assigns pf from pfList.
                        retour = GGlobal.GDataGDGlobal_definst.GD.FindPrintingFormatForOPOS(tpg.PriceGroup.CompanyCode, tpg.PriceGroup.Code, tpg.Ticket, printingType, pfList)

                        If retour Then
                            For Each pf In pfList
                                ' A format with a zero XDim cannot be laid out, because XDim
                                ' becomes the mask height and is the reference for every vertical
                                ' position. Publication stops here with ENoLayoutSize, naming the
                                ' format code and label.
                                If pf.XDim = 0 Then
                                    InitError(GGlobal.EPublishMessages.ENoLayoutSize, pf.Code.Value & " " & pf.Label.Value, System.Reflection.MethodBase.GetCurrentMethod.Name)
                                    Return False
                                End If

                                ' The mask Id is the key built from the format's company and code.
                                ' Every price group using the same format therefore shares one
                                ' mask, and the same key goes into the map id.
                                key = New GTmpKey(pf.CompanyCode, pf.Code)
                                pmMapId = New GPrintmaskMapId()
                                pmMapId.PrintMaskId = key.GetKey
                                ' The format's OPOS usage chooses the media id: barcode, key card
                                ' or paper. The media id is added to the catalog's MediaList once,
                                ' using the id as both value and key.
                                Select Case pf.OPOSUsage
                                    Case GD.GDeclaration.EOPOSUsage.eBarcode
                                        pmMapId.MediaId = "BARCODE"
                                    Case GD.GDeclaration.EOPOSUsage.eKeyCard
                                        pmMapId.MediaId = "KEYCARD"
                                    Case GD.GDeclaration.EOPOSUsage.ePaper
                                        pmMapId.MediaId = "PAPER"
                                End Select

                                If Not catalogTMP.MediaList.ExistItem(pmMapId.MediaId) Then
                                    catalogTMP.MediaList.Add(pmMapId.MediaId, pmMapId.MediaId)
                                End If

                                ' The map id goes into the price group's sale or cancel
                                ' collection, keyed by the mask Id. This is how the price group
                                ' later finds the masks for each operation.
                                If printingType = GD.GDeclaration.EPFType.EPFTSale Then
                                    tpg.SalePrintMaskIds.Add(pmMapId, key.GetKey)
                                Else
                                    tpg.CancelPrintMaskIds.Add(pmMapId, key.GetKey)
                                End If

                                ' A linear scan of the shared list for an existing mask with the
                                ' same Id. The loop does not exit early, so its cost grows with
                                ' the number of masks already published.
                                foundPrintMask = False
                                For Each pmi As PrintMask In PrintMasks
                                    If pmi.Id = key.GetKey Then
                                        foundPrintMask = True
                                    End If
                                Next


                                ' A new mask starts with empty item and name arrays, so both
                                ' properties are non-null even if nothing is published.
                                ' PublishTextField replaces the item array and PublishImageField
                                ' then appends to it. Calling them in the reverse order would lose
                                ' the bitmap items.
                                If Not foundPrintMask Then
                                    pm = New PrintMask
                                    Dim names As List(Of LocalizedText)

                                    'Initialisation
                                    Dim items As New List(Of PrintMaskItem)
                                    pm.PrintMaskItems = items.ToArray
                                    names = New List(Of LocalizedText)
                                    pm.Name = names.ToArray

                                    pm.PrinterType = GetDTAPrinterType(pf.PrinterType_Code)


                                    'Contenu de la telecommande
                                    publishPM = PublishTextField(tpg, catalogTMP, pf, languageList, pm, PrintAttributes, PrintMasks)
                                    ' Or, not OrElse, is used so that PublishImageField always
                                    ' runs, even when text items were already published. The mask
                                    ' is kept if either call produced at least one item.
                                    publishPM = publishPM Or PublishImageField(pf, pm)


                                    'Traitement des infos de type
                                    If publishPM Then
                                        ' Only a mask with items receives its Id and names and
                                        ' joins the shared list. The name is the format label
                                        ' repeated for each supported language, under that
                                        ' language's DTA code.
                                        pm.Id = key.GetKey

                                        For Each langue As GDta.GSupportedLanguage In languageList
                                            names.Add(New LocalizedText(GGlobal.GetDTALanguageCode(langue.LanguageCode), pf.Label.Value))
                                        Next

                                        pm.Name = names.ToArray
                                        ' The GD format's YDim becomes the mask width and its XDim
                                        ' the height. The same axis swap appears in
                                        ' TranslateFrame, TranslateCoordinate and
                                        ' PublishImageField, where vertical positions are measured
                                        ' down from XDim.
                                        pm.Width = CDec(pf.YDim)
                                        pm.Height = CDec(pf.XDim)

                                        PrintMasks.Add(pm)
                                        retour = True
                                    Else
                                        retour = True
                                    End If
                                Else
                                    ' The mask was built for an earlier price group, so its items
                                    ' are left untouched. Its text fields are still walked so that
                                    ' SetPrintValue records this price group's attributes and the
                                    ' map ids of its linked tickets. The result of SetPrintValue
                                    ' is overwritten by FindNextTextField.
                                    retour = pf.FindFirstTextField(tf)
                                    While retour
                                        retour = SetPrintValue(catalogTMP, tpg, pf, tf, languageList, PrintMasks)
                                        retour = pf.FindNextTextField(tf)
                                    End While
                                    retour = True
                                End If
                            Next
                        Else
                            ' A missing format is fatal only for the sale type. A ticket without a
                            ' cancel format is accepted, and retour is reset to True so the loop
                            ' continues.
                            If printingType = GD.GDeclaration.EPFType.EPFTSale Then
                                InitError(GGlobal.EPublishMessages.ENoPrintingFormat, tpg.Ticket.GetKey & " " & tpg.PriceGroup.GetKey, System.Reflection.MethodBase.GetCurrentMethod.Name)
                                Return False
                            Else
                                retour = True
                            End If
                        End If
                    End If

                    ' Linked tickets that are issued separately get masks from their own formats,
                    ' fetched with the linked ticket in place of the main ticket. This mirrors the
                    ' block above, but the map ids go to the linked ticket's LPrintMaskIds, and
                    ' text fields are mapped through PublishLTextField.
                    For Each linkedTicket As GTmpLinkedTicket In tpg.LinkedTicketList
                        If Not linkedTicket.IssueOnSameTicket Then
                            'Determination des formats d'impression
                            pf = New GD.GPrintingFormat
                            ' Unlike the main ticket, this lookup is not gated by the printable or
                            ' CRetraining flags, and the XDim check is not repeated for these
                            ' formats.
                            retour = GGlobal.GDataGDGlobal_definst.GD.FindPrintingFormatForOPOS(tpg.PriceGroup.CompanyCode, tpg.PriceGroup.Code, linkedTicket, printingType, pfList)

                            If retour Then
                                For Each pf In pfList
                                    key = New GTmpKey(pf.CompanyCode, pf.Code)
                                    pmMapId = New GPrintmaskMapId
                                    pmMapId.PrintMaskId = key.GetKey
                                    Select Case pf.OPOSUsage
                                        Case GD.GDeclaration.EOPOSUsage.eBarcode
                                            pmMapId.MediaId = "BARCODE"
                                        Case GD.GDeclaration.EOPOSUsage.eKeyCard
                                            pmMapId.MediaId = "KEYCARD"
                                        Case GD.GDeclaration.EOPOSUsage.ePaper
                                            pmMapId.MediaId = "PAPER"
                                    End Select

                                    If Not catalogTMP.MediaList.ExistItem(pmMapId.MediaId) Then
                                        catalogTMP.MediaList.Add(pmMapId.MediaId, pmMapId.MediaId)
                                    End If

                                    'abandonne le tmpPrintMaskId car utilisé seulement à la publication
                                    linkedTicket.LPrintMaskIds.Add(pmMapId, key.GetKey)

                                    ' Masks are shared across price groups and tickets by format
                                    ' key. A format already published for a main ticket is
                                    ' therefore reused here, and only its attributes are recorded.
                                    foundPrintMask = False
                                    For Each pmi As PrintMask In PrintMasks
                                        If pmi.Id = key.GetKey Then
                                            foundPrintMask = True
                                        End If
                                    Next

                                    If Not foundPrintMask Then
                                        pm = New PrintMask
                                        Dim names As List(Of LocalizedText)

                                        'Initialisation
                                        Dim items As New List(Of PrintMaskItem)
                                        pm.PrintMaskItems = items.ToArray
                                        names = New List(Of LocalizedText)
                                        pm.Name = names.ToArray


                                        'Contenu de la telecommande
                                        publishPM = PublishLTextField(linkedTicket, catalogTMP, pf, languageList, pm, PrintAttributes, PrintMasks)
                                        ' As for main tickets, bitmap items are appended after the
                                        ' text items, and Or makes sure the picture fields are
                                        ' always examined.
                                        publishPM = publishPM Or PublishImageField(pf, pm)


                                        'Traitement des infos de type
                                        If publishPM Then
                                            ' Same naming and dimension rules as the main-ticket
                                            ' branch: the format label in each language, width
                                            ' from YDim and height from XDim.
                                            pm.Id = key.GetKey

                                            For Each langue As GDta.GSupportedLanguage In languageList
                                                names.Add(New LocalizedText(GGlobal.GetDTALanguageCode(langue.LanguageCode), pf.Label.Value))
                                            Next

                                            pm.Name = names.ToArray
                                            pm.Width = CDec(pf.YDim)
                                            pm.Height = CDec(pf.XDim)

                                            PrintMasks.Add(pm)
                                            retour = True
                                        Else
                                            retour = True
                                        End If
                                    Else
                                        ' SetPrintValue receives the enclosing price group, not
                                        ' the linked ticket, so the attributes of a reused mask
                                        ' are recorded on tpg.PrintAttributes.
                                        retour = pf.FindFirstTextField(tf)
                                        While retour
                                            retour = SetPrintValue(catalogTMP, tpg, pf, tf, languageList, PrintMasks)
                                            retour = pf.FindNextTextField(tf)
                                        End While
                                        retour = True
                                    End If
                                Next
                            Else
                                ' The same rule as for main tickets: a linked ticket with no sale
                                ' format is fatal and is reported with its key and the price group
                                ' key, while a missing cancel format is ignored.
                                If printingType = GD.GDeclaration.EPFType.EPFTSale Then
                                    InitError(GGlobal.EPublishMessages.ENoPrintingFormat, linkedTicket.GetKey & " " & tpg.PriceGroup.GetKey, System.Reflection.MethodBase.GetCurrentMethod.Name)
                                    Return False
                                Else
                                    retour = True
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        Next


        ' Reached only when no error returned early. The value is what the last lookup or branch
        ' stored, which is True after any format loop completes.
        Return retour
    End Function

    ''' <summary>
    ''' Copies the attributes gathered on linked tickets onto the price group that has the same key
    ''' within the same product. For example, a linked ticket holding TicketCode and Validity adds
    ''' those two names to a matching price group that has neither. Names the target already holds
    ''' are skipped, so running it twice adds nothing.
    ''' </summary>
    Friend Sub MovePrintingAttributes(ByVal productlist As GBasic.GGenericCollection(Of GTmpProduct))
        Dim tpgTicket As GTmpTicketPriceGroup = Nothing
        Dim ticketKey As String = ""

        For Each productTMP As GTmpProduct In productlist
            For Each tpg As GTmpTicketPriceGroup In productTMP.TicketPriceGroupList
                For Each tl As GTmpLinkedTicket In tpg.LinkedTicketList
                    If tl.LPrintAttributes.Count > 0 Then
                        ticketKey = tl.GetKey

                        ' A linked ticket's key is compared with the key of every price group of
                        ' the same product. Several price groups can match, and each one receives
                        ' the attributes.
                        For Each tpgTicket In productTMP.TicketPriceGroupList
                            If tpgTicket.GetKey = ticketKey Then
                                For Each att As String In tl.LPrintAttributes
                                    If Not tpgTicket.PrintAttributes.ExistItem(att) Then
                                        tpgTicket.PrintAttributes.Add(att)
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Fills the presentation part of a text item: colours, font, frame size, angle, location and
    ''' usage. The frame must be computed before the location, because TranslateCoordinate reads
    ''' pmi.Size. Alignment is fixed to near horizontally and centred vertically for every field.
    ''' </summary>
    Private Sub TranslateTextProperties(ByVal Pf As GD.GPrintingFormat, ByVal tf As GD.GTextField, ByRef pmi As TextPrintMaskItem)

        pmi.Alignment = StringAlignmentEnum.Near
        pmi.LineAlignment = StringAlignmentEnum.Center
        pmi.Height = 0
        pmi.Frame = New Frame
        pmi.Frame.FrameColor = New Color
        pmi.TextColor = New Color


        ' Reverse style prints white text on a black frame. Otherwise the frame is white and the
        ' text black. Only the B, G and R channels are set, each to 0 or 255.
        If (tf.Style And GDevice.GDeclaration.EFieldStyle.eReverse) = GDevice.GDeclaration.EFieldStyle.eReverse Then
            pmi.Frame.FrameColor.B = 0
            pmi.Frame.FrameColor.G = 0
            pmi.Frame.FrameColor.R = 0
            pmi.TextColor.B = 255
            pmi.TextColor.G = 255
            pmi.TextColor.R = 255
        Else
            pmi.Frame.FrameColor.B = 255
            pmi.Frame.FrameColor.G = 255
            pmi.Frame.FrameColor.R = 255
            pmi.TextColor.B = 0
            pmi.TextColor.G = 0
            pmi.TextColor.R = 0
        End If

        pmi.Font = New Font

        Dim styleList As New List(Of FontStyleEnum)

        ' Bold, underline and italic are independent bits of the field style. Each set bit adds
        ' one entry, so a bold italic field yields both Bold and Italic.
        If (tf.Style And GDevice.GDeclaration.EFieldStyle.EFSBold) = GDevice.GDeclaration.EFieldStyle.EFSBold Then
            styleList.Add(FontStyleEnum.Bold)
        End If

        If (tf.Style And GDevice.GDeclaration.EFieldStyle.EFSUnderLine) = GDevice.GDeclaration.EFieldStyle.EFSUnderLine Then
            styleList.Add(FontStyleEnum.Underline)
        End If

        If (tf.Style And GDevice.GDeclaration.EFieldStyle.EFSItalic) = GDevice.GDeclaration.EFieldStyle.EFSItalic Then
            styleList.Add(FontStyleEnum.Italic)
        End If

        ' Regular is appended whenever the new Font reports no Style array yet, regardless of
        ' which other styles were added above.
        If pmi.Font.Style Is Nothing Then
            styleList.Add(FontStyleEnum.Regular)
        End If

        pmi.Font.Style = styleList.ToArray

        ' Gestion du type de police
        If String.IsNullOrEmpty(tf.Font.Value) Then
            pmi.Font.Name = "Arial"
        Else
            pmi.Font.Name = tf.Font.Value
        End If

        ' The font size is the field height times MODIFFONT, in millimetres. A YDim of 5 gives 5.5
        ' mm.
        pmi.Font.Size = CDec(tf.YDim * MODIFFONT)
        pmi.Font.Unit = GraphicsUnitEnum.Millimeter

        ' TranslateCoordinate offsets the location by the frame size, so the frame is set on pmi
        ' before the location is computed.
        pmi.Size = TranslateFrame(tf, Pf)

        pmi.Angle = TranslateAngle(tf)
        pmi.Location = TranslateCoordinate(tf, Pf, pmi)

        pmi.Usage = PrintMaskUsageEnum.Default

    End Sub

    ''' <summary>
    ''' Returns the text frame in mask units. One side is the field's XDim times MODIFFONT, and the
    ''' other is the text length. That length is NumberOfChar times YDim when a character count is
    ''' set, otherwise the distance from the field to the edge of the format. Which side goes to X
    ''' or Y depends on the writing direction.
    ''' </summary>
    Private Function TranslateFrame(ByVal tf As GD.GTextField, ByVal Pf As GD.GPrintingFormat) As Coordinates

        Dim frame As New Coordinates
        Select Case tf.WritingDirection
            Case EFieldWritingDirection.EFWDTopToBottom
                frame.X = CDec(tf.XDim * MODIFFONT)
                'rotation de 90° trigo
                If tf.NumberOfChar > 0 Then
                    ' A fixed character count gives a run of NumberOfChar times YDim. Ten
                    ' characters of height 3 give a frame 30 long.
                    frame.Y = CDec(tf.NumberOfChar * tf.YDim)
                Else
                    ' Without a character count, the run extends to the format edge. With a format
                    ' XDim of 54 and an XPos of 10, the run is 54 - 11 = 43.
                    frame.Y = CDec(Pf.XDim - (tf.XPos + 1))
                End If
            Case EFieldWritingDirection.EFWDRightToLeft
                'rotation de 180° trigo
                frame.Y = CDec(tf.XDim * MODIFFONT)
                If (tf.NumberOfChar > 0) Then
                    frame.X = CDec(tf.NumberOfChar * tf.YDim)
                Else
                    ' Right-to-left text without a character count runs from its YPos back towards
                    ' zero, so the run is YPos - 1.
                    frame.X = CDec((tf.YPos - 1))
                End If
            Case EFieldWritingDirection.EFWDBottomToTop
                'rotation de 270° trigo
                frame.X = CDec(tf.XDim * MODIFFONT)
                'cas special pour compenser la mauvaise position du champ TF.Xpos dans le positionnement de GSD
                If (tf.NumberOfChar > 0) Then
                    frame.Y = CDec(tf.NumberOfChar * tf.YDim)
                Else
                    ' A field starting at or past the format edge would get a zero or negative
                    ' run, so a fixed length of 15 is used instead.
                    If (Pf.XDim > tf.XPos) Then
                        frame.Y = CDec(Pf.XDim - (tf.XPos + 1))
                    Else
                        frame.Y = CDec(15)
                    End If
                End If
            ' Left-to-right text, which is also the case for any unlisted direction: the height is
            ' XDim times MODIFFONT and the width is the character run or the space to the format's
            ' YDim edge.
            Case Else
                frame.Y = CDec(tf.XDim * MODIFFONT)
                'cas special pour compenser la mauvaise position du champ TF.Ypos
                'dans le positionnement de GSD
                If (tf.NumberOfChar > 0) Then
                    frame.X = CDec(tf.NumberOfChar * tf.YDim)
                Else
                    ' With a format YDim of 86 and a YPos of 20, the width is 86 - 21 = 65. A YPos
                    ' of 86 or more falls back to a width of 15.
                    If (Pf.YDim > tf.YPos) Then
                        frame.X = CDec(Pf.YDim - (tf.YPos + 1))
                    Else
                        frame.X = CDec(15)
                    End If
                End If
        End Select

        Return frame

    End Function

    ''' <summary>
    ''' Converts the writing direction into a rotation in degrees: top-to-bottom gives 90,
    ''' right-to-left 180 and bottom-to-top 270. Left-to-right and any other value give 0.
    ''' TranslateFrame and TranslateCoordinate use the same case split, so a new direction has to be
    ''' added to all three.
    ''' </summary>
    Private Function TranslateAngle(ByVal tf As GD.GTextField) As Decimal


        Select Case tf.WritingDirection
            Case EFieldWritingDirection.EFWDTopToBottom
                Return 90D
            Case EFieldWritingDirection.EFWDRightToLeft
                Return 180D
            Case EFieldWritingDirection.EFWDBottomToTop
                Return 270D
            Case Else
                Return 0
        End Select

    End Function

    ''' <summary>
    ''' Converts the field's GD position into the mask location. X comes from YPos, and Y is
    ''' measured down from the format's XDim, offset by the already computed frame size. The offsets
    ''' differ by writing direction. pm.Size must already be set, as TranslateTextProperties
    ''' ensures.
    ''' </summary>
    Private Function TranslateCoordinate(ByVal tf As GD.GTextField, ByVal Pf As GD.GPrintingFormat, ByVal pm As TextPrintMaskItem) As Coordinates

        Dim location As New Coordinates


        Select Case tf.WritingDirection
            ' For 90° text, both coordinates are pulled back by half the frame width plus half its
            ' height. With XDim 54, XPos 10 and a frame of 4.4 by 30, Y is 54 - (10 + 2.2 + 15) =
            ' 26.8. With a YPos of 20, X is 20 - 17.2 = 2.8.
            Case EFieldWritingDirection.EFWDTopToBottom
                location.Y = CDec(Pf.XDim - (tf.XPos + CDbl((pm.Size.X / 2)) + CDbl((pm.Size.Y / 2))))
                location.X = CDec(tf.YPos - CDbl((pm.Size.X / 2) + (pm.Size.Y / 2)))
            ' For 180° text, Y is the plain flipped XPos and X moves left by the whole frame
            ' width. A YPos of 80 and a width of 30 give an X of 50.
            Case EFieldWritingDirection.EFWDRightToLeft
                location.Y = CDec(Pf.XDim - (tf.XPos))
                location.X = CDec(tf.YPos - CDbl(pm.Size.X))
            ' For 270° text, the half-height and half-width offsets have opposite signs: Y is XDim
            ' - (XPos - h/2 + w/2) and X is YPos - h/2 + w/2.
            Case EFieldWritingDirection.EFWDBottomToTop
                location.Y = CDec(Pf.XDim - (tf.XPos - CDbl((pm.Size.Y / 2)) + CDbl((pm.Size.X / 2))))
                location.X = CDec(tf.YPos - CDbl((pm.Size.Y / 2)) + CDbl((pm.Size.X / 2)))
            ' For horizontal text, X is the field's YPos unchanged. Y is XDim - (XPos + frame
            ' height): XDim 54, XPos 10 and a height of 4.4 give 39.6.
            Case Else
                location.Y = CDec(Pf.XDim - (tf.XPos + CDbl(pm.Size.Y)))
                location.X = CDec(tf.YPos)
        End Select

        Return location

    End Function

    ''' <summary>
    ''' Appends one bitmap item to the mask for each picture field that has a MoreInfo_Code. Each
    ''' such item is a B2CImage placeholder filled at print time. Picture fields without a code are
    ''' ignored. Returns True if at least one item was added. Existing items are kept, because the
    ''' array is rebuilt from the old contents plus the new item.
    ''' </summary>
    Private Function PublishImageField(ByVal pf As GD.GPrintingFormat, ByRef pm As PrintMask) As Boolean

        Dim pmi As BitmapPrintMaskItem
        Dim publishPM As Boolean = False
        Dim truncatedPrintMaskItem As Boolean

        Dim pic As New GD.GPictureField

        truncatedPrintMaskItem = pf.FindFirstPictureField(pic)

        While truncatedPrintMaskItem
            pmi = New BitmapPrintMaskItem

            ' Only the presence of a MoreInfo_Code matters. Its value is not copied into the item.
            If pic.MoreInfo_Code.Value <> "" Then
                publishPM = True
                Dim placeHolder As New BitmapPrintItemPlaceHolder()
                placeHolder.PlaceHolder = BitmapPlaceHolderEnum.B2CImage
                pmi.BitmapPrintItem = placeHolder

                pmi.Location = New Coordinates()
                pmi.Location.X = CDec(pic.YPos)
                pmi.Angle = CDec(pic.Rotation)
                pmi.Size = New Coordinates()
                ' A zero zoom means no explicit size. The defaults are 26 wide and 31 high.
                If pic.ZoomX = 0 Then
                    pmi.Size.X = CDec(26)
                Else
                    pmi.Size.X = CDec(pic.ZoomX)
                End If
                ' Y is measured down from the format's XDim minus the bottom edge of the picture.
                ' With XDim 54, XPos 10 and the default height of 31, Y is 13.
                If pic.ZoomY = 0 Then
                    pmi.Size.Y = CDec(31)
                    pmi.Location.Y = CDec(pf.XDim - (pic.XPos + 31))
                Else
                    pmi.Size.Y = CDec(pic.ZoomY)
                    ' In this branch the terms pass through CShort, which rounds to the nearest
                    ' integer and throws an OverflowException outside the Int16 range. A ZoomY of
                    ' 20 with XPos 10 and XDim 54 gives 24.
                    pmi.Location.Y = CDec(CShort(pf.XDim - CShort((pic.XPos + pic.ZoomY))))
                End If
                pmi.Usage = PrintMaskUsageEnum.Default

                ' The array is rebuilt on every picture, so a format with n pictures copies the
                ' array n times. The order of existing items is preserved.
                Dim bitmapPrintMaskItems As New List(Of PrintMaskItem)
                If pm.PrintMaskItems IsNot Nothing Then
                    bitmapPrintMaskItems.AddRange(pm.PrintMaskItems)
                End If
                bitmapPrintMaskItems.Add(pmi)
                pm.PrintMaskItems = bitmapPrintMaskItems.ToArray()
            End If

            truncatedPrintMaskItem = pf.FindNextPictureField(pic)

        End While

        Return publishPM
    End Function

    ''' <summary>
    ''' Builds the mask's text items for a main ticket's price group. Each text field is classified
    ''' by MapTextField, and only the fields it accepts get geometry and join the list. The new
    ''' array replaces pm.PrintMaskItems, which is why PublishPrintMask adds bitmap items
    ''' afterwards. Returns True when at least one text item was produced.
    ''' </summary>
    Private Function PublishTextField(ByRef tpg As GTmpTicketPriceGroup, ByVal catalogTMP As GTmpCatalog, _
                                ByVal pf As GD.GPrintingFormat, ByVal languageList As List(Of GDta.GSupportedLanguage), _
                                ByRef pm As PrintMask, ByRef PrintAttributes As GBasic.GGenericCollection(Of String), _
                                ByRef PrintMasks As List(Of PrintMask)) As Boolean
        Dim truncatedPrintMaskItem As Boolean
        Dim pmi As TextPrintMaskItem
        Dim PrintMaskItems As List(Of PrintMaskItem)


        'donne les propriétés d'impression
        Dim tf As New GTextField

        PrintMaskItems = New List(Of PrintMaskItem)
        'appel de maptextfield uniquement avec les info d'impression a 0.
        'Les autres sont traduit dans le champ Advert_Code qui renvoit vers la
        'Li_...Info
        truncatedPrintMaskItem = pf.FindFirstTextField(tf)
        While truncatedPrintMaskItem
            pmi = New TextPrintMaskItem

            ' MapTextField can act even when it returns False. It may register attributes, log a
            ' warning, or create a separate mask for a linked ticket in PrintMasks.
            If MapTextField(tpg, catalogTMP, pf, tf, languageList, pmi, PrintAttributes, PrintMasks) Then
                TranslateTextProperties(pf, tf, pmi)
                PrintMaskItems.Add(pmi)
            End If


            truncatedPrintMaskItem = pf.FindNextTextField(tf)
        End While
        ' Assigning a new array here discards any items the mask held before.
        pm.PrintMaskItems = PrintMaskItems.ToArray()

        Return pm.PrintMaskItems.Length > 0
    End Function

    ''' <summary>
    ''' The linked-ticket counterpart of PublishTextField. Fields go through MapLTextField, whose
    ''' attributes go to the linked ticket's LPrintAttributes instead of a price group's. The result
    ''' replaces the mask's items, and the method returns True when at least one text item was kept.
    ''' </summary>
    Private Function PublishLTextField(ByRef lt As GTmpLinkedTicket, ByVal catalogTMP As GTmpCatalog, _
                               ByVal pf As GD.GPrintingFormat, ByVal languageList As List(Of GDta.GSupportedLanguage), _
                               ByRef pm As PrintMask, ByRef PrintAttributes As GBasic.GGenericCollection(Of String), _
                           ByRef PrintMasks As List(Of PrintMask)) As Boolean
        Dim truncatedPrintMaskItem As Boolean
        Dim pmi As TextPrintMaskItem
        Dim PrintMaskItems As List(Of PrintMaskItem)

        Dim tf As New GTextField

        truncatedPrintMaskItem = pf.FindFirstTextField(tf)
        PrintMaskItems = New List(Of PrintMaskItem)

        While truncatedPrintMaskItem
            pmi = New TextPrintMaskItem


            If MapLTextField(lt, catalogTMP, tf, languageList, pmi, PrintAttributes, PrintMasks) Then
                TranslateTextProperties(pf, tf, pmi)
                PrintMaskItems.Add(pmi)
            End If

            truncatedPrintMaskItem = pf.FindNextTextField(tf)
        End While

        pm.PrintMaskItems = PrintMaskItems.ToArray()
        Return pm.PrintMaskItems.Length > 0
    End Function


    'Remplacement du formatIS par les options de GD
    Private Function FormatFixedText(ByVal TF As GD.GTextField, ByVal StValue As String) As String
        'regarde si la chaine doit etre modifiee : elle est modifiee si le champ d'impression (pecification
        'decoupage dans la chaine,par exemple les 3 premiers caracteres ou en majuscule ou minuscule)
        Dim Value As String = StValue
        ' Applies the field's substring and case options to a fixed string. FirstChar is 1-based,
        ' and 0 is treated like 1. A start beyond the end clamps to the end and gives an empty
        ' string. A NumberOfChar of 0 or larger than what remains means the rest of the string.
        ' With "ABCDEFG", FirstChar 3 and NumberOfChar 2 give "CD". FirstChar 3 with NumberOfChar
        ' 10 gives "CDEFG".
        Dim BeginIndice As Integer = TF.FirstChar
        Dim Length As Integer = TF.NumberOfChar

        If BeginIndice > 0 Then
            BeginIndice -= 1
        End If

        ' Clamping keeps Substring within range. A FirstChar of 9 on a 7-character value starts at
        ' index 7 and yields an empty string.
        If BeginIndice > StValue.Length Then
            BeginIndice = StValue.Length
        End If

        ' When the requested length overflows the remaining characters, it is reset to 0 so that
        ' the else branch takes everything from the start index.
        If (Length > StValue.Length - BeginIndice) Then
            Length = 0
        End If

        If (Length > 0) Then
            Value = Value.Substring(BeginIndice, Length)
        Else
            Value = Value.Substring(BeginIndice)
        End If

        ' After the cut, the case option applies. Lower and Upper convert the whole value.
        ' FirstUpper capitalises the first character and lowercases the rest, so "cDEFG" becomes
        ' "Cdefg", while a single character is simply uppercased. Any other option leaves the text
        ' as it is.
        Select Case TF.ULCase
            Case GD.GDeclaration.EFieldULCase.EFULCLower
                Value = Value.ToLower
            Case GD.GDeclaration.EFieldULCase.EFULCUpper
                Value = Value.ToUpper
            Case GD.GDeclaration.EFieldULCase.EFULFirstUpper
                If Value.Length > 1 Then
                    Value = Value.Substring(0, 1).ToUpper & Value.Substring(1).ToLower
                Else
                    Value = Value.ToUpper
                End If
        End Select

        Return Value
    End Function

    ''' <summary>
    ''' Turns a field's InfoCode into text print items stored on textPMI. There are three kinds:
    ''' fixed text resolved now, placeholders resolved when printing, and attribute names resolved
    ''' through GetAttributeValue. Attribute names are added to both the global collection and the
    ''' ticket-level collection passed in. Unsupported codes log ETextFieldNotManaged and return
    ''' False. textPMI.TextPrintItems is always assigned, possibly with an empty array.
    ''' </summary>
    Private Function TranslateTextFieldEnum(ByVal catalogTMP As GTmpCatalog, ByRef textPMI As TextPrintMaskItem, ByVal TF As GD.GTextField, _
                                            ByRef PrintAttributes As GBasic.GGenericCollection(Of String), _
                                            ByRef TicketPrintAttributes As GBasic.GGenericCollection(Of String)) As Boolean
        Dim pmid As TextPrintItemPlaceHolder = Nothing
        Dim pmi As TextPrintItemFixText = Nothing
        Dim pmif As TextPrintItemAttributeName = Nothing

        Dim TextPrintItems As List(Of TextPrintItem) = New List(Of TextPrintItem)
        Dim publishTextField As Boolean

        Select Case TF.InfoCode

            ' Company and cash-desk model values are known at publication. They are formatted with
            ' FormatFixedText and stored as fixed text, so they never change on the printed
            ' ticket.
            Case GD.GDeclaration.EInfoCode.EICCompanyCode
                pmi = New TextPrintItemFixText
                pmi.Text = FormatFixedText(TF, catalogTMP.Company.Code.Value)
                TextPrintItems.Add(pmi)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICCompanyName
                pmi = New TextPrintItemFixText
                pmi.Text = FormatFixedText(TF, catalogTMP.Company.Name.Value)
                TextPrintItems.Add(pmi)
                publishTextField = True
            ' Placeholders such as the cashier and cash desk carry no value here. Only the enum is
            ' stored, and the value is supplied when printing.
            Case GD.GDeclaration.EInfoCode.EICUserCode
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.CashierNumber
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICUserName
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.CashierName
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICCashDeskCode
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.CashDeskNumber
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICCashDeskLabel
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.CashDeskName
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICCashDeskModelCode
                pmi = New TextPrintItemFixText
                pmi.Text = FormatFixedText(TF, catalogTMP.CashDeskModel.Code.Value)
                TextPrintItems.Add(pmi)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICCashDeskModelLabel
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.TicketSellerName
                TextPrintItems.Add(pmid)
                publishTextField = True
            ' Every attribute code follows the same pattern. The name is added once to the global
            ' PrintAttributes and once to the ticket's collection, keyed by itself, and the item
            ' refers to it by AttributeKey. The same twelve names appear in SetPrintValue and
            ' GetAttributeValue, so renaming one means changing all three.
            Case GD.GDeclaration.EInfoCode.EICTicketCode
                If Not PrintAttributes.ExistItem("TicketCode") Then
                    PrintAttributes.Add("TicketCode", "TicketCode")
                End If
                If Not TicketPrintAttributes.ExistItem("TicketCode") Then
                    TicketPrintAttributes.Add("TicketCode", "TicketCode")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "TicketCode"
                TextPrintItems.Add(pmif)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICTicketLabel
                If Not PrintAttributes.ExistItem("TicketLabel") Then
                    PrintAttributes.Add("TicketLabel", "TicketLabel")
                End If
                If Not TicketPrintAttributes.ExistItem("TicketLabel") Then
                    TicketPrintAttributes.Add("TicketLabel", "TicketLabel")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "TicketLabel"
                TextPrintItems.Add(pmif)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICCustomerType
                If Not PrintAttributes.ExistItem("CustomerType") Then
                    PrintAttributes.Add("CustomerType", "CustomerType")
                End If
                If Not TicketPrintAttributes.ExistItem("CustomerType") Then
                    TicketPrintAttributes.Add("CustomerType", "CustomerType")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "CustomerType"
                TextPrintItems.Add(pmif)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICCustomerTypeLabel
                If Not PrintAttributes.ExistItem("CustomerTypeLabel") Then
                    PrintAttributes.Add("CustomerTypeLabel", "CustomerTypeLabel")
                End If
                If Not TicketPrintAttributes.ExistItem("CustomerTypeLabel") Then
                    TicketPrintAttributes.Add("CustomerTypeLabel", "CustomerTypeLabel")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "CustomerTypeLabel"
                TextPrintItems.Add(pmif)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICTicketType
                If Not PrintAttributes.ExistItem("TicketType") Then
                    PrintAttributes.Add("TicketType", "TicketType")
                End If
                If Not TicketPrintAttributes.ExistItem("TicketType") Then
                    TicketPrintAttributes.Add("TicketType", "TicketType")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "TicketType"
                TextPrintItems.Add(pmif)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICUnitTicket
                If Not PrintAttributes.ExistItem("UnitTicket") Then
                    PrintAttributes.Add("UnitTicket", "UnitTicket")
                End If
                If Not TicketPrintAttributes.ExistItem("UnitTicket") Then
                    TicketPrintAttributes.Add("UnitTicket", "UnitTicket")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "UnitTicket"
                TextPrintItems.Add(pmif)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICUseTicket
                If Not PrintAttributes.ExistItem("UseTicket") Then
                    PrintAttributes.Add("UseTicket", "UseTicket")
                End If
                If Not TicketPrintAttributes.ExistItem("UseTicket") Then
                    TicketPrintAttributes.Add("UseTicket", "UseTicket")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "UseTicket"
                TextPrintItems.Add(pmif)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICSaleQuantity
                'technicalId renvoie a la chaine de reference StringPrints de GSD
                'Données saisies dans paye.DataCap
                'Pb : si in ne met pas de préfixe quantity, le texte saisi devient nouveau Attribut dans la compil
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".SaleQuantity", System.Reflection.MethodBase.GetCurrentMethod.Name)
                ' Unsupported codes leave the item list empty and return False. The warning names
                ' the field as company-format.code, so the publication log shows which format
                ' carries it.
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICNumTicket
                'technicalId Renvoie à la chaine de reference StringPrints de GSD
                'Données saisies dans paye.DataCap
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".NumTicket", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            ' EICAmount and EICTransactionAmount share one arm and both print the order total.
            Case GD.GDeclaration.EInfoCode.EICAmount, GD.GDeclaration.EInfoCode.EICTransactionAmount
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.OrderTotalPrice
                TextPrintItems.Add(pmid)
                publishTextField = True
            ' These two arms have no statements. Visual Basic cases do not fall through, so these
            ' codes publish nothing, log no warning and return False. An InfoCode missing from
            ' this Select behaves the same way.
            Case GD.GDeclaration.EInfoCode.EICOrderCurrencyCode
            Case GD.GDeclaration.EInfoCode.EICEntryClientCode
            Case GD.GDeclaration.EInfoCode.EICStartValidityDate

                'Tous les champs de type datevalidFrom sont traduit par le champ _VALIDITY_START dans la commande DC
                'Remarque : aucune différence entre le champ DF et TF de GSD
                'Pb : lorsque le champ est être marque IS, impossible de le traduit avec le champ marqueur  et il 
                'faut trouver le constructeur avec la bonne convention.
                'Par ailleurs, il faut nommer les champs DF et TF de type validfrom différemment en GSD pour
                'les distinguer des champs DE TYPE VALIDUNTIL
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.PermissionValidFrom
                ' Date placeholders carry a format string obtained from the field's DisplayFormat
                ' through GetFormat. Current date and printing date both map to OrderDate with
                ' this kind of string.
                pmid.FormatString = GetFormat(TF.DisplayFormat)
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICStopValidityDate

                'Tous les champs de type datevalidUntil sont traduit par le champ _VALIDITY_END dans la commande DC
                'Remarque : aucune différence entre le champ DF et TF de GSD
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.PermissionValidTo
                pmid.FormatString = GetFormat(TF.DisplayFormat)
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICAccountingDate
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".AccountingDate", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICCurrentDate
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.OrderDate
                pmid.FormatString = GetFormat(TF.DisplayFormat)
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICCurrentHour
                'Techniquement converti en Date supplémentaire dans la commande
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".CurrentHour", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICDayCode

                'DayCode correspond a l'attribute du bloc ValidityInfo
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".DayCode", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICTransactionAmountEURO
                'technicalID est traduit dans la commande DC par le champ Amount en EUR avec une conversion FR
                'Donnee saisie dans paye.MoneyCap
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".AmountEURO", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICPaymentType
                'pas casse en paiement multiple
                'Donnee saisie dans Order.Header ?
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.PaymentType
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICPaymentAmount
                'contructeur attendu en TTC
                'Donnee saisie dans paye.MoneyCap)
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".PaymentAmount", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICTax
                'contructeur attendu en TTC
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".Tax", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICEuroTicketPrice
                'contructeur attendu en TTC
                'Donnee saisie dans paye.MoneyCap
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".EuroTicketPrice", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICContractCusTomerCode
                'string saisie dans Order.Header.FlowInfo.
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2BUID
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICStartSeasonDate

                pmi = New TextPrintItemFixText
                'pas utile car chaine fixe dans la réalité
                pmi.Text = FormatFixedText(TF, GGlobal.GDataGDGlobal_definst.GD.GDConfig.StartDate.FormatString(GetFormat(TF.DisplayFormat)))
                TextPrintItems.Add(pmi)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICEndSeasonDate

                pmi = New TextPrintItemFixText
                'pas utile car chaine fixe dans la réalité
                pmi.Text = FormatFixedText(TF, GGlobal.GDataGDGlobal_definst.GD.GDConfig.EndDate.FormatString(GetFormat(TF.DisplayFormat)))
                TextPrintItems.Add(pmi)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICContractCustomerName
                'Donnee saisie dans le block Order.Header.DistributionInfo.Partner
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2BName
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICUnitLabel
                'Devrait être traduit par le champ VALIDY_UNIT (block ValidityInfo)
                If Not PrintAttributes.ExistItem("UnitLabel") Then
                    PrintAttributes.Add("UnitLabel", "UnitLabel")
                End If
                If Not TicketPrintAttributes.ExistItem("UnitLabel") Then
                    TicketPrintAttributes.Add("UnitLabel", "UnitLabel")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "UnitLabel"
                TextPrintItems.Add(pmif)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICProductTypeLabel
                If Not PrintAttributes.ExistItem("ProductTypeLabel") Then
                    PrintAttributes.Add("ProductTypeLabel", "ProductTypeLabel")
                End If
                If Not TicketPrintAttributes.ExistItem("ProductTypeLabel") Then
                    TicketPrintAttributes.Add("ProductTypeLabel", "ProductTypeLabel")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "ProductTypeLabel"
                TextPrintItems.Add(pmif)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICPrintingDate
                'Date transformee en chaine de caractere au format demande par GSD, et affecte au
                'champ technical ID correspondant a la date de chaque ligne de vente (OrderItemDate)
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.OrderDate
                pmid.FormatString = GetFormat(TF.DisplayFormat)
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICCurPaymentAmount
                'contructeur attendu en TTC
                'Donnee saisie dans paye.MoneyCap
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".CurPaymentAmount", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICPriceGroupCode
                'Devrait correspondre au champs technical ID PriceGroupCode et PriceGroupCodeinUseinfo ?
                If Not PrintAttributes.ExistItem("PriceGroupCode") Then
                    PrintAttributes.Add("PriceGroupCode", "PriceGroupCode")
                End If
                If Not TicketPrintAttributes.ExistItem("PriceGroupCode") Then
                    TicketPrintAttributes.Add("PriceGroupCode", "PriceGroupCode")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "PriceGroupCode"
                TextPrintItems.Add(pmif)
                publishTextField = True
                'Aussi present sous le block TypeInfo du ProductItem
                'ProductType = actuellement "ticket sans produits attaches"
            Case GD.GDeclaration.EInfoCode.EICPriceGroupLabel
                If Not PrintAttributes.ExistItem("PriceGroupLabel") Then
                    PrintAttributes.Add("PriceGroupLabel", "PriceGroupLabel")
                End If
                If Not TicketPrintAttributes.ExistItem("PriceGroupLabel") Then
                    TicketPrintAttributes.Add("PriceGroupLabel", "PriceGroupLabel")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "PriceGroupLabel"
                TextPrintItems.Add(pmif)
                publishTextField = True
                'Aussi affecte au block itemInfo pour les lignes de vente
                'Non exploitable pour l'instant
            Case GD.GDeclaration.EInfoCode.EICNumControlTicket
                'Donnee saisie dans le block SerialNumberInfo, pour les tickets a duree calibree
                'Premier bloc numero de serie, avant le DC
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.PermissionSerialNumber
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICVoucher
                'Non renseigne dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".Voucher", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICTicketWithTVA
                'Non renseigne dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".TicketWithTVA", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICQuantityWithTVA
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".QuantityWithTVA", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICAmountWithTVA
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".AmountWithTVA", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICAmountEUROWithTVA
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".AmountEUROWithTVA", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICTicketWithoutTVA
                'Non renseigne dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".TicketWithoutTVA", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICQuantityWithoutTVA
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".QuantityWithoutTVA", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICAmountWithoutTVA
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".AmountWithoutTVA", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICAmountEUROWithoutTVA
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".AmountEUROWithoutTVA", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICTaxRate
                'taux de la tva en pourcentage
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.ProductTaxRate
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICSubTotalTaxAmount
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".TotalTaxAmount", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICSubTotalTaxAmountEURO
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".TotalTaxAmountEURO", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICSiretCode
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".SiretCode", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICClientCode
                'login du client authentifié
                'enregistré dans le bloc Order.Header.DistributionInfo.Customer.Identifier.Login
                'Peut être un username ou un auteId
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CIdentifier
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICClientName
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CLastName
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICClientSurname
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CFirstName
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICMainTicket
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".MainTicket", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICCardGroupLabel
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".CardGroupLabel", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICLoyaltyContractCode
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".LoyaltyContractCode", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICLoyaltyContractLabel
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".LoyaltyContractLabel", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICLoyaltyCardCreation
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".LoyaltyCardCreation", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICLoyaltyCardDelivery
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".LoyaltyCardDelivery", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICLoyaltyCardExpiration
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".LoyaltyCardExpiration", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICClientGuaranteeTypeToEdit
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".ClientGuaranteeType", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICClientGuaranteeToEdit
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".ClientGuarantee", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICClientTypeListToEdit
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".ClientTypeList", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICNumMainControlTicket
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.PermissionSerialNumber
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICTicketTaxRate

                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.ProductTaxRate
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICProductUnitPriceTaxIncluded
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.OrderItemUnitPrice
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICProductUnitPriceTaxAmount
                'doublon entre commande et facture deployée a distance
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".ProductUnitPriceTaxAmount", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICProductUnitPriceTaxFree
                'Non renseigné dans GSD
                InitWarning(GGlobal.EPublishMessages.ETextFieldNotManaged, TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & ".ProductUnitPriceTaxFree", System.Reflection.MethodBase.GetCurrentMethod.Name)
                publishTextField = False
            Case GD.GDeclaration.EInfoCode.EICValidity
                'Chaine de reference StringPrints de GSD.
                'a mettre en dur dans paye.DataCap
                If Not PrintAttributes.ExistItem("Validity") Then
                    PrintAttributes.Add("Validity", "Validity")
                End If
                If Not TicketPrintAttributes.ExistItem("Validity") Then
                    TicketPrintAttributes.Add("Validity", "Validity")
                End If
                pmif = New TextPrintItemAttributeName
                pmif.AttributeKey = "Validity"
                TextPrintItems.Add(pmif)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICValidityLabel
                'peut etre a renseigner dans la commande DC
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.ValidityCategory
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2BAddress1
                'Order.header.DistributionInfo.Partner.Address.AddressLine1
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2BAddress1stLine
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2BAddress2
                'Order.header.DistributionInfo.Partner.Address.AddressLine2
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2BAddress2ndLine
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2BAddress3
                'Order.header.DistributionInfo.Partner.Address.AddressLine3
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2BAddress3rdLine
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2BCity
                'Order.header.DistributionInfo.Partner.Address.City
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2BCity
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2BZipCode
                'Order.header.DistributionInfo.Partner.Address.ZipCode
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2BZipCode
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2BCountry
                'Order.header.DistributionInfo.Partner.Address.CountryCode
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2BCountryCode
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2CAddress1
                'Out of Scope
                'Order.header.DistributionInfo.Customer.Address.AddressLine1
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CAddress1stLine
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2CAddress2
                'Out of Scope
                'Order.header.DistributionInfo.Customer.Address.AddressLine2
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CAddress2ndLine
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2CAddress3
                'Out of Scope
                'Order.header.DistributionInfo.Customer.Address.AddressLine3
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CAddress3rdLine
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2CAddress4
                'Out of Scope
                'Order.header.DistributionInfo.Customer.Address.AddressLine4
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CAddress4thLine
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2CBirthDate
                'Out of Scope
                'Order.header.DistributionInfo.Customer.Address.DateOfBirth
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CBirthDate
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2CCity
                'Out of Scope
                'Order.header.DistributionInfo.Customer.Address.City
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CCity
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2CZipCode
                'Out of Scope
                'Order.header.DistributionInfo.Customer.Address.ZipCode
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CZipCode
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2CTitle
                'Out of Scope
                'Order.header.DistributionInfo.Customer.Address.Title
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CTitle
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2CNationality
                'Out of Scope
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CNationality
                TextPrintItems.Add(pmid)
                publishTextField = True
            Case GD.GDeclaration.EInfoCode.EICB2CCountry
                'Out of Scope
                'Order.header.DistributionInfo.Customer.Address.CountryCode
                pmid = New TextPrintItemPlaceHolder
                pmid.PlaceHolder = TextPlaceHolderEnum.B2CCountryCode
                TextPrintItems.Add(pmid)
                publishTextField = True
        End Select

        ' The items are stored whatever the outcome, so callers that append textPMI.TextPrintItems
        ' receive an empty array for unsupported codes.
        textPMI.TextPrintItems = TextPrintItems.ToArray
        Return publishTextField
    End Function

    ''' <summary>
    ''' Classifies one text field of a main ticket's format. The checks run in a fixed order and the
    ''' first match wins: InfoCode, then MoreInfo_Code, then Ticket_Code, then free text in Info. A
    ''' field matching none of them, or free text with an Advert_Code, is not published. The
    ''' resulting items replace textPMI.TextPrintItems, and True means the field belongs in this
    ''' mask.
    ''' </summary>
    Private Function MapTextField(ByRef tpg As GTmpTicketPriceGroup, ByVal catalogTMP As GTmpCatalog, _
                            ByVal pf As GD.GPrintingFormat, _
                            ByVal TF As GD.GTextField, _
                            ByVal languageList As List(Of GDta.GSupportedLanguage), _
                            ByRef textPMI As TextPrintMaskItem, _
                            ByRef PrintAttributes As GBasic.GGenericCollection(Of String), _
                            ByRef PrintMasks As List(Of PrintMask) _
                            ) _
                                As Boolean

        Dim publishTextField As Boolean
        Dim pmif As TextPrintItemAttributeName = Nothing
        Dim pmi As TextPrintItemFixText = Nothing
        Dim TextPrintItems As List(Of TextPrintItem) = New List(Of TextPrintItem)

        If TF.InfoCode <> GD.GDeclaration.EInfoCode.EICNone Then
            'Cas Infocode
            publishTextField = TranslateTextFieldEnum(catalogTMP, textPMI, TF, PrintAttributes, tpg.PrintAttributes)
            ' TranslateTextFieldEnum already stored its items on textPMI. They are copied here
            ' because the assignment at the end of the method overwrites textPMI.TextPrintItems
            ' with this list.
            TextPrintItems.AddRange(textPMI.TextPrintItems)
        ElseIf TF.MoreInfo_Code.Value <> "" Then
            'Cas Infoinput
            If TF.MoreInfo_Code.Value = "CTNUM" AndAlso TF.TicketInfoType <> GD.GDeclaration.ETicketInfoType.ETITNone Then
                'Cas renseignement d'un attribut numero de serie (ex: numero de puce identifiant)
                'Donc on renseigne un placeholder au lieu d'un attribut
                Dim pmip As New TextPrintItemPlaceHolder
                ' The literal code CTNUM combined with a ticket info type prints a data-carrier
                ' value: chip id, serial number or Luhn number. Any other info type falls back to
                ' an attribute name, as does CTNUM without an info type.
                Select Case TF.TicketInfoType
                    Case GD.GDeclaration.ETicketInfoType.ETITChipId
                        pmip.PlaceHolder = TextPlaceHolderEnum.DataCarrierChipId
                        TextPrintItems.Add(pmip)
                    Case GD.GDeclaration.ETicketInfoType.ETITSerNum
                        pmip.PlaceHolder = TextPlaceHolderEnum.DataCarrierSerialNumber
                        TextPrintItems.Add(pmip)
                    Case GD.GDeclaration.ETicketInfoType.ETITLuhn
                        pmip.PlaceHolder = TextPlaceHolderEnum.DataCarrierLuhnNumber
                        TextPrintItems.Add(pmip)
                    Case Else
                        pmif = New TextPrintItemAttributeName
                        'TicketCode-A-001
                        pmif.AttributeKey = TF.MoreInfo_CompanyCode.Value & "-" & TF.MoreInfo_Code.Value
                        TextPrintItems.Add(pmif)
                End Select
            Else
                pmif = New TextPrintItemAttributeName
                'TicketCode-A-001
                pmif.AttributeKey = TF.MoreInfo_CompanyCode.Value & "-" & TF.MoreInfo_Code.Value
                TextPrintItems.Add(pmif)
            End If
            publishTextField = True
        ElseIf TF.Ticket_Code.Value <> "" Then
            'Cas ticket attache PG + TYPE
            'modifier la réponse au cas sale_cancel pour le print file
            LinkedTicketPrintMask(catalogTMP, tpg, pf, TF, languageList, PrintMasks)
            ' A field naming a ticket describes a linked ticket printed on the same support.
            ' LinkedTicketPrintMask builds a separate single-item mask for it, so the field is
            ' left out of the current mask.
            publishTextField = False
        ElseIf TF.Info.Value <> "" Then
            'cas text libre
            If TF.Advert_Code.Value = "" Then
                ' Free text is published only when no Advert_Code is set, and is cut and cased by
                ' FormatFixedText. Text with an Advert_Code is dropped from the mask.
                pmi = New TextPrintItemFixText
                'Formatage chaine comme IS
                pmi.Text = FormatFixedText(TF, TF.Info.Value)
                TextPrintItems.Add(pmi)
                publishTextField = True
            End If
        End If

        textPMI.TextPrintItems = TextPrintItems.ToArray
        Return publishTextField
    End Function

    ''' <summary>
    ''' The linked-ticket counterpart of MapTextField. InfoCode attributes are recorded on
    ''' lt.LPrintAttributes, and MovePrintingAttributes later copies them to a matching price group.
    ''' There is no CTNUM placeholder handling and no Ticket_Code branch, so such fields follow the
    ''' remaining checks.
    ''' </summary>
    Private Function MapLTextField(ByRef lt As GTmpLinkedTicket, ByVal catalogTMP As GTmpCatalog, ByVal TF As GD.GTextField, _
                        ByVal languageList As List(Of GDta.GSupportedLanguage), ByRef textPMI As TextPrintMaskItem, _
                        ByRef PrintAttributes As GBasic.GGenericCollection(Of String), _
                        ByRef printMasks As List(Of PrintMask) _
                        ) As Boolean

        Dim publishTextField As Boolean
        Dim pmif As TextPrintItemAttributeName = Nothing
        Dim pmi As TextPrintItemFixText = Nothing
        Dim TextPrintItems As List(Of TextPrintItem) = New List(Of TextPrintItem)


        If TF.InfoCode <> GD.GDeclaration.EInfoCode.EICNone Then
            'Cas Infocode
            publishTextField = TranslateTextFieldEnum(catalogTMP, textPMI, TF, PrintAttributes, lt.LPrintAttributes)
            TextPrintItems.AddRange(textPMI.TextPrintItems)
        ElseIf TF.MoreInfo_Code.Value <> "" Then
            'Cas Infoinput
            pmif = New TextPrintItemAttributeName
            'TicketCode-A-001
            pmif.AttributeKey = TF.MoreInfo_CompanyCode.Value & "-" & TF.MoreInfo_Code.Value
            TextPrintItems.Add(pmif)
            publishTextField = True
        ElseIf TF.Info.Value <> "" Then
            'cas text libre
            If TF.Advert_Code.Value = "" Then
                pmi = New TextPrintItemFixText
                'Formatage chaine comme IS
                pmi.Text = FormatFixedText(TF, TF.Info.Value)
                TextPrintItems.Add(pmi)
                publishTextField = True
            End If
        End If

        textPMI.TextPrintItems = TextPrintItems.ToArray
        Return publishTextField
    End Function

    ''' <summary>
    ''' Builds or reuses a one-item mask for a text field that refers to a linked ticket issued on
    ''' the same ticket, then maps that mask onto the linked ticket. The field's TicketInfoType
    ''' selects the text: the code with its usage, the label, or the product type label. Fields with
    ''' no info type, or whose product type is not found, produce nothing.
    ''' </summary>
    Private Sub LinkedTicketPrintMask(ByVal catalogTMP As GTmpCatalog, ByRef tpg As GTmpTicketPriceGroup, ByVal pf As GD.GPrintingFormat, _
                                      ByVal TF As GD.GTextField, ByVal languageList As List(Of GDta.GSupportedLanguage), _
                                      ByRef PrintMasks As List(Of PrintMask))
        Dim linkedTicketFound As Boolean = False
        Dim tmpPrintMaskId As String
        Dim linkedTicket As GTmpLinkedTicket = Nothing
        Dim printMaskName As String
        Dim pmi As TextPrintItemFixText = Nothing

        ' The loop variable is declared outside the loop, so after Exit For it still holds the
        ' matched linked ticket, which the code below uses. A match needs the same company, code
        ' and minimum unit, and the ticket must be issued on the same ticket.
        For Each linkedTicket In tpg.LinkedTicketList
            If linkedTicket.CompanyCode.Value = TF.Ticket_CompanyCode.Value And
                linkedTicket.IssueOnSameTicket AndAlso
                linkedTicket.Code.Value = TF.Ticket_Code.Value AndAlso
                linkedTicket.MinUnit = TF.Ticket_MinUnit.Value Then
                linkedTicketFound = True
                tmpPrintMaskId = linkedTicket.GetKey
                Exit For
            End If
        Next

        ' linkedTicketFound is reused from here on to mean that a text value was produced.
        If linkedTicketFound Then
            linkedTicketFound = False
            'Rendu de la chaine selon Index infoCode
            If TF.TicketInfoType <> GD.GDeclaration.ETicketInfoType.ETITNone Then
                Select Case TF.TicketInfoType
                    Case GD.GDeclaration.ETicketInfoType.ETITCode
                        pmi = New TextPrintItemFixText
                        'Formatage chaine comme IS
                        pmi.Text = linkedTicket.Code.Value & CInt(linkedTicket.Usage)
                        ' The code is followed by the usage converted with CInt, which rounds to
                        ' the nearest integer. Code "LT" with usage 2 gives "LT2".
                        linkedTicketFound = True
                    Case GD.GDeclaration.ETicketInfoType.ETITLabel
                        pmi = New TextPrintItemFixText
                        'Formatage chaine comme IS
                        pmi.Text = linkedTicket.Label.Value
                        linkedTicketFound = True
                    Case GD.GDeclaration.ETicketInfoType.ETITProductTypeLabel
                        pmi = New TextPrintItemFixText
                        Dim pt As New GD.GProductType

                        ' If the product type lookup fails, the flag stays False and no mask or
                        ' mapping is created for this field.
                        If GGlobal.GDataGDGlobal_definst.GD.FindProductType(linkedTicket.ProductType_CompanyCode, linkedTicket.ProductType_Code, pt) Then
                            pmi.Text = pt.Label.Value
                            linkedTicketFound = True
                        End If


                End Select

                If linkedTicketFound Then
                    Dim pm As New PrintMask
                    Dim truncatedPrintMaskItem As New TextPrintMaskItem
                    Dim foundPrintMask As Boolean = False
                    Dim names As List(Of LocalizedText)

                    ' The mask Id joins the field's company, its format code, the linked ticket's
                    ' company and the code with its usage, for example "C-PF1-C-LT2". It is unique
                    ' per format and linked ticket, and it doubles as the name in every language.
                    printMaskName = TF.CompanyCode.Value & "-" & TF.PrintingFormat_Code.Value & "-" & linkedTicket.CompanyCode.Value & "-" & linkedTicket.Code.Value & CInt(linkedTicket.Usage)

                    'teste si la printMask a deja ete cree pour ne pas l'originer plusieurs fois
                    For Each pmi2 As PrintMask In PrintMasks
                        ' An existing mask with this Id is reused and left unchanged, so its
                        ' single item is built only the first time the field is met.
                        If pmi2.Id = printMaskName Then
                            foundPrintMask = True
                            pm = pmi2
                            Exit For
                        End If
                    Next

                    If Not foundPrintMask Then
                        ' Geometry comes from the same text field, so the item is placed where the
                        ' field sits in the parent format.
                        TranslateTextProperties(pf, TF, truncatedPrintMaskItem)

                        'Initialisation hors boucle
                        Dim TextPrintItems As List(Of TextPrintItem) = New List(Of TextPrintItem)
                        TextPrintItems.Add(pmi)
                        truncatedPrintMaskItem.TextPrintItems = TextPrintItems.ToArray

                        'Creation printmask
                        pm.Id = printMaskName
                        names = New List(Of LocalizedText)

                        For Each langue As GDta.GSupportedLanguage In languageList
                            names.Add(New LocalizedText(GGlobal.GetDTALanguageCode(langue.LanguageCode), printMaskName))
                        Next



                        'Initialisation
                        pm.Name = names.ToArray
                        Dim items As New List(Of PrintMaskItem)
                        items.Add(truncatedPrintMaskItem)
                        pm.PrintMaskItems = items.ToArray

                        PrintMasks.Add(pm)
                    End If
                    ' The map id is added once per mask name. Meeting the same field again, for
                    ' instance through SetPrintValue for another price group, does not duplicate
                    ' it. The media id follows the parent format's OPOS usage, and it is added to
                    ' the catalog's MediaList when new.
                    If Not linkedTicket.LPrintMaskIds.ExistItem(printMaskName) Then
                        Dim pmMapId As New GPrintmaskMapId
                        pmMapId.PrintMaskId = printMaskName
                        Select Case pf.OPOSUsage
                            Case GD.GDeclaration.EOPOSUsage.eBarcode
                                pmMapId.MediaId = "BARCODE"
                            Case GD.GDeclaration.EOPOSUsage.eKeyCard
                                pmMapId.MediaId = "KEYCARD"
                            Case GD.GDeclaration.EOPOSUsage.ePaper
                                pmMapId.MediaId = "PAPER"
                        End Select

                        If Not catalogTMP.MediaList.ExistItem(pmMapId.MediaId) Then
                            catalogTMP.MediaList.Add(pmMapId.MediaId, pmMapId.MediaId)
                        End If

                        linkedTicket.LPrintMaskIds.Add(pmMapId, printMaskName)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used when a format's mask already exists. For attribute InfoCodes it adds the name only to
    ''' tpg.PrintAttributes, since the global collection was filled when the mask was first built.
    ''' For Ticket_Code fields it calls LinkedTicketPrintMask so this price group's linked tickets
    ''' still get their map ids. Fields of any other kind are ignored.
    ''' </summary>
    Private Function SetPrintValue(ByVal catalogTMP As GTmpCatalog, ByRef tpg As GTmpTicketPriceGroup, ByVal pf As GD.GPrintingFormat, _
                                 ByVal TF As GD.GTextField, _
                                ByVal languageList As List(Of GDta.GSupportedLanguage), ByRef PrintMasks As List(Of PrintMask)) As Boolean
        Dim pmi As TextPrintItemFixText = Nothing

        If TF.InfoCode <> GD.GDeclaration.EInfoCode.EICNone Then
            Select Case TF.InfoCode
                Case GD.GDeclaration.EInfoCode.EICTicketCode
                    If Not tpg.PrintAttributes.ExistItem("TicketCode") Then
                        tpg.PrintAttributes.Add("TicketCode", "TicketCode")
                    End If
                Case GD.GDeclaration.EInfoCode.EICTicketLabel
                    If Not tpg.PrintAttributes.ExistItem("TicketLabel") Then
                        tpg.PrintAttributes.Add("TicketLabel", "TicketLabel")
                    End If
                Case GD.GDeclaration.EInfoCode.EICCustomerType
                    If Not tpg.PrintAttributes.ExistItem("CustomerType") Then
                        tpg.PrintAttributes.Add("CustomerType", "CustomerType")
                    End If
                Case GD.GDeclaration.EInfoCode.EICCustomerTypeLabel
                    If Not tpg.PrintAttributes.ExistItem("CustomerTypeLabel") Then
                        tpg.PrintAttributes.Add("CustomerTypeLabel", "CustomerTypeLabel")
                    End If
                Case GD.GDeclaration.EInfoCode.EICTicketType
                    If Not tpg.PrintAttributes.ExistItem("TicketType") Then
                        tpg.PrintAttributes.Add("TicketType", "TicketType")
                    End If
                Case GD.GDeclaration.EInfoCode.EICUnitTicket
                    If Not tpg.PrintAttributes.ExistItem("UnitTicket") Then
                        tpg.PrintAttributes.Add("UnitTicket", "UnitTicket")
                    End If
                Case GD.GDeclaration.EInfoCode.EICUseTicket
                    If Not tpg.PrintAttributes.ExistItem("UseTicket") Then
                        tpg.PrintAttributes.Add("UseTicket", "UseTicket")
                    End If
                Case GD.GDeclaration.EInfoCode.EICUnitLabel
                    If Not tpg.PrintAttributes.ExistItem("UnitLabel") Then
                        tpg.PrintAttributes.Add("UnitLabel", "UnitLabel")
                    End If
                Case GD.GDeclaration.EInfoCode.EICProductTypeLabel
                    If Not tpg.PrintAttributes.ExistItem("ProductTypeLabel") Then
                        tpg.PrintAttributes.Add("ProductTypeLabel", "ProductTypeLabel")
                    End If
                Case GD.GDeclaration.EInfoCode.EICPriceGroupCode
                    If Not tpg.PrintAttributes.ExistItem("PriceGroupCode") Then
                        tpg.PrintAttributes.Add("PriceGroupCode", "PriceGroupCode")
                    End If
                Case GD.GDeclaration.EInfoCode.EICPriceGroupLabel
                    If Not tpg.PrintAttributes.ExistItem("PriceGroupLabel") Then
                        tpg.PrintAttributes.Add("PriceGroupLabel", "PriceGroupLabel")
                    End If
                Case GD.GDeclaration.EInfoCode.EICValidity
                    If Not tpg.PrintAttributes.ExistItem("Validity") Then
                        tpg.PrintAttributes.Add("Validity", "Validity")
                    End If

            End Select
        ElseIf TF.Ticket_Code.Value <> "" Then
            'Cas ticket attache PG + TYPE
            'modifier la réponse au cas sale_cancel pour le print file
            LinkedTicketPrintMask(catalogTMP, tpg, pf, TF, languageList, PrintMasks)
            ' This branch returns False. The caller does not use the result, because it overwrites
            ' it with FindNextTextField.
            Return False
        End If

    End Function

#End Region

#Region "AttributeValues"

    ''' <summary>
    ''' Resolves one of the twelve attribute names registered above into its value for a given price
    ''' group, wrapped in a StringAttributeValue. An unknown name, or a label whose lookup fails,
    ''' yields an empty string rather than an error.
    ''' </summary>
    Friend Function GetAttributeValue(ByVal printingAttribute As String, ByVal tpg As GTmpTicketPriceGroup) As GDTACommon.StringAttributeValue

        Dim theValue As String = String.Empty
        Select Case printingAttribute
            Case "TicketCode"
                theValue = tpg.Ticket.Code.Value
            Case "TicketLabel"
                theValue = tpg.Ticket.Label.Value
            Case "CustomerType"
                theValue = tpg.Ticket.CustomerType_Code.Value
            Case "CustomerTypeLabel"
                Dim customerType As New GData.GCustomerType
                ' Labels for customer type, unit and product type are looked up through the global
                ' GD data with the ticket's company and code. Only a successful lookup replaces
                ' the empty default.
                If GGlobal.GDataGDGlobal_definst.GD.FindCustomerType(tpg.Ticket.CustomerType_CompanyCode, tpg.Ticket.CustomerType_Code, customerType) Then
                    theValue = customerType.Label.Value
                End If
            Case "TicketType"
                theValue = CStr(tpg.Ticket.TType)
            Case "UnitTicket"
                theValue = tpg.Ticket.Unit_Code.Value
            Case "UseTicket"
                theValue = CStr(tpg.Ticket.Usage)
            Case "UnitLabel"
                Dim unit As New GData.GUnit
                If GGlobal.GDataGDGlobal_definst.GD.FindUnit(tpg.Ticket.Unit_CompanyCode, tpg.Ticket.Unit_Code, unit) Then
                    theValue = unit.Label.Value
                End If
            Case "ProductTypeLabel"
                Dim productType As New GD.GProductType
                If GGlobal.GDataGDGlobal_definst.GD.FindProductType(tpg.Ticket.ProductType_CompanyCode, tpg.Ticket.ProductType_Code, productType) Then
                    theValue = productType.Label.Value
                End If
            Case "PriceGroupCode"
                theValue = tpg.PriceGroup.Code.Value
            Case "PriceGroupLabel"
                theValue = tpg.PriceGroup.Label.Value
            Case "Validity"
                ' Validity joins the ticket's unit code and its usage. Unit code "DAY" with usage
                ' 3 gives "DAY3".
                theValue = tpg.Ticket.Unit_Code.Value & tpg.Ticket.Usage.ToString
        End Select

        Return New GDTACommon.StringAttributeValue(theValue)
    End Function

#End Region


#Region "Private Function"

    ''' <summary>
    ''' Maps a GD display format onto a .NET custom date-time pattern, such as "dd/MM/yyyy" for the
    ''' standard date or "dddd" for the full day name. Names of days and months follow the culture
    ''' used by the code that applies the pattern. Any value not listed falls back to
    ''' GBasic.GBDate.StringFormatOfDate.
    ''' </summary>
    Private Function GetFormat(ByVal DisplayFormat As GD.GDeclaration.EFieldDisplayFormat) As String
        Select Case DisplayFormat
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFDay
                Return "ddd"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFDayMonth
                Return "dd MMM"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFMonth
                Return "MMM"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFMonthYear
                Return "MMM yyyy"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFYear
                Return "yyyy"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFDayMonthYear
                Return "ddd d MMM yyyy"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFDateStd
                Return "dd/MM/yyyy"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFDate
                Return "dd/MM/yy"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFHourStd
                Return "HH:mm:ss"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFHour
                Return "hh:mm:ss AMPM"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFHourMinutes
                Return "HH:mm"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFMonthShortYear
                Return "MMM yy"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFShortYear
                Return "yy"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFFullDate
                Return "dddd d MMM yyyy"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFFullDay
                Return "dddd"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFFullMonth
                Return "MMMM"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFTextDate
                Return "dd MMM yy"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFISO8601Date
                Return "yyyy-MM-dd"
            Case GD.GDeclaration.EFieldDisplayFormat.EFDFISO8601DateTime
                ' The colons are escaped with backslashes, so they are printed literally instead
                ' of being read as the culture's time separator.
                Return "yyyy-MM-ddTHH\:mm\:ss"
            Case Else
                Return GBasic.GBDate.StringFormatOfDate
        End Select

    End Function


#End Region

#Region "Loggin"
    ''' <summary>
    ''' Forwards an error to GGlobal with this module's name and the calling method's name, so every
    ''' message can be traced back to MPrinting.
    ''' </summary>
    Private Sub InitError(ByVal errNum As GGlobal.EPublishMessages, ByVal Info As String, ByVal methodName As String)

        GGlobal.InitError(errNum, Info, "MPrinting", methodName)

    End Sub

    ''' <summary>
    ''' Forwards a warning to GGlobal, tagged with this module's name and the calling method's name.
    ''' It is used for text fields whose InfoCode is not published.
    ''' </summary>
    Private Sub InitWarning(ByVal errNum As GGlobal.EPublishMessages, ByVal Info As String, ByVal methodName As String)

        GGlobal.InitWarning(errNum, Info, "MPrinting", methodName)
    End Sub
#End Region

End Module
