Option Strict On
Option Explicit On

Imports Torvozo.CashDeskServices
Imports Torvozo.Services

''' <summary>
''' This class controls, limits and modifies the behaviour of the Torvozo.CashDeskServices.ProductOperationService
''' according to the needs of the system.
''' The default implementation of all operations in the service will be called in the end to do general checks and initializations.
''' 
''' The Xxx-Coded section are used to generated the method Xxxxx.
''' If the section is not necessary delete it!
''' If the method is allowed, disable the error generation.
''' If the method should do more we have to alter it in a partial class of Torvozo.CashDeskServices 
''' with the name of the method!
''' </summary>
''' <remarks></remarks>
Public Class GProductOperationService
    Inherits ProductOperationService
    '****************************************************************************************************
    'message Section

    Private Enum LocalizationEnum
        FunctionNotAllowed = 0
    End Enum

    Private Const _cLocalizationDomain As Integer = 0 'Namespace GDTAServices
    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        'return the Message for the localizationNumber
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
    End Function
    '********************************************************************************************************************************
    'Singleton-Realisierung
    Private Shared _myInstance As GProductOperationService
    '********************************************************************************************************************************
    Private Sub New()
        MyBase.New()
    End Sub
    '********************************************************************************************************************************
    'Singleton-Interface - Use this interface to access Me or other Members of the Instance
    Public Shared ReadOnly Property MyInstance() As GProductOperationService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GProductOperationService()
            End If
            Return _myInstance
        End Get
    End Property
    '********************************************************************************************************************************
#Region "GetProductRight"
    Public Overrides Function GetProductRight(ByVal login As Torvozo.CashDeskServices.LoginView, ByVal shift As ShiftView, ByVal transaction As TransactionView, ByVal productOperation As ProductOperationView, ByVal [function] As ProductFunctionEnum) As ValidationView
        ' -- Coded by Codebeautifier - Do not edit with disabling of code modification protection -- >>>
        '<CBCodeProtection:Activated>
        'Code generation and pre- and post-method CodePoints<-Tag is not allowed here; for use in pre/post only
        If [function] = ProductFunctionEnum.IsOpen Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.FunctionNotAllowed) & " " & [function].ToString())
        End If
        Return Nothing
        '<CBCodeProtection:Deactivated>
        ' <<< Coded by Codebeautifier - Do not edit with disabling of code modification protection --
    End Function
#End Region
    '********************************************************************************************************************************
