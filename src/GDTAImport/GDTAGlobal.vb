' Sets up a shared import component and picks localized text for it. Constructing GGDTAImport
' installs fresh shared config and message objects. Init must then succeed before any Connect
' call, because it loads the G7 data layers, reads the ini file and message database, clamps
' SizeFactor, resolves the company, and only then creates the connector. The GGlobal module holds
' the state and services the rest of the component shares. GDTGlobal hands out one shared
' GGDTAImport.
Imports GACDTA
Imports SelraLia
Public Class GGDTAImport
    Public Company As GData.GCompany
    Public [Error] As GBasic.GError
    Public WithEvents Importer As GImporter
    Public WithEvents Exporter As GB2BExporter

    Friend Connector As GConnecter

    ''' <summary>
    ''' Replaces the shared GGlobal.Config and MMessage, so each new instance resets them for every
    ''' user of the module.
    ''' </summary>
    Public Sub New()
        GGlobal.Config = New GBasic.GConfig
        GGlobal.MMessage = New GBasic.GMMessage
        Company = New GData.GCompany
        Importer = New GImporter
        Exporter = New GB2BExporter
    End Sub

    ''' <summary>
    ''' Each step runs only while Res is still True, so the result is False from the first failing
    ''' step on.
    ''' </summary>
    Public Function Init(Optional ByVal CompanyCode As String = "") As Boolean
        Dim Res As Boolean
        Dim InitString As String = ""

        'Initialization of G7 parameters (ConfigFile)
        'connection to the G7 Database not yet established
        'Paths are not available
        Res = GGlobal.MyGdata.GD.Init()
        If Res Then
            Res = GGlobal.MyGSDControl.GGSDC.Init()
        End If
        If Res Then
            GGlobal.Config.Init(GGlobal.MyGbasic.GB.GPath & "\Ini\GDTAImport.ini")
        End If
        'Function to read the configuration information 
        'from the configuration file
        If Res Then
            ' The relative default is joined to G7Path below, giving
            ' G7Path\Message\GMGDTAImport.mdb when the ini has no entry.
            Res = GGlobal.Config.ReadString("Database", "Message", "Message\GMGDTAImport.mdb", InitString, False)
            InitString = GGlobal.MyGbasic.GB.G7Path & "\" & InitString
            If Res Then
                Res = GGlobal.MMessage.Init(InitString)
            End If
            ' Reached when either reading the setting or opening the message database failed.
            If Not Res Then
                GGlobal.MyGbasic.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMMessageError) & " GDTAImport", Me.GetType.Name, Reflection.MethodBase.GetCurrentMethod.Name, "")
            End If
        End If

        If Res Then
            Res = GGlobal.Config.ReadDouble("Parameters", "SizeFactor", 1.28, SizeFactor)
        End If

        ' Runs even when the read was skipped, so the unset value 0 becomes 1.28; 1.6 also falls
        ' back to 1.28, while 1 and 1.5 are kept.
        If SizeFactor > 1.5 Or SizeFactor < 1 Then
            SizeFactor = 1.28
        End If

        [Error] = GGlobal.MyGbasic.GB.Error

        ' The company is the one whose code is handed in, else GData's only one. A code that GData
        ' doesn't hold, or none among several companies, ends with GData's 'Unknown company'.
        If Res And Company?.Code.Value = "" Then
            If CompanyCode = "" AndAlso GGlobal.MyGdata.GD.NumberOfCompany = 1 Then CompanyCode = GGlobal.MyGdata.GD.CompanyCode.Value
            Res = GGlobal.MyGdata.GD.FindCompany(New GBasic.GBString(CompanyCode), Company)
        End If

        ' The connector exists only after a fully successful Init, and the Connect functions below
        ' go through it.
        If Res Then Connector = New GConnecter


        Return Res
    End Function
    Public Function ConnectInventory() As Boolean
        Return Connector.ConnectInventory()
    End Function
    Public Function ConnectContact() As Boolean
        Return Connector.ConnectContact()
    End Function
    Public Function ConnectConfig() As Boolean
        Return Connector.ConnectConfiguration()
    End Function

