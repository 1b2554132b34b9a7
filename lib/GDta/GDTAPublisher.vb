''' <summary>
''' The publishing side that a publishing library (GDTAPublish) supplies: its start, the log of a
''' publication run per partner and contract, and the readable reports of a published catalogue.
''' </summary>
Public MustInherit Class GDTAPublisher

    Public MustOverride Function Init() As Boolean
    Public MustOverride Sub LogMakerInit(ByVal webPartnerCode As String)
    Public MustOverride Sub LogMakerDispose()
    Public MustOverride Function GetFilePath(ByVal webPartnerCode As String) As String
    Public MustOverride Sub AddTableHead(ByVal webPartner As GPartner)
    Public MustOverride Sub AddContractLine(ByVal pc As GPartnerContract)
    Public MustOverride Sub AddLine(ByVal message As String)
    Public MustOverride Sub AddLine(ByVal Note As String, ByVal message As String)
    Public MustOverride Sub AddLineResult(ByVal resultOK As Boolean)
    Public MustOverride Sub AddErrorLine(ByVal err As GError)
    Public MustOverride Function PrintDetailledCatalogue(ByVal ticketCatalogue As GTicketCatalogue, ByVal Contractor As GContractor) As Boolean
    Public MustOverride Function PrintObjectInLanguage(ByVal ticketCatalogue As GTicketCatalogue, ByVal Contractor As GContractor) As Boolean
    Public MustOverride Function IsLanguageInDTAEnum(ByVal g7LanguageCode As GData.GDeclaration.EListLanguage) As Boolean

End Class

''' <summary>
''' The publisher of a partner contract's catalogue. Config is the partner booking config of the
''' contract's company; the events tell the progress and the errors of a publication.
''' </summary>
Public MustInherit Class GPublisherBase

    Protected _config As GConfig

    Public Event ErrorEvent(ByVal err As GError)
    Public Event BeforePublishing(ByVal StepCount As Integer)
    Public Event PublishingStep()
    Public Event AfterAllSteps()

    Public Property Config() As GConfig
        Get
            Return _config
        End Get
        Set(ByVal value As GConfig)
            _config = value
        End Set
    End Property

    ''' <summary>
    ''' Publishes the catalogue of pc for the cash desk CashdeskCode; True when it is stored.
    ''' </summary>
    Public MustOverride Function Publish(ByVal CashdeskCode As String, ByVal pc As GPartnerContract) As Boolean

    Protected Sub OnErrorEvent(ByVal err As GError)
        RaiseEvent ErrorEvent(err)
    End Sub

    Protected Sub OnBeforePublishing(ByVal StepCount As Integer)
        RaiseEvent BeforePublishing(StepCount)
    End Sub

    Protected Sub OnPublishingStep()
        RaiseEvent PublishingStep()
    End Sub

    Protected Sub OnAfterAllSteps()
        RaiseEvent AfterAllSteps()
    End Sub

End Class
