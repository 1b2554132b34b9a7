''' <summary>
''' Hands out the next free code for many kinds of master data, keeping one shared cache per kind
''' that maps every code already taken to its item. Each public GetNext...Code method builds its
''' cache from the item list on first use, then asks a private search helper for the lowest free
''' five-digit number or the first free five-letter string. The helper writes the chosen code back
''' into the cache, so a code handed out in a session is not offered again from that cache, even
''' before it is saved. On failure each public GetNext...Code method logs a small warning through
''' GDI.Error.Init and returns False. Ticket codes are also remembered per product, customer type
''' and validity combination, and Reset drops the caches so the next call reloads them.
''' </summary>
Public Class GCodeGenerator

#Region "Code Generated Item"


    ''' <summary>
    ''' Most of these caches map a code string to its GBasic.GItem (htGroup instead holds one such
    ''' table per group type). They stay Nothing until their GetNext method first runs, are built
    ''' from the Company passed on that first call, and are reused afterwards whatever Company later
    ''' calls pass, until Reset clears them.
    ''' </summary>
    Private Shared htCustomerType As Hashtable
    Private Shared htProductType As Hashtable
    Private Shared htUnit As Hashtable
    Private Shared htMoreInfo As Hashtable
    Private Shared htCalendar As Hashtable
    Private Shared htTax As Hashtable
    Private Shared htPriceGroup As Hashtable
    Private Shared htInfoList As Hashtable
    Private Shared htPrintingFormat As Hashtable
    Private Shared htSupport As Hashtable
    Private Shared htInfoListItem As Hashtable
    Private Shared htCurrency As Hashtable
    Private Shared htGroup As Hashtable
    Private Shared htCashDeskModel As Hashtable
    Private Shared htTickets As Hashtable
    Private Shared htSupportType As Hashtable

#End Region

#Region "Error Codes"

    ''' <summary>
    ''' Values passed to GDI.Error.Init to tell which GetNext method failed; each method sends its
    ''' own value.
    ''' </summary>
    Private Enum EError_Code
        ECashDeskModel = 1
        EGroup = 2
        ECurrency = 3
        EMoreInfo = 4
        ECalendar = 5
        ETax = 6
        EPriceGroup = 7
        EInfoList = 8
        EInfoListItem = 9
        EPeriodType = 10
        EPrintingFormat = 11
        ESupport = 12
        ECustomerType = 13
        EProductType = 14
        EUnit = 15
        ETicket = 16
        ESupportType = 17
    End Enum

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns in code the lowest free five-digit number among cash desk models and reserves it in
    ''' the cache. For example, it gives 00003 when 00000 to 00002 are taken. False means all 100000
    ''' numbers are in use.
    ''' </summary>
    Public Shared Function GetNextCashDeskModelCode _
    (ByVal Company As GCompany,
    ByRef code As String) As Boolean

        ' Lazy load: MakeItemList is not called again until Reset, so later calls only search the
        ' cache.
        If htCashDeskModel Is Nothing Then
            htCashDeskModel = GetHashTable(GCashDeskModel.MakeItemList(Company))
        End If

        If GetNextCodeFiveDigits(Company, htCashDeskModel, code) Then
            Return True
        Else
            ' Failure path repeated in every public GetNext method: it logs a small warning tagged
            ' with this class's domain, the kind's error code, the class name and the running
            ' method's name, then reports False.
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.ECashDeskModel, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
                System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Group codes are numbered separately for each group type, so the same five-digit code can be
    ''' issued once per type.
    ''' </summary>
    Public Shared Function GetNextGroupCode _
    (ByVal Company As GCompany, _
     ByVal GroupType As GDeclaration.EGroupTypeCode, _
     ByRef code As String) As Boolean

        ' htGroup is a table of tables keyed by GroupType; the outer table must exist before the
        ' inner one for this type can be added below.
        If htGroup Is Nothing Then
            htGroup = New Hashtable()
        End If
        If Not htGroup.ContainsKey(GroupType) Then
            htGroup.Add(GroupType, GetHashTable(GGroup.MakeItemList _
            (Company, GroupType)))
        End If

        ' Only the inner table for this GroupType is searched and extended, so the reserved code
        ' lands in that type's cache alone.
        If GetNextCodeFiveDigits(Company, CType(htGroup(GroupType), Hashtable), code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.EGroup, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    Public Shared Function GetNextCurrencyCode _
    (ByVal Company As GCompany, _
     ByRef code As String) As Boolean

        If htCurrency Is Nothing Then
            htCurrency = GetHashTable(GCurrency.MakeItemList(Company, False))
        End If


        If GetNextCodeFiveDigits(Company, htCurrency, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.ECurrency, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    Public Shared Function GetNextMoreInfoCode _
    (ByVal Company As GCompany, _
     ByRef code As String) As Boolean

        If htMoreInfo Is Nothing Then
            htMoreInfo = GetHashTable(GMoreInfo.MakeItemList(Company, False))
        End If


        If GetNextCodeFiveDigits(Company, htMoreInfo, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.EMoreInfo, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    Public Shared Function GetNextCalendarCode _
    (ByVal Company As GCompany, _
     ByRef code As String) As Boolean

        If htCalendar Is Nothing Then
            ' The cache is built from the list for ECATPrice only; calendars outside that list are
            ' not seen when choosing a free code.
            htCalendar = GetHashTable(GCalendar.MakeItemList(Company, GDeclaration.ECalendarType.ECATPrice))
        End If

        If GetNextCodeFiveDigits(Company, htCalendar, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.ECalendar, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    Public Shared Function GetNextTaxCode _
    (ByVal Company As GCompany, _
     ByRef code As String) As Boolean

        If htTax Is Nothing Then
            htTax = GetHashTable(GTax.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, htTax, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.ETax, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    Public Shared Function GetNextPriceGroupCode _
    (ByVal Company As GCompany, _
     ByRef code As String) As Boolean

        If htPriceGroup Is Nothing Then
            htPriceGroup = GetHashTable(GPriceGroup.MakeItemList(Company, False))
        End If


        If GetNextCodeFiveDigits(Company, htPriceGroup, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.EPriceGroup, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    Public Shared Function GetNextInfoListCode _
   (ByVal Company As GCompany, _
    ByRef code As String) As Boolean

        If htInfoList Is Nothing Then
            htInfoList = GetHashTable(GInfoList.MakeItemList(Company, False))
        End If


        If GetNextCodeFiveDigits(Company, htInfoList, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.EInfoList, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Caches for info-list items, one per info-list code, so item codes restart from 00000 within
    ''' each list.
    ''' </summary>
    Private Shared iliHashtables As New Hashtable()
    Public Shared Function GetNextInfoListItemCode _
    (ByVal Company As GCompany, _
     ByVal InfoListCode As String, _
     ByRef code As String) As Boolean

        Dim htInfoListItem As Hashtable
        ' The first request for a list builds its cache from that list's items and stores it.
        ' Later requests reuse the stored table, which also receives the reservation made below.
        If Not iliHashtables.ContainsKey(InfoListCode) Then
            htInfoListItem = GetHashTable(GInfoListItem.MakeItemList(Company.Code, New GBasic.GBString(InfoListCode)))
            iliHashtables.Add(InfoListCode, htInfoListItem)
        Else
            htInfoListItem = iliHashtables(InfoListCode)
        End If

        If GetNextCodeFiveDigits(Company, htInfoListItem, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.EInfoListItem, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Caches for period types, one per calendar code and calendar type pair.
    ''' </summary>
    Private Shared ptHashtables As New Hashtable()
    Public Shared Function GetNextPeriodTypeCode _
    (ByVal Company As GCompany, _
     ByVal CalendarCode As String, _
     ByVal CalendarType As GDeclaration.ECalendarType, _
     ByRef code As String) As Boolean

        Dim htPeriodType As Hashtable
        ' Joining the calendar code and type with a hyphen gives one key per pair, so period-type
        ' codes are numbered separately for each calendar and type.
        Dim key As String = CalendarCode & "-" & CalendarType
        If Not ptHashtables.ContainsKey(key) Then
            htPeriodType = GetHashTable(GPeriodType.MakeItemList(Company.Code, New GBasic.GBString(CalendarCode), CalendarType))
            ptHashtables.Add(key, htPeriodType)
        Else
            htPeriodType = ptHashtables(key)
        End If

        If GetNextCodeFiveDigits(Company, htPeriodType, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.EPeriodType, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    Public Shared Function GetNextPrintingFormatCode _
    (ByVal Company As GCompany, _
     ByRef code As String) As Boolean

        If htPrintingFormat Is Nothing Then
            htPrintingFormat = GetHashTable(GPrintingFormat.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, htPrintingFormat, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.EPrintingFormat, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    Public Shared Function GetNextSupportCode _
    (ByVal Company As GCompany, _
     ByRef code As String) As Boolean

        If htSupport Is Nothing Then
            htSupport = GetHashTable(GSupport.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, htSupport, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.ESupport, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    Public Shared Function GetNextSupportTypeCode _
    (ByVal Company As GCompany, _
     ByRef code As String) As Boolean

        If htSupportType Is Nothing Then
            htSupportType = GetHashTable(GSupportType.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, htSupportType, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.ESupportType, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Customer types get five-letter codes instead of numbers: the first free string in the order
    ''' AAAAA, AAAAB, up to ZZZZZ.
    ''' </summary>
    Public Shared Function GetNextCustomerTypeCode _
    (ByVal Company As GCompany, _
     ByRef code As String) As Boolean

        If htCustomerType Is Nothing Then
            htCustomerType = GetHashTable(GCustomerType.MakeItemList(Company, False))
        End If


        If GetNextAlphaCode5(Company, htCustomerType, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.ECustomerType, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    Public Shared Function GetNextProductTypeCode _
    (ByVal Company As GCompany, _
     ByRef code As String) As Boolean

        If htProductType Is Nothing Then
            htProductType = GetHashTable(GProductType.MakeItemList(Company, False))
        End If

        If GetNextAlphaCode5(Company, htProductType, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.EProductType, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    Public Shared Function GetNextUnitCode _
   (ByVal Company As GCompany, _
    ByRef code As String) As Boolean

        If htUnit Is Nothing Then
            ' Unlike the other kinds, the unit list is requested with True as the second argument.
            htUnit = GetHashTable(GUnit.MakeItemList(Company, True))
        End If

        If GetNextAlphaCode5(Company, htUnit, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.EUnit, _
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator", _
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Returns the first single capital letter from A to Z that is not a key in ht, without
    ''' reserving it; returns False when all 26 are taken.
    ''' </summary>
    Private Shared Function GetNextAlphaCode(ByVal ht As Hashtable, _
                                        ByRef code As String) As Boolean

        For First As Integer = Asc("A") To Asc("Z")
            Dim c As Char = CChar(Char.ConvertFromUtf32(First))
            If Not ht.ContainsKey(c.ToString) Then
                code = c
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Linear search for the smallest number from 0 whose zero-padded text is not a key in ht. It
    ''' writes code only on success and does not add anything to ht.
    ''' </summary>
    Private Shared Function GetNextNumCode(ByVal ht As Hashtable,
                                        ByRef code As String,
                                        ByVal digits As Integer) As Boolean


        ' For digits = 5 this is 10^5 - 1 = 99999, the largest value that fits the width.
        Dim maxnum As Integer = Math.Pow(10, digits) - 1
        For First As Integer = 0 To maxnum
            ' A custom format of digits zeros pads on the left, so 42 becomes 00042 when digits =
            ' 5.
            Dim c As String = First.ToString(New String("0", digits))
            If Not ht.ContainsKey(c) Then
                code = c
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Finds the next free five-digit code and reserves it in ht, so repeated calls walk forward.
    ''' With 00000 and 00001 cached, the first call gives 00002 and the next gives 00003.
    ''' </summary>
    Private Shared Function GetNextCodeFiveDigits(Company As GCompany, ByVal ht As Hashtable,
                                        ByRef code As String) As Boolean
        If GetNextNumCode(ht, code, 5) Then
            ' The placeholder GItem carries the company's code and an empty third argument; later
            ' searches only test the key.
            ht.Add(code, New GBasic.GItem(code, Company.Code.Value, ""))
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Walks all 26^5 = 11,881,376 strings of five capitals in alphabetical order and reserves the
    ''' first one missing from ht. When every string is taken it returns False.
    ''' </summary>
    Private Shared Function GetNextAlphaCode5(Company As GCompany, ByVal ht As Hashtable,
                                        ByRef code As String) As Boolean

        For First As Integer = Asc("A") To Asc("Z")
            Dim cFirst As Char = CChar(Char.ConvertFromUtf32(First))
            For Second As Integer = Asc("A") To Asc("Z")
                Dim CSecond As Char = CChar(Char.ConvertFromUtf32(Second))
                For Third As Integer = Asc("A") To Asc("Z")
                    Dim CThird As Char = CChar(Char.ConvertFromUtf32(Third))
                    For Forth As Integer = Asc("A") To Asc("Z")
                        Dim CForth As Char = CChar(Char.ConvertFromUtf32(Forth))
                        For Fifth As Integer = Asc("A") To Asc("Z")
                            Dim CFifth As Char = CChar(Char.ConvertFromUtf32(Fifth))
                            ' The leftmost letter varies slowest, so AAABA follows AAAAZ.
                            code = cFirst.ToString + CSecond.ToString + CThird.ToString + CForth.ToString + CFifth.ToString
                            ' Here the reservation is made inside the search itself, whereas on
                            ' the numeric path GetNextCodeFiveDigits adds it.
                            If Not ht.ContainsKey(code) Then
                                ht.Add(code, New GBasic.GItem(code, Company.Code.Value, ""))
                                Return True
                            End If
                        Next
                    Next
                Next
            Next
        Next

        Return False

    End Function

    Private Shared Function GetHashTable(ByVal list As GBasic.GItemList) As Hashtable

        Dim ht As New Hashtable(list.Count)
        For Each item As GBasic.GItem In list
            ' Hashtable.Add throws ArgumentException if two items share a code; GetTicketHashTable
            ' skips repeats instead.
            ht.Add(item.Code, item)
        Next
        Return ht

    End Function

#End Region


#Region "Complex Code"

    ''' <summary>
    ''' Issues a new five-letter ticket code that is neither an existing ticket code nor one already
    ''' handed out through Dim3Ticket.
    ''' </summary>
    Private Shared Function GetNextTicketCode(Company As GCompany,
                                        ByRef code As String) As Boolean

        ' The cache is built only once: it holds the stored tickets plus every code remembered in
        ' Dim3Ticket, so codes assigned before a Reset are not issued again for a different
        ' combination.
        If htTickets Is Nothing Then
            htTickets = GetTicketHashTable(Company)
            For Each c As String In Dim3Ticket.Values
                If Not htTickets.ContainsKey(c) Then
                    htTickets.Add(c, New GBasic.GItem(c, Company.Code.Value, ""))
                End If
            Next
        End If

        ' GetNextAlphaCode5 also adds the new code to htTickets, which keeps later calls from
        ' repeating it.
        If GetNextAlphaCode5(Company, htTickets, code) Then
            Return True
        Else
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCodeGenerator, EError_Code.ETicket,
             GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCodeGenerator",
        System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the ticket cache from GTicket.MakeCodeList, keeping the first item for each code and
    ''' dropping later items with the same code.
    ''' </summary>
    Private Shared Function GetTicketHashTable(Company As GCompany) As Hashtable
        Dim list As GBasic.GItemList = GTicket.MakeCodeList(Company)
        Dim ht As Hashtable
        ht = New Hashtable(list.Count)
        For Each i As GBasic.GItem In list
            If Not ht.ContainsKey(i.Code) Then
                ht.Add(i.Code, i)
            End If
        Next

        Return ht
    End Function

#End Region

#Region "Ticket Special Code Management"

    ''' <summary>
    ''' Maps a product, customer type and validity key to the ticket code generated for it. Reset
    ''' does not clear it.
    ''' </summary>
    Private Shared Dim3Ticket As New Hashtable()
    ''' <summary>
    ''' Gets a ticket code from GMTicket.GetTicketCode first. Otherwise it generates a five-letter
    ''' code and reuses it for the same three items on later calls.
    ''' </summary>
    Public Shared Function GetTicketCode(Company As GCompany, Product As GProductType, Consumer As GCustomerType, Validity As GValidity, ByRef Code As String) As Boolean
        If GMTicket.GetTicketCode(Company, Product, Consumer, Validity, Code) Then
            Return True
        Else
            Dim key As String
            ' The key joins the company code and code of each of the three items with hyphens, so
            ' items with equal codes from different companies get separate keys.
            key = Product.CompanyCode.Value + "-" + Product.Code.Value + "-" +
                            Consumer.CompanyCode.Value + "-" + Consumer.Code.Value + "-" +
                            Validity.CompanyCode.Value + "-" + Validity.Code.Value
            ' Only a combination seen for the first time consumes a new code. If generation fails,
            ' nothing is stored, so a later call can try again.
            If Not Dim3Ticket.ContainsKey(key) Then
                Dim result As Boolean
                result = GetNextTicketCode(Company, Code)
                If result Then
                    Dim3Ticket.Add(key, Code)
                End If
                Return result
            Else
                ' A repeat request for the same combination returns the code generated earlier.
                Code = Dim3Ticket(key)
                Return True
            End If
        End If
    End Function


#End Region

#Region "Reset"

    ''' <summary>
    ''' Clears the caches so the next GetNext call reloads them from the current item lists.
    ''' </summary>
    Public Shared Sub Reset()

        htCustomerType = Nothing
        htProductType = Nothing
        htUnit = Nothing
        htMoreInfo = Nothing
        htCalendar = Nothing
        htTax = Nothing
        htPriceGroup = Nothing
        htInfoList = Nothing
        htPrintingFormat = Nothing
        htSupport = Nothing
        htInfoListItem = Nothing
        htCurrency = Nothing
        htGroup = Nothing
        htCashDeskModel = Nothing

        ' The keyed caches are replaced with empty tables rather than Nothing because their
        ' GetNext methods use them without a null check.
        iliHashtables = New Hashtable()
        ptHashtables = New Hashtable()

        ' Dropping htTickets makes the next ticket request rebuild it, again seeded with the
        ' Dim3Ticket values.
        htTickets = Nothing
        htSupportType = Nothing

    End Sub

#End Region

End Class
