' Wraps lookups against the shared data proxy for a publishing run. Each lookup returns its record
' through a ByRef argument and returns True when the record was found. Price groups and supported
' chip types are cached inside the instance, while the other lookups go straight to the data proxy
' on every call.
Imports GBasic

Friend Class GTmpProxy

    Private _priceGroupList As New GGenericCollection(Of GData.GPriceGroup)
    Private _SupportedChipTypes() As Integer
    Private _IsSupportedChipTypesReady As Boolean = False

    Public Sub New()
        ' Resets the shared data proxy when the instance is built, so create this object before
        ' any lookup of the run rather than partway through.
        GData.GDataProxy.Reset()
    End Sub

#Region "Get table"
    Public Function GetCompany(ByVal key As String, ByRef company As GData.GCompany) As Boolean
        company = GData.GDataProxy.GetCompany(key)
        Return Not company Is Nothing
    End Function

    Public Function GetPriceGroup(ByVal key As GTmpKey, ByRef pg As GTmpPriceGroup) As Boolean
        Dim result As Boolean

        ' A cache hit returns at once. On a miss, a new price group is filled by FindPriceGroup
        ' and cached only if it was found, so a key that fails is looked up again on every call.
        pg = _priceGroupList.FindItem(key.GetKey)
        result = Not pg Is Nothing

        If Not result Then
            pg = New GTmpPriceGroup
            result = GGlobal.GDataGDGlobal_definst.GD.FindPriceGroup(key.GetCompanyCode(), key.GetCode(), pg)
            If result Then
                _priceGroupList.Add(pg, key.GetKey(), Nothing, Nothing)
            End If
        End If

        Return result


    End Function

    Public Function GetSupportedChipTypes(ByVal config As GDta.GConfig) As Integer()
        Dim chiptype As GDta.GSupportedChipType
        ' The array is built once, from the first config passed in. Later calls return that same
        ' array even when given a different config.
        If Not _IsSupportedChipTypesReady Then
            Dim tlistchiptype As New List(Of Integer)

            For Each chiptype In config.SupportedChipTypes
                tlistchiptype.Add(chiptype.ChipTypeCode)
            Next

            _SupportedChipTypes = tlistchiptype.ToArray
            _IsSupportedChipTypesReady = True
        End If

        Return _SupportedChipTypes
    End Function
    Public Function GetCalendar(ByVal key As GTmpKey, ByRef calendar As GData.GCalendar) As Boolean
        ' Always requests the price calendar type, whatever the key refers to.
        calendar = GData.GDataProxy.GetCalendar(key.GetCompanyCode(), key.GetCode(), GData.GDeclaration.ECalendarType.ECATPrice)
        Return Not calendar Is Nothing
    End Function

    Public Function GetPrintingFormat(ByVal key As GTmpKey, ByRef pf As GData.GPrintingFormat) As Boolean
        pf = GData.GDataProxy.GetPrintingFormat(key.GetCompanyCode(), key.GetCode())
        Return Not pf Is Nothing
    End Function

    Public Function GetCustomerType(ByVal key As GTmpKey, ByRef ct As GData.GCustomerType) As Boolean
        ct = GData.GDataProxy.GetCustomerType(key.GetCompanyCode(), key.GetCode())
        Return Not ct Is Nothing
    End Function

    Public Function GetProductType(ByVal key As GTmpKey, ByRef pt As GData.GProductType) As Boolean
        pt = GData.GDataProxy.GetProductType(key.GetCompanyCode(), key.GetCode())
        Return Not pt Is Nothing
    End Function


    Public Function GetUnit(ByVal key As GTmpKeyValidityCategory, ByRef u As GData.GUnit) As Boolean
        u = GData.GDataProxy.GetUnit(key.GetCompanyCode(), key.GetCode())
        Return Not u Is Nothing
    End Function

    Public Function GetValidity(ByVal key As GTmpKeyValidityCategory, ByRef v As GData.GValidity) As Boolean
        ' Usage is passed as a third key part, so the same unit with different usage counts
        ' resolves to different validity records.
        v = GData.GDataProxy.GetValidity(key.GetCompanyCode(), key.GetCode(), key.Usage)
        Return Not v Is Nothing

    End Function

#End Region


End Class