#Region "SetProductUnitPrice"
    Public Overrides Function SetProductUnitPrice(login As Torvozo.CashDeskServices.LoginView, shift As ShiftView, transaction As TransactionView, ByVal productOperation As ProductOperationView) As ValidationView
        ' -- Coded by Codebeautifier - Do not edit with disabling of code modification protection -- >>>
        '<CBCodeProtection:Activated>
        'Code generation and pre- and post-method CodePoints<-Tag is not allowed here; for use in pre/post only
        Try
            logFile.LogSection("SetProductUnitPrice: Start")
            lastPriceRule = Nothing
            If String.IsNullOrEmpty(MapperModule.getProductID(productOperation)) Then
                logFile.Log(SelraLia.TraceLevel.Info, "Product is not a DTA product: return inventory price")
                Return MyBase.SetProductUnitPrice(login, shift, transaction, productOperation)
            End If
            If productOperation.ValidityStartDate = Today Then
                productOperation.ValidityStartDate = productOperation.ValidityStartDate + Now.TimeOfDay ' add time to date for webservice
            End If

            productOperation.UnitPrice = GetDTAUnitPrice(productOperation)
        Catch ex As Exception
            If MapperModule.getProductObjectType(productOperation) <> GACDTA.GAccessControlDTA.ProductObjectTypeEnum.Revenue_StandardProduct Then
                logFile.LogChapter("SetProductUnitPrice: Error")
                logFile.Log(SelraLia.TraceLevel.Error, ex.ToString)
                productOperation.UnitPrice = 0
                productOperation.NoUnitPrice = True
                logFile.LogSection("SetProductUnitPrice: End")
                Return New ValidationView(False)
            End If
            logFile.LogChapter("SetProductUnitPrice: Error")
            logFile.Log(SelraLia.TraceLevel.Error, ex.ToString)
            productOperation.UnitPrice = 0
            productOperation.NoUnitPrice = True
            logFile.LogSection("SetProductUnitPrice: End")
            Return New ValidationView(False)
        End Try
        logFile.LogSection("SetProductUnitPrice: End")
        Return New ValidationView(True)
        '<CBCodeProtection:Deactivated>
        ' <<< Coded by Codebeautifier - Do not edit with disabling of code modification protection --
    End Function

    Private Function IsPackageItem(ByVal Id As String) As Boolean
        If (GBasic.GGBasic.IsParentChildId(Id)) Then
            Dim parentCode As GBasic.GBString = GBasic.GGBasic.GetParentCodeFromId(Id)
            If (String.IsNullOrEmpty(parentCode.Value)) Then
                Return False
            End If
            Dim parent As New GBasic.GTicketCodeUsage(GBasic.GGBasic.GetParentCompanyCodeFromId(Id).Value, parentCode.Value, GBasic.GGBasic.GetParentValidityUnitFromId(Id))
            Return GACDTA.GDataProxy.GetProductObjectType(parent) = GACDTA.GAccessControlDTA.ProductObjectTypeEnum.Revenue_StandardProduct
        End If
        Return False
    End Function

    Private Function GetDTAUnitPrice(ByVal productOperation As ProductOperationView) As Decimal
        logFile.LogChapter("CalculatePrice Request")
        Dim request As GWSDTACommon.CalculatePriceRequest = GetCalculatePriceRequest(productOperation)
        logFile.Log(SelraLia.TraceLevel.Info, request)

        logFile.LogChapter("CalculatePrice Response")
        Dim startTime As DateTime = Now
        Dim response As GWSDTACommon.CalculatePriceResponse = GACDTA.GAccessControlDTA.GetInventoryService().CalculatePrice(request)
        logFile.Log(SelraLia.TraceLevel.Info, response, startTime)
        If (Not response.CalculatedPrice.Attributes Is Nothing) AndAlso (response.CalculatedPrice.Attributes.Length > 0) Then
            For Each attrib As GWSDTACommon.Attribute In response.CalculatedPrice.Attributes
                GTransactionService.storeAttrib(attrib, productOperation)
            Next
        End If
        lastPriceRule = response.CalculatedPrice.BestPriceRule
        Return response.CalculatedPrice.BestPrice.Amount
    End Function

    Private Function GetInventoryUnitPrice(ByVal productOperation As ProductOperationView) As Decimal
        Dim priceGroup As GData.GPriceGroup = GData.GDataProxy.GetPriceGroup(productOperation.PriceCategoryId)
        If priceGroup Is Nothing Then
            Throw New Exception("PriceGroup not found")
        End If
        Dim myTicket As GData.GTicket = GData.GDataProxy.GetTicket(productOperation.PriceCategoryId, productOperation.ProductId)
        If myTicket Is Nothing Then
            Throw New Exception("Ticket not found")
        End If
        Dim myCurrency As GData.GCurrency = GData.GDataProxy.GetCurrency(productOperation.CurrencyId)
        If myCurrency Is Nothing Then
            Throw New Exception("Currency not found")
        End If
        Dim Price As New GBasic.GBDouble()
        If Not priceGroup.FindPriceWithDate(myTicket, GBasic.GGBasic.GetValidityUnitFromId(productOperation.ProductId), myCurrency.Code, New GBasic.GBDate(productOperation.ValidityStartDate), Price, False) Then
            Throw New Exception("No price found")
        End If
        Return CDec(Price.Value)
    End Function

    Private Function GetCalculatePriceRequest(ByVal productOperation As ProductOperationView) As GWSDTACommon.CalculatePriceRequest
        ' -- Coded by Codebeautifier - Do not edit with disabling of code modification protection -- >>>
        '<CBCodeProtection:Activated>
        'Important note
        'You have to implement getCalculatePriceRequestXxxx where Xxxx is exchanged with the name of the method!

        'Code generation and pre- and post-method CodePoints<-Tag is not allowed here; for use in pre/post only

        Dim nResult As New GWSDTACommon.CalculatePriceRequest()
        Dim dtaItem As Boolean = MapperModule.getProductObjectType(productOperation) = GACDTA.GAccessControlDTA.ProductObjectTypeEnum.DTA_Product
        With nResult
            ' ProductId is mandatory
            .ProductId = MapperModule.getProductID(productOperation)
            ' PriceCategoryId is mandatory, use customer price group in case pricing with guest price group is enabled
            ' in first case.
            .PriceCategoryId = MapperModule.getPriceCategoryId(productOperation)
            ' ConsumerCategoryId is mandatory, represents mainly customer card type
            .ConsumerCategoryId = MapperModule.getConsumerCategoryId(productOperation)
            ' CurrencyCode is optional and should be disabled! Simply do not set this optional field!
            ' Is mostly carfully checked in web server -- leads to compatibility problems with other databases!
            .CurrencyCode = MapperModule.getCurrencyCode(productOperation)
            ' DepotTicket is optional, if it is not set in DTA it will not be considered by pricing while mapper is responsible 
            ' to hide DepotTicket in DTA and only DepotCustomer if applicable.
            .DepotTicket = productOperation.Deposit And MapperModule.isDepotAllowed(productOperation) And Not (dtaItem)
            ' ValidityStart is optional, if it is not set in DTA it is assumed that validation only considers today prices in webserver.
            .ValidityStart = productOperation.ValidityStartDate.ToUniversalTime
            .ValidityStartSpecified = True

            ' we persist order date in web server for curiosity -- actually it is a relict of DTA from earlier days
            ' lets simply fill it to avoid unneccessary faults
            .OrderDate = Now.ToUniversalTime
            .OrderDateSpecified = True
            ' set delivery technologu not needed if no correct entry in GDTADeliveryTechnology table!

            ' set the shop order item if applicable
            .Item = GetValueForPrice(productOperation)
            ' Parent Child products are mapped as follows:
            If GBasic.GGBasic.IsParentChildId(productOperation.ProductId) Then
                If IsPackageItem(productOperation.ProductId) Then
                    'Millionenpaket
                    .PackageItemOfId = MapperModule.getParentProductID(productOperation)
                Else
                    'Zusatzprodukt 
                    .AdditionalProductItemOfId = MapperModule.getParentProductID(productOperation)
                End If

                .Quantity = CULng(productOperation.QuantityPerMainProduct)

            Else
                'Ausser bei Parent Child Produkten den Preis mal der Anzahl berechnen
                .Quantity = CULng(productOperation.Quantity)


            End If

            ' quantity is always set actually
            .QuantitySpecified = True
        End With
        Return nResult
        '<CBCodeProtection:Deactivated>
        ' <<< Coded by Codebeautifier - Do not edit with disabling of code modification protection --
    End Function

    Private Function GetValueForPrice(ByVal productOperation As ProductOperationView) As GWSDTACommon.Value
        'Punkte in inventory speichern. Erstes gefundenes More Info mit dem Label PUNKTE wird verwendet.
        Dim dtaItemTicket As GData.GTicket = GData.GDataProxy.GetTicket(productOperation.PriceCategoryId, productOperation.ProductId)
        If dtaItemTicket Is Nothing Then
            Return Nothing
        End If
        Dim myMoreInfo As New GData.GMoreInfo
        Dim myIsPrintMoreInfo As New GBasic.GBBoolean
        Dim myIsVisibleMoreInfo As New GBasic.GBBoolean
        Dim myIsEventMoreInfo As New GBasic.GBBoolean
        Dim myDayTypeDateFrom As New GBasic.GBDate
        Dim myDayTypeDateTo As New GBasic.GBDate
        Dim myMoreInfoTypeID As Short

        Dim mySortOrderMoreInfo As Short

        Dim hasPUNKTE As Boolean = False
        Dim loop1 As Boolean = dtaItemTicket.FindFirstLinkMoreInfo(myMoreInfo, myIsPrintMoreInfo, myIsVisibleMoreInfo, myDayTypeDateFrom, myDayTypeDateTo, myMoreInfoTypeID, mySortOrderMoreInfo, myIsEventMoreInfo)
        Dim nPUNKTE As Integer

        While loop1
            If myMoreInfo.Label.Value.ToUpper = "PUNKTE" Then
                If (Not String.IsNullOrEmpty(myMoreInfo.DefaultValue.Value)) AndAlso IsNumeric(myMoreInfo.DefaultValue.Value) Then
                    nPUNKTE = CInt(myMoreInfo.DefaultValue.Value)
                    hasPUNKTE = True
                End If
            End If
            loop1 = dtaItemTicket.FindNextLinkMoreInfo(myMoreInfo, myIsPrintMoreInfo, myIsVisibleMoreInfo, myDayTypeDateFrom, myDayTypeDateTo, myMoreInfoTypeID, mySortOrderMoreInfo, myIsEventMoreInfo)
        End While

        If hasPUNKTE Then
            Dim nResult As New GWSDTACommon.Value()
            nResult.Unit = GWSDTACommon.ValueUnitEnum.Point
            If productOperation.VariableValue <> 0 Then
                nResult.Amount = productOperation.VariableValue
            Else
                nResult.Amount = nPUNKTE
            End If
            Return nResult
        Else
            Return Nothing
        End If
    End Function

#End Region
End Class
