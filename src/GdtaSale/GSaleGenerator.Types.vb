' Holds the helper types that the partial sale generator uses to turn integration orders into
' ticket records and access-control photo files. IntegrationOrder and IntegrationOrderItem carry
' an order with its ticket items. IntegrationTicketOrder flattens one order item and one ticket
' item into a single object that can be written back with updateTicketItem. TicketControl splits a
' ticket's identification into its parts. The ValControl subclasses take those parts through Init,
' which fills the cash desk, domain and control numbers, and then through SendPhotoToControl,
' which names and writes the photo files from those filled values.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports GBasic
Imports GData
Imports GSale

Imports GDta
Imports GCard
Imports GKDLibCS

Partial Public Class GSaleGenerator

    ''' <summary>
    ''' Returns one client field as a string, chosen by Info; any enum value not listed in the cases
    ''' gives String.Empty.
    ''' </summary>
    Private Function GetCRMMapping(ByVal cli As DallaBex.GClient, ByVal Info As DallaBex.GDeclaration.EInfoClient) As String

        Select Case Info
            Case DallaBex.GDeclaration.EInfoClient.EICAddress1

                Return cli.Address1.Value
            Case DallaBex.GDeclaration.EInfoClient.EICAddress2

                Return cli.Address2.Value
            Case DallaBex.GDeclaration.EInfoClient.EICAddress3

                Return cli.Address3.Value
            Case DallaBex.GDeclaration.EInfoClient.EICAddress4

                Return cli.Address4.Value
            Case DallaBex.GDeclaration.EInfoClient.EICBirthdayDate

                ' A null birth date returns an empty string rather than a formatted default date.
                If cli.BirthDate.DateIsNull Then
                    Return String.Empty
                Else
                    Return cli.BirthDate.DateFormatString()
                End If

            Case DallaBex.GDeclaration.EInfoClient.EICCode

                Return cli.Code.Value
            Case DallaBex.GDeclaration.EInfoClient.EICCountry

                Return cli.Country_ListCode.Value
            Case DallaBex.GDeclaration.EInfoClient.EICName

                Return cli.Name.Value
            Case DallaBex.GDeclaration.EInfoClient.EICNationality

                Return cli.Nationality_ListCode.Value
            Case DallaBex.GDeclaration.EInfoClient.EICPhoto

                ' The photo path is the global photo folder plus the client code with no
                ' extension, unlike the ".jpg" name that SendPhotoToControl looks for.
                Return GGlobal.DallaBexGGCGlobal_definst.GGC.PathPhoto & "\" & cli.Code.Value
            Case DallaBex.GDeclaration.EInfoClient.EICPostCode

                Return cli.PostCode.Value
            Case DallaBex.GDeclaration.EInfoClient.EICSex

                Return cli.Sex.Value
            Case DallaBex.GDeclaration.EInfoClient.EICSurname

                Return cli.SurName.Value
            Case DallaBex.GDeclaration.EInfoClient.EICTown

                Return cli.Town.Value
            Case DallaBex.GDeclaration.EInfoClient.EICMail

                Return cli.Mail.Value

            Case Else

                Return String.Empty
        End Select

    End Function

    ''' <summary>
    ''' Identification parts and control numbers for one ticket; the ValControl classes read and
    ''' overwrite its fields as they build UPIDs and photo file names.
    ''' </summary>
    Private Class TicketControl

        Public kcnr As String
        Public chid As String
        Public lunr As String
        Public ControlNumber As Integer
        Public ACReservationNumber As New GBasic.GBString
        Public CTNUM As String
        Public UPID As String
        Public ACPermSerialNumber As String

        ''' <summary>
        ''' For identification types other than ETICKET and QRCode, the value must hold at least two
        ''' dash-separated parts, or ids(1) throws IndexOutOfRangeException; for example "12-345-6"
        ''' gives chid "12", kcnr "345", lunr "6" and CTNUM "12-345".
        ''' </summary>
        Public Sub New(ByVal TicketItem As IntegrationTicketOrder)

            If Not String.IsNullOrEmpty(TicketItem.Identification.Value) AndAlso TicketItem.IdentificationType <> GDta.GDeclaration.EIdentificationType.ETICKET AndAlso TicketItem.IdentificationType <> GDta.GDeclaration.EIdentificationType.QRCode Then

                Dim ids() As String = TicketItem.Identification.Value.Split("-"c)
                chid = ids(0)
                kcnr = ids(1)
                If ids.Length = 3 Then lunr = ids(2) Else lunr = ""
                CTNUM = chid & "-" & kcnr

            Else

                ' ETICKET and QRCode identifications are not split here, so chid, kcnr and lunr
                ' stay Nothing; ValControlHS2 fills chid and kcnr for those types.
                CTNUM = String.Empty

            End If

            ControlNumber = TicketItem.TicketNumber

            ' per ITOS301
            ACReservationNumber.Value = TicketItem.ACReservationNumber.Value

            ' UPID starts equal to the AC permission serial number, and the Init methods of
            ' ValControl370 and ValControlHS2 may overwrite it.
            UPID = TicketItem.ACPermissionSerialNumber.Value
            ACPermSerialNumber = TicketItem.ACPermissionSerialNumber.Value

        End Sub

        ''' <summary>
        ''' An empty ticket has blank parts and control number 0 instead of Nothing strings.
        ''' </summary>
        Public Sub New()
            chid = ""
            kcnr = ""
            lunr = ""
            ControlNumber = 0
        End Sub

    End Class

    ''' <summary>
    ''' Base for the per-system access-control handlers: construct it with an order item, call Init
    ''' to resolve cash desk and control numbers, then call SendPhotoToControl, which builds file
    ''' names from what Init set.
    ''' </summary>
    Private MustInherit Class ValControl

        Public Tickets As New GBasic.GGenericCollection(Of TicketControl)
        ''' <summary>
        ''' Shared by all tickets in the collection, so when Init loops over several tickets, this
        ''' field keeps the value from the last ticket processed.
        ''' </summary>
        Public CashDeskCode As String = ""
        Public Domain As String = ""

        Public MustOverride Sub Init(ByVal Order As IntegrationOrder, ByVal publishedTicket As GDta.GPublishedTicket, ByVal OrderItem As IntegrationTicketOrder)

        Public MustOverride Sub SendPhotoToControl(ByVal ClientCode As String, tick As GData.GTicket, Usage As Short, StartValidityDate As Date, depot As Boolean)
        Public MustOverride Sub SendPhotoToControl(ByVal Img() As Byte, tick As GData.GTicket, Usage As Short, StartValidityDate As Date, depot As Boolean)

        ''' <summary>
        ''' Starts the collection with one TicketControl built from the order item; the
        ''' parameterless constructor leaves it empty.
        ''' </summary>
        Public Sub New(ByVal OrderItem As IntegrationTicketOrder)
            Dim t As New TicketControl(OrderItem)
            Tickets.Add(t)
        End Sub

        Public Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' Handler whose Init and photo methods do nothing, so its tickets keep the values
    ''' TicketControl gave them.
    ''' </summary>
    Private Class ValContPELVEVO
        Inherits ValControl

        Public Sub New(ByVal OrderItem As IntegrationTicketOrder)
            MyBase.New(OrderItem)
        End Sub

        Public Sub New()
        End Sub

        Public Overrides Sub Init(ByVal Order As IntegrationOrder, ByVal publishedTicket As GDta.GPublishedTicket, ByVal OrderItem As IntegrationTicketOrder)

            ''nothing to do

        End Sub

        Public Overrides Sub SendPhotoToControl(ByVal ClientCode As String, tick As GData.GTicket, Usage As Short, StartValidityDate As Date, depot As Boolean)

            ''nothing to do

        End Sub

        Public Overrides Sub SendPhotoToControl(ByVal Img() As Byte, tick As GData.GTicket, Usage As Short, StartValidityDate As Date, depot As Boolean)

            ''nothing to do

        End Sub
    End Class

    ''' <summary>
    ''' Handler that resolves control numbers from the permission serial number or from the
    ''' access-control service, then writes client photos to the shared control folder.
    ''' </summary>
    Private Class ValControl370
        Inherits ValControl

        ''' <summary>
        ''' Filled by Init; FindRealEmitDomain falls back to it when the AC permission serial number
        ''' cannot be split into three or four parts.
        ''' </summary>
        Public EmitDomain As String

        Public Sub New(ByVal OrderItem As IntegrationTicketOrder)
            MyBase.New(OrderItem)
        End Sub

        ''' <summary>
        ''' Runs only when the access-control connection for the order's company succeeds; otherwise
        ''' every field and ticket keeps its previous value.
        ''' </summary>
        Public Overrides Sub Init(ByVal Order As IntegrationOrder, ByVal publishedTicket As GDta.GPublishedTicket, ByVal OrderItem As IntegrationTicketOrder)

            Dim pp As New GDta.GPublishedProperty
            Dim p370 As New GDta.G370WebCashDesk

            If GSDControl.GAccessControl.CurrentAccessControl.Connect(Order.Contract_CompanyCode.Value).Value Then

                For Each t As TicketControl In Tickets

                    ' The permission serial number is split the same way for each ticket; with
                    ' four parts "A-B-C-7" gives EmitDomain "B", CashDeskCode "C", ControlNumber
                    ' 7, and with three parts "B-C-7" gives the same result. A non-numeric last
                    ' part makes CType throw.
                    Dim tokens() As String = OrderItem.PermissionSerialNumber.Value.Split("-"c)
                    If tokens.Length = 4 Then
                        CashDeskCode = tokens(2)
                        t.ControlNumber = CType(tokens(3), Integer)
                        EmitDomain = tokens(1)
                    ElseIf tokens.Length = 3 Then
                        CashDeskCode = tokens(1)
                        t.ControlNumber = CType(tokens(2), Integer)
                        EmitDomain = tokens(0)
                    ElseIf pp.Find(publishedTicket.CompanyCode, publishedTicket.InternalRef, New GBasic.GBString("370-Domain")) Then
                        Domain = pp.PValue.Value
                        ' The "370-Domain" property value must be numeric, because it is converted
                        ' to the client id used to look up the web cash desk.
                        Dim clientid As Integer = CType(pp.PValue.Value, Integer)

                        p370.Find(publishedTicket.CompanyCode, clientid)

                        Dim r As New GSDControl.DTAReservationIdView
                        r.ClientId = p370.ClientID.Value
                        r.TicketItemId = OrderItem.TicketItemID.Value

                        ' The reservation view combines the cash desk's client id with the ticket
                        ' item id, and the service returns the cash desk, serial number and
                        ' company used below.
                        Dim res As GSDControl.G7PermissionIdView = GSDControl.GAccessControl.CurrentAccessControl.GetG7PermissionId(r, t.ACReservationNumber.Value)

                        CashDeskCode = res.CashDeskCode
                        t.ControlNumber = res.SerialNumber
                        EmitDomain = res.CompanyCode
                    End If

                    ' With EmitDomain "B", CashDeskCode "C" and ControlNumber 7, the UPID becomes
                    ' "B_C_7".
                    t.UPID = EmitDomain & "_" & CashDeskCode & "_" & t.ControlNumber.ToString()
                Next

            End If


        End Sub

        ''' <summary>
        ''' Copies the client's stored JPEG into the shared control folder once for each ticket; an
        ''' empty client code does nothing.
        ''' </summary>
        Public Overrides Sub SendPhotoToControl(ByVal ClientCode As String, tick As GData.GTicket, Usage As Short, StartValidityDate As Date, depot As Boolean)

            If ClientCode <> "" Then
                For Each t As TicketControl In Tickets
                    ' PPPLLLPPCCCCCLLLLTTPPPPTTTTTTDD-MMMAAAAHHNNSSSSSSSSSUC.GP
                    '    CodiceDominio 
                    '    CodiceLocale_Stagione_CodiceTipoTessera_CodiceProdotto_CodiceVersioneProdotto_CodiceEmissioneProdotto_ChiaveIdentificativaInternaTessera_ChiaveIdentificativaEsternaTessera_DataValiditàFotoIdentificazione_NomefileFoto_Estensionefile
                    ' [LUNR]_[KCNR]_[CTNR]
                    '    LUNR Codice del CashDesk Id del sistema DTA
                    '    KCNR Codice DTA Key Card Type 
                    '    CTNR Numero progressivo della Tessera dentro il conto

                    Dim image As New GBasic.GBasicFile(GGlobal.DallaBexGGCGlobal_definst.GGC.PathPhoto & "\" & ClientCode & ".jpg")

                    ' Return leaves the whole method, so a missing or unreadable photo also skips
                    ' every ticket still left in the loop.
                    If Not image.IsAccessible Then Return

                    ' The end date comes from CalcEndValidityDate with the ticket, usage, start
                    ' date and depot flag, and only its yyyyMMdd form goes into the file name.
                    Dim EndValidityDate As Date = CalcEndValidityDate(tick, Usage, StartValidityDate, depot)

                    ' The name is Domain, unit code plus two-digit usage, emit domain, cash desk,
                    ' chid-kcnr, control number and end date, joined by underscores; for example
                    ' usage 3 on unit "U" adds "_U03".
                    Dim fileName As String = System.IO.Path.Combine(GGlobal.GDataGDGlobal_definst.GD.GSharedPath, "photo") & "\control\" & Domain
                    fileName &= "_" & tick.Unit_Code.Value & Usage.ToString("00")
                    fileName &= "_" & FindRealEmitDomain()
                    fileName &= "_" & CashDeskCode & "_" & t.chid & "-" & t.kcnr & "_" & t.ControlNumber 'To upper fa giŕ parte del codice passato 40756
                    fileName &= "_" & EndValidityDate.ToString("yyyyMMdd")
                    fileName &= ".jpg"

                    image.Copy(fileName, True)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Writes the given image bytes under the same file name that the client-code overload
        ''' builds, with no check that the photo exists.
        ''' </summary>
        Public Overrides Sub SendPhotoToControl(ByVal img() As Byte, tick As GData.GTicket, Usage As Short, StartValidityDate As Date, depot As Boolean)
            ' PPPLLLPPCCCCCLLLLTTPPPPTTTTTTDD-MMMAAAAHHNNSSSSSSSSSUC.GP
            '    CodiceDominio 
            '    CodiceLocale_Stagione_CodiceTipoTessera_CodiceProdotto_CodiceVersioneProdotto_CodiceEmissioneProdotto_ChiaveIdentificativaInternaTessera_ChiaveIdentificativaEsternaTessera_DataValiditàFotoIdentificazione_NomefileFoto_Estensionefile
            ' [LUNR]_[KCNR]_[CTNR]
            '    LUNR Codice del CashDesk Id del sistema DTA
            '    KCNR Codice DTA Key Card Type 
            '    CTNR Numero progressivo della Tessera dentro il conto

            For Each t As TicketControl In Tickets

                Dim EndValidityDate As Date = CalcEndValidityDate(tick, Usage, StartValidityDate, depot)

                'G71029180049-MGBSF-ADU-01-G7_1_HD910-UG000NUHF5QRIJ4K.GP

                Dim fileName As String = System.IO.Path.Combine(GGlobal.GDataGDGlobal_definst.GD.GSharedPath, "photo") & "\control\" & Domain
                fileName &= "_" & tick.Unit_Code.Value & Usage.ToString("00")
                fileName &= "_" & FindRealEmitDomain()
                fileName &= "_" & CashDeskCode & "_" & t.chid & "-" & t.kcnr & "_" & t.ControlNumber 'To upper fa giŕ parte del codice passato 40756
                fileName &= "_" & EndValidityDate.ToString("yyyyMMdd")
                fileName &= ".jpg"

                ' FileMode.Create replaces any file already at that path, so sending twice for the
                ' same ticket and end date overwrites the earlier photo.
                Dim fs As New System.IO.FileStream(fileName, IO.FileMode.Create)
                fs.Write(img, 0, img.Length)
                fs.Close()
            Next

        End Sub

        ''' <summary>
        ''' Takes the emit domain from the first ticket's AC permission serial number, using the
        ''' same positions as Init (second of four parts, first of three), and otherwise returns
        ''' EmitDomain.
        ''' </summary>
        Private Function FindRealEmitDomain() As String

            'PAR160916095-1-0-5-5
            ' 160916095-1-0-5-5
            'iparc11_40_8_PEF_119-6-84-38'.jpg'
            'iparc11_40_16_TFV_513-50-16044-5230020_2017-01-25' aaaammgg
            '80124-PAR_170310612-1-0-1-13
            If Tickets IsNot Nothing And Tickets.Count > 0 AndAlso Not String.IsNullOrEmpty(Tickets(1).ACPermSerialNumber) Then
                Dim ids() As String = Tickets(1).ACPermSerialNumber.Split("-"c)

                If ids.Length = 4 Then
                    Return ids(1)
                ElseIf ids.Length = 3 Then
                    Return ids(0)
                End If

            End If

            Return EmitDomain

        End Function

    End Class

    ''' <summary>
    ''' Handler for the HS2 system; it takes the cash desk code at construction, derives ticket
    ''' parts from barcodes and gets control numbers from the access-control service, while its
    ''' photo methods do nothing.
    ''' </summary>
    Private Class ValControlHS2
        Inherits ValControl

        ''' <summary>
        ''' Set from the published ticket at the end of Init.
        ''' </summary>
        Private CompanyCode As String

        Public Sub New(ByVal OrderItem As IntegrationTicketOrder, ByVal CashDeskCode As String)
            MyBase.New(OrderItem)
            Me.CashDeskCode = CashDeskCode

            ' E-tickets and QR codes have no dash-separated identification, so chid is fixed to
            ' "12" and kcnr is rebuilt from the decoded barcode.
            If OrderItem.IdentificationType = GDta.GDeclaration.EIdentificationType.ETICKET OrElse
                OrderItem.IdentificationType = GDta.GDeclaration.EIdentificationType.QRCode Then

                For Each t As TicketControl In Tickets
                    t.chid = "12"
                    t.kcnr = GetBarcodeSerialNumber(OrderItem.Identification.Value)
                    t.CTNUM = t.chid & "-" & t.kcnr
                Next

            End If

        End Sub

        ''' <summary>
        ''' The request is built once with the constructor's cash desk code as client id and an
        ''' empty ticket item id; later tickets still send that original value, even though
        ''' CashDeskCode is overwritten inside the loop.
        ''' </summary>
        Public Overrides Sub Init(ByVal Order As IntegrationOrder, ByVal publishedTicket As GDta.GPublishedTicket, ByVal OrderItem As IntegrationTicketOrder)

            Dim r As New GSDControl.DTAReservationIdView
            r.ClientId = CashDeskCode
            r.TicketItemId = ""

            For Each t As TicketControl In Tickets
                Dim res As GSDControl.G7PermissionIdView = GSDControl.GAccessControl.CurrentAccessControl.GetG7PermissionId(r, t.ACReservationNumber.Value)
                CashDeskCode = res.CashDeskCode
                t.ControlNumber = res.SerialNumber
                ' UPID is replaced only when a permission serial number object exists; otherwise
                ' it keeps the value TicketControl gave it.
                If OrderItem.PermissionSerialNumber IsNot Nothing Then
                    t.UPID = OrderItem.PermissionSerialNumber.Value
                End If
            Next

            ' solo per HS2
            CompanyCode = publishedTicket.CompanyCode.Value

        End Sub

        Public Overrides Sub SendPhotoToControl(ByVal ClientCode As String, tick As GData.GTicket, Usage As Short, StartValidityDate As Date, depot As Boolean)

        End Sub

        Public Overrides Sub SendPhotoToControl(ByVal img() As Byte, tick As GData.GTicket, Usage As Short, StartValidityDate As Date, depot As Boolean)

        End Sub

        ''' <summary>
        ''' Decodes an HS2 barcode into a ten-digit string: cash desk id padded to three digits plus
        ''' ticket id padded to seven, so desk 5 and ticket 1234 give "0050001234".
        ''' </summary>
        Private Function GetBarcodeSerialNumber(ByVal identificator As String) As String
            Try
                Dim barcode As GKDLibCS.Coding.Handshake.bm_HS2 = GKDLibCS.Coding.Handshake.bm_HS2.FromBarcodeString(identificator)

                Return barcode.CashDeskID.ToString("000") & barcode.TicketID.ToString("0000000")
            Catch ex As Exception
                ' Any decoding failure is logged, and the raw identification is returned so the
                ' constructor can still fill kcnr.
                GGlobal.trace.Print(SelraLia.TraceLevel.Error, ex.Message)
                Return identificator
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Plain value holder with a main id, an id and a count; copies are independent because it is a
    ''' structure.
    ''' </summary>
    Private Structure B2C_Per_Order

        Public MainId As String
        Public Id As String
        Public B2CNum As Integer

    End Structure

    ''' <summary>
    ''' Signature for reporting a cash state change with its transaction and a message.
    ''' </summary>
    Public Delegate Sub CashStateEventEventHandler(ByVal CashStateId As String, ByVal TransactionId As String, ByVal message As String)

    ''' <summary>
    ''' Values are given explicitly, so reordering members keeps each code; the numbers skip 6, 7,
    ''' 12 and 23.
    ''' </summary>
    Private Enum ErrGsaleGenerator As Integer
        ErrNoSale = 1
        ErrUpdtTrans = 2
        ErrQuery = 3
        ErrNoPartner = 4
        ErrNoVendor = 5
        LNotransac = 8
        LTransCount = 9
        LProcTrans = 10
        LProcSales = 11
        ErrNoPayment = 13
        ErrNoConfig = 14
        ErrNoPerson = 15
        ErrOnClient = 16
        ErrLinkedAndMainDifferent = 17
        ErrNoOrderPayment = 18
        LProcCRMSales = 19
        ErrAnonymousCRMOrder = 20
        ErrNoTicketNumber = 21
        ErrB2BChanged = 22
        WarnUnknowB2B = 24
        LogInitforDate = 25
        LogStop = 26
        LogShiftInit = 27
        LogErrSale = 28
        LogCatalogId = 29
        ErrOrderOnOrderEntry = 30
        FirstSaleOnCredit = 31
    End Enum

    ''' <summary>
    ''' Signatures for the generator's error, message, per-item error, progress and cash-state-start
    ''' notifications; the progress handler receives the total and the current sale count.
    ''' </summary>
    Public Delegate Sub ErrorEventEventHandler(ByVal err As GBasic.GError)
    Public Delegate Sub MessageEventEventHandler(ByVal message As String)
    Public Delegate Sub OrderItemErrorEventEventHandler(ByVal OrderItem As GDta.GOrderItem, ByVal Order As IntegrationOrder)
    Public Delegate Sub ProgressEventEventHandler(ByVal TotalSale As Integer, ByVal CurrentSale As Integer)
    Public Delegate Sub StartCashStateEventEventHandler(ByVal message As String)