End Class
Module GGlobal
    ''' <summary>
    ''' Set once by the GDTGlobal constructor and shared by every GDTGlobal.
    ''' </summary>
    Friend GDTAI As GGDTAImport
    Friend MyGbasic As New GBasic.GBGlobal
    Friend MyGdata As New GData.GDGlobal
    Friend MyGSDControl As New GSDControl.GSDGlobal
    Friend MMessage As GBasic.GMMessage
    Friend Config As GBasic.GConfig
    Friend Trace As New SelraLia.GTrace(SelraLia.TraceSourceEnum.gdtaimport)
    Friend SizeFactor As Double
    Friend catalogInfoList As List(Of ContractorCatalogue)
    Friend InvServ As InventoryService.TorvozoInventoryService
    Friend ContactServ As ContactService.TorvozoContactService
    Friend ConfigServ As ConfigurationService.ConfigurationService

    ''' <summary>
    ''' Language GetText prefers when the caller names none.
    ''' </summary>
    Public ContractorLanguage As InventoryService.LanguageCodeEnum = InventoryService.LanguageCodeEnum.EN_US

    ''' <summary>
    ''' Uses the part before the first underscore, so EN_US parses as "EN", case-insensitively; a
    ''' failed parse returns False and leaves g7Lang unchanged.
    ''' </summary>
    Public Function TryGetG7Lang(lang As InventoryService.LanguageCodeEnum, ByRef g7Lang As GData.GDeclaration.EListLanguage) As Boolean
        Dim DTALang = lang.ToString().Split("_"c)
        Try
            g7Lang = [Enum].Parse(GetType(GData.GDeclaration.EListLanguage), DTALang(0), True)
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the first non-empty text in desiredLang, otherwise falls back to the
    ''' ContractorLanguage search below.
    ''' </summary>
    Public Function GetText(ByVal LocTxt As InventoryService.LocalizedText(), ByVal desiredLang As InventoryService.LanguageCodeEnum) As String
        If LocTxt Is Nothing Then
            Return ""
        End If
        For Each ElementTxt As InventoryService.LocalizedText In LocTxt
            If (String.IsNullOrEmpty(ElementTxt.Text)) Then
                Continue For
            End If
            If ElementTxt.LanguageCode = desiredLang Then
                Return ElementTxt.Text
            End If
        Next
        Return GetText(LocTxt)
    End Function
    ''' <summary>
    ''' Tries ContractorLanguage first, then a language matching GData's default language, then the
    ''' first non-empty text; gives "" for Nothing or all-empty input.
    ''' </summary>
    Public Function GetText(ByVal LocTxt As InventoryService.LocalizedText()) As String
        Dim ResTxt As String = String.Empty
        If LocTxt Is Nothing Then
            Return ""
        End If
        For Each ElementTxt As InventoryService.LocalizedText In LocTxt
            If (String.IsNullOrEmpty(ElementTxt.Text)) Then
                Continue For
            End If
            ' Keeps the first non-empty text as the last resort.
            If String.IsNullOrEmpty(ResTxt) Then
                ResTxt = ElementTxt.Text
            End If

            If ElementTxt.LanguageCode = ContractorLanguage Then
                Return ElementTxt.Text
            End If
        Next
        Dim G7Lang As GData.GDeclaration.EListLanguage

        For Each ElementTxt As InventoryService.LocalizedText In LocTxt
            If (String.IsNullOrEmpty(ElementTxt.Text)) Then
                Continue For
            End If
            ' Reset because a failed TryGetG7Lang keeps the previous entry's value, which could
            ' otherwise match the default language.
            G7Lang = 0
            If TryGetG7Lang(ElementTxt.LanguageCode, G7Lang) Then
                If G7Lang = MyGdata.GD.DefaultLanguage Then
                    Return ElementTxt.Text
                End If
            End If
        Next

        Return ResTxt
    End Function

End Module
Public Class GDTGlobal
    Public ReadOnly Property GDTAImp As GGDTAImport
        Get
            Return GGlobal.GDTAI
        End Get
    End Property
    Public Sub New()
        If GGlobal.GDTAI Is Nothing Then GGlobal.GDTAI = New GGDTAImport
    End Sub
End Class
