' Adapts the GDta.GDTAPublisher base class to this library. Log calls are forwarded to the
' GLogMaker held in _LogMaker. Initialisation and catalogue printing are handed to the shared
' methods of GGDTAPublish. LogMakerInit creates the GLogMaker for one web partner code, so it must
' run before any Add method or LogMakerDispose.
Imports GDTAPublish.GDTACommon

Public Class GDTAPublisher
    Inherits GDta.GDTAPublisher

    ''' <summary>
    ''' Created only in LogMakerInit and stays Nothing until then.
    ''' </summary>
    Private _LogMaker As GLogMaker

    Public Sub New()
    End Sub

    Public Overrides Sub AddContractLine(ByVal pc As GDta.GPartnerContract)
        _LogMaker.AddContractLine(pc)
    End Sub

    Public Overrides Sub AddErrorLine(ByVal err As GBasic.GError)
        _LogMaker.AddErrorLine(err)
    End Sub

    Public Overrides Sub AddLine(ByVal message As String)
        _LogMaker.AddLine(message)
    End Sub

    Public Overrides Sub AddLine(ByVal Note As String, ByVal message As String)
        _LogMaker.AddLine(Note, message)
    End Sub

    Public Overrides Sub AddLineResult(ByVal resultOK As Boolean)
        _LogMaker.AddLineResult(resultOK)
    End Sub

    Public Overrides Sub AddTableHead(ByVal webPartner As GDta.GPartner)
        _LogMaker.AddTableHead(webPartner)
    End Sub

    Public Overrides Function GetFilePath(ByVal webPartnerCode As String) As String
        ' Shared call, so it works without LogMakerInit having run.
        Return GLogMaker.GetFilePath(webPartnerCode)
    End Function

    Public Overrides Sub LogMakerDispose()
        _LogMaker.Dispose()
    End Sub

    Public Overrides Sub LogMakerInit(ByVal webPartnerCode As String)
        ' A new instance is made on each call, so each partner code gets its own log maker.
        _LogMaker = New GLogMaker
        _LogMaker.Init(webPartnerCode)
    End Sub

    Public Overrides Function Init() As Boolean
        Return GGDTAPublish.Init()
    End Function

    Public Overrides Function PrintDetailledCatalogue(ByVal ticketCatalogue As GDta.GTicketCatalogue, ByVal Contractor As GDta.GContractor) As Boolean
        Return GGDTAPublish.PrintDetailledCatalogue(ticketCatalogue, Contractor)
    End Function

    Public Overrides Function PrintObjectInLanguage(ByVal ticketCatalogue As GDta.GTicketCatalogue, ByVal Contractor As GDta.GContractor) As Boolean
        Return GGDTAPublish.PrintObjectInLanguage(ticketCatalogue, Contractor)
    End Function

    Public Overrides Function IsLanguageInDTAEnum(ByVal g7LanguageCode As GData.GDeclaration.EListLanguage) As Boolean
        Try
            Dim langCodeEnum As Object
            ' True when LanguageCodeEnum has a member whose name matches the EListLanguage name,
            ' ignoring case. Otherwise Enum.Parse throws and the catch returns False. The parsed
            ' value itself is not used. GGlobal.GetDTALanguageCode does the same name match but
            ' falls back to English instead.
            langCodeEnum = System.Enum.Parse(GetType(LanguageCodeEnum), g7LanguageCode.ToString, True)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