End Class

''' <summary>
''' One order item joined with one of its ticket items; fields prefixed with T and the
''' identification fields hold the ticket item's values so they can be written back separately.
''' </summary>
Public Class IntegrationTicketOrder
    Inherits GDta.GOrderItem

    Public TicketItemID As New GBasic.GBString
    Public TContact_CompanyCode As New GBasic.GBString
    Public TContact_Id As New GBasic.GBString
    Public TIntegrationStatus As GDta.GDeclaration.EIntegrationStatus
    Public IsCanceled As New GBasic.GBBoolean
    Public TicketNumber As Integer
    Public Identification As New GBasic.GBString
    ''' <summary>
    ''' Defaults to CREDIT_CARD, which is the value left when no ticket item is copied in.
    ''' </summary>
    Public IdentificationType As GDta.GDeclaration.EIdentificationType = GDta.GDeclaration.EIdentificationType.CREDIT_CARD
    Public TReservationNumber As New GBasic.GBString
    Public ACReservationNumber As New GBasic.GBString
    Public TErrorCode As Integer
    Public TErrorMessage As New GBasic.GBString
    Public PermissionSerialNumber As New GBasic.GBString
    Public ACPermissionSerialNumber As New GBasic.GBString

    ''' <summary>
    ''' Builds the object by copying order fields and, when allowed, ticket fields; TicketItem may
    ''' be Nothing.
    ''' </summary>
    Sub New(ByVal OrderItem As GDta.GOrderItem, ByVal TicketItem As GDta.GTicketItem)
        CopyVal(OrderItem, TicketItem)
    End Sub

    Private Sub CopyVal(ByVal OrderItem As GOrderItem, ByVal TicketItem As GTicketItem)
        MyBase.CanceledQuantity = OrderItem.CanceledQuantity
        MyBase.ConsumerCategoryID.Value = OrderItem.ConsumerCategoryID.Value
        MyBase.Contact_CompanyCode.Value = OrderItem.Contact_CompanyCode.Value
        MyBase.Contact_ContactID.Value = OrderItem.Contact_ContactID.Value
        MyBase.CurrencyCode.Value = OrderItem.CurrencyCode.Value
        MyBase.ErrorCode = OrderItem.ErrorCode
        MyBase.ErrorMessage.Value = OrderItem.ErrorMessage.Value
        MyBase.IntegrationStatus = OrderItem.IntegrationStatus
        MyBase.IsDepotTicket.Value = OrderItem.IsDepotTicket.Value
        MyBase.MainOrderItemID.Value = OrderItem.MainOrderItemID.Value
        MyBase.OperationType = OrderItem.OperationType
        MyBase.Order_InternalRef.Value = OrderItem.Order_InternalRef.Value
        MyBase.OrderItemID.Value = OrderItem.OrderItemID.Value
        MyBase.OrderItemType = OrderItem.OrderItemType
        MyBase.OrderType = OrderItem.OrderType
        MyBase.PriceCategoryID.Value = OrderItem.PriceCategoryID.Value
        MyBase.ProductID.Value = OrderItem.ProductID.Value
        MyBase.Quantity = OrderItem.Quantity
        MyBase.ReservationNumber.Value = OrderItem.ReservationNumber.Value
        MyBase.TicketPrice.Value = OrderItem.TicketPrice.Value
        MyBase.ValidityStartDate.Value = OrderItem.ValidityStartDate.Value

        ' Ticket data is copied only for non-package items, and each such object then stands for
        ' exactly one ticket, so Quantity is forced to 1 whatever the order item said.
        If TicketItem IsNot Nothing AndAlso MyBase.OrderItemType <> GOrderItem.OrderItemTypeEnum.PACKAGE Then
            TicketItemID.Value = TicketItem.TicketItemID.Value
            MyBase.Quantity = 1
            TContact_CompanyCode.Value = TicketItem.Contact_CompanyCode.Value
            TContact_Id.Value = TicketItem.Contact_ContactID.Value
            TIntegrationStatus = TicketItem.IntegrationStatus
            IsCanceled.Value = TicketItem.IsCanceled.Value
            TicketNumber = TicketItem.TicketNumber
            Identification.Value = TicketItem.Identification.Value
            IdentificationType = TicketItem.IdentificationType
            TReservationNumber.Value = TicketItem.ReservationNumber.Value
            ACReservationNumber.Value = TicketItem.ACReservationNumber.Value
            TErrorCode = TicketItem.ErrorCode
            TErrorMessage.Value = TicketItem.ErrorMessage.Value
            PermissionSerialNumber.Value = TicketItem.PermissionSerialNumber.Value
            ACPermissionSerialNumber.Value = TicketItem.ACPermissionSerialNumber.Value
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a GTicketItem from the ticket fields, mapping TReservationNumber back to
    ''' ReservationNumber and TContact fields back to the contact, and returns the result of its
    ''' Update call with the given commit flag.
    ''' </summary>
    Public Function updateTicketItem(ByVal GCommit As Boolean) As Boolean

        Dim td As New GDta.GTicketItem
        td.ACReservationNumber.Value = ACReservationNumber.Value
        td.Contact_CompanyCode.Value = TContact_CompanyCode.Value
        td.Contact_ContactID.Value = TContact_Id.Value
        td.ErrorCode = TErrorCode
        td.ErrorMessage.Value = TErrorMessage.Value
        td.IntegrationStatus = TIntegrationStatus
        td.IsCanceled.Value = IsCanceled.Value
        td.Identification.Value = Identification.Value
        td.IdentificationType = IdentificationType
        ' The order reference and item id come from the order-item side, because the ticket fields
        ' hold no copy of them.
        td.Order_InternalRef.Value = Order_InternalRef.Value
        td.OrderItemID.Value = OrderItemID.Value
        td.PermissionSerialNumber.Value = PermissionSerialNumber.Value
        td.ReservationNumber.Value = TReservationNumber.Value
        td.TicketItemID.Value = TicketItemID.Value
        td.TicketNumber = TicketNumber
        td.ACPermissionSerialNumber.Value = ACPermissionSerialNumber.Value

        Return td.Update(GCommit)

    End Function

    ''' <summary>
    ''' True only for the booking-without-card identification type.
    ''' </summary>
    Public ReadOnly Property IsBookingWithoutDataCarrier() As Boolean
        Get
            Return (IdentificationType = GDta.GDeclaration.EIdentificationType.OF_BOOKING_WITHOUT_CARD)
        End Get
    End Property

End Class

''' <summary>
''' An order together with its integration order items.
''' </summary>
Public Class IntegrationOrder
    Inherits GOrder

    Public OrderItems As New GBasic.GGenericCollection(Of IntegrationOrderItem)

End Class

''' <summary>
''' An order item that can load and hold its ticket items.
''' </summary>
Public Class IntegrationOrderItem
    Inherits GOrderItem

    Public TicketItems As New GBasic.GGenericCollection(Of GTicketItem)

    ''' <summary>
    ''' Fills TicketItems through the base class and returns its success flag.
    ''' </summary>
    Public Function GetAllTicketItems() As Boolean
        Return MyBase.GetAllTicketItems(TicketItems)
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies the order item's fields one by one; TicketItems starts empty until GetAllTicketItems
    ''' is called.
    ''' </summary>
    Public Sub New(ByVal go As GOrderItem)
        MyBase.Order_InternalRef.Value = go.Order_InternalRef.Value
        MyBase.OrderItemID.Value = go.OrderItemID.Value
        MyBase.Contact_CompanyCode.Value = go.Contact_CompanyCode.Value
        MyBase.Contact_ContactID.Value = go.Contact_ContactID.Value
        MyBase.ProductID.Value = go.ProductID.Value
        MyBase.ConsumerCategoryID.Value = go.ConsumerCategoryID.Value
        MyBase.PriceCategoryID.Value = go.PriceCategoryID.Value
        MyBase.MainOrderItemID.Value = go.MainOrderItemID.Value
        MyBase.ValidityStartDate.Value = go.ValidityStartDate.Value
        MyBase.TicketPrice.Value = go.TicketPrice.Value
        MyBase.Quantity = go.Quantity
        MyBase.CurrencyCode.Value = go.CurrencyCode.Value
        MyBase.IsDepotTicket.Value = go.IsDepotTicket.Value
        MyBase.OperationType = go.OperationType
        MyBase.CanceledQuantity = go.CanceledQuantity
        MyBase.OrderType = go.OrderType
        MyBase.IntegrationStatus = go.IntegrationStatus
        MyBase.OrderItemType = go.OrderItemType
        MyBase.ReservationNumber.Value = go.ReservationNumber.Value
        MyBase.ErrorCode = go.ErrorCode
        MyBase.ErrorMessage.Value = go.ErrorMessage.Value
    End Sub


    ''' <summary>
    ''' Copies every scalar field into a new item, while the TicketItems collection is assigned by
    ''' reference rather than copied item by item.
    ''' </summary>
    Public Function Clone() As IntegrationOrderItem
        Dim item As New IntegrationOrderItem()
        item.Order_InternalRef.Value = Order_InternalRef.Value
        item.OrderItemID.Value = OrderItemID.Value
        item.Contact_CompanyCode.Value = Contact_CompanyCode.Value
        item.Contact_ContactID.Value = Contact_ContactID.Value
        item.ProductID.Value = ProductID.Value
        item.ConsumerCategoryID.Value = ConsumerCategoryID.Value
        item.PriceCategoryID.Value = PriceCategoryID.Value
        item.MainOrderItemID.Value = MainOrderItemID.Value
        item.ValidityStartDate.Value = ValidityStartDate.Value
        item.TicketPrice.Value = TicketPrice.Value
        item.Quantity = Quantity
        item.CurrencyCode.Value = CurrencyCode.Value
        item.IsDepotTicket.Value = IsDepotTicket.Value
        item.OperationType = OperationType
        item.CanceledQuantity = CanceledQuantity
        item.OrderType = OrderType
        item.IntegrationStatus = IntegrationStatus
        item.OrderItemType = OrderItemType
        item.ReservationNumber.Value = ReservationNumber.Value
        item.ErrorCode = ErrorCode
        item.ErrorMessage.Value = ErrorMessage.Value
        item.TicketItems = TicketItems
        Return item
    End Function

End Class

''' <summary>
''' A business partner code and name with an amount.
''' </summary>
Public Class IntegrationB2B
    Public CompanyCode As String
    Public Code As String
    Public Name As String
    Public Amount As Double


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Shows the name and the amount formatted in the main currency, separated by " : ".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name & " : " & GGlobal.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(Amount, True)
    End Function

End Class

''' <summary>
''' One payment line: a payment type, its amount and an optional attribute code and value.
''' </summary>
Public Class IntegrationPayment
    Public PaymentTypeCode As String
    Public Amount As Decimal
    Public AttributeCode As String
    Public AttributeValue As String

    Public Sub New()

    End Sub

End Class
