''' <summary>
''' A paper source of a printer (stack, front slot, contactless antenna, folder) and the media kinds
''' it takes. Only the shared instances below exist; Value is the number stored in GDevice.ini.
''' </summary>
Public Class PrinterSource

    Private ReadOnly _value As GDeclaration.EPaperSource
    Private ReadOnly _kinds As GDeclaration.MediaKindEnum()

    Private Sub New(ByVal value As GDeclaration.EPaperSource, ByVal ParamArray kinds As GDeclaration.MediaKindEnum())
        _value = value
        _kinds = kinds
    End Sub

    Public ReadOnly Property Value() As GDeclaration.EPaperSource
        Get
            Return _value
        End Get
    End Property

    Public ReadOnly Property IsPaper() As Boolean
        Get
            Return Array.IndexOf(_kinds, GDeclaration.MediaKindEnum.Paper) >= 0 AndAlso _kinds.Length = 1
        End Get
    End Property

    ''' <summary>
    ''' True for the sources that take keycards or key tickets, all of them read and written
    ''' without contact.
    ''' </summary>
    Public ReadOnly Property IsKeycardOrKeyTicket() As Boolean
        Get
            Return Not IsPaper AndAlso _value <> GDeclaration.EPaperSource.EPSDisk AndAlso _kinds.Length > 0
        End Get
    End Property

    Public ReadOnly Property IsContactless() As Boolean
        Get
            Return IsKeycardOrKeyTicket
        End Get
    End Property

    ''' <summary>
    ''' Only the external antenna takes Swatch gloves.
    ''' </summary>
    Public ReadOnly Property IsSwatchGloves() As Boolean
        Get
            Return Array.IndexOf(_kinds, GDeclaration.MediaKindEnum.SwatchGloves) >= 0
        End Get
    End Property

    ''' <summary>
    ''' A kind of Nothing fits no source.
    ''' </summary>
    Public Function IsMediaKindCompatible(ByVal kind As MediaKind) As Boolean
        If kind Is Nothing Then Return False
        Return Array.IndexOf(_kinds, kind.Value) >= 0
    End Function

    ''' <summary>
    ''' The number of the source, as written in GDevice.ini.
    ''' </summary>
    Public Function ToSQL() As String
        Return CInt(_value).ToString
    End Function

    ''' <summary>
    ''' The label of message section 12, keyed by the source number.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return GGlobal.MMessage.FindMessage(12, CInt(_value))
    End Function

#Region "Static"
    Private Shared ReadOnly PaperKind As GDeclaration.MediaKindEnum() = {GDeclaration.MediaKindEnum.Paper}
    Private Shared ReadOnly CardKinds As GDeclaration.MediaKindEnum() = {GDeclaration.MediaKindEnum.Keycard, GDeclaration.MediaKindEnum.KeyTicket}

    Public Shared ReadOnly None As New PrinterSource(GDeclaration.EPaperSource.EPSNone)
    Public Shared ReadOnly Paper As New PrinterSource(GDeclaration.EPaperSource.EPSPaper, PaperKind)
    Public Shared ReadOnly FrontPaper As New PrinterSource(GDeclaration.EPaperSource.EPSFrontPaper, PaperKind)
    Public Shared ReadOnly PaperBack As New PrinterSource(GDeclaration.EPaperSource.EPSPaperBack, PaperKind)
    Public Shared ReadOnly PaperStack1 As New PrinterSource(GDeclaration.EPaperSource.EPSPaperStack1, PaperKind)
    Public Shared ReadOnly PaperStack2 As New PrinterSource(GDeclaration.EPaperSource.EPSPaperStack2, PaperKind)
    Public Shared ReadOnly PaperStack3 As New PrinterSource(GDeclaration.EPaperSource.EPSPaperStack3, PaperKind)
    Public Shared ReadOnly PaperStack1_2 As New PrinterSource(GDeclaration.EPaperSource.EPSPaperStack1_2, PaperKind)
    Public Shared ReadOnly PaperStack1_3 As New PrinterSource(GDeclaration.EPaperSource.EPSPaperStack1_3, PaperKind)
    Public Shared ReadOnly PaperStack2_3 As New PrinterSource(GDeclaration.EPaperSource.EPSPaperStack2_3, PaperKind)
    Public Shared ReadOnly PaperStack1_2_3 As New PrinterSource(GDeclaration.EPaperSource.EPSPaperStack1_2_3, PaperKind)
    Public Shared ReadOnly Paper1 As New PrinterSource(GDeclaration.EPaperSource.EPSPaper1, PaperKind)
    Public Shared ReadOnly Paper2 As New PrinterSource(GDeclaration.EPaperSource.EPSPaper2, PaperKind)
    Public Shared ReadOnly KeyCardStack As New PrinterSource(GDeclaration.EPaperSource.EPSKeyCardStack, CardKinds)
    Public Shared ReadOnly FrontKeyCard As New PrinterSource(GDeclaration.EPaperSource.EPSFrontKeyCard, CardKinds)
    Public Shared ReadOnly KeyCardStack1 As New PrinterSource(GDeclaration.EPaperSource.EPSKeyCardStack1, CardKinds)
    Public Shared ReadOnly KeyCardStack2 As New PrinterSource(GDeclaration.EPaperSource.EPSKeyCardStack2, CardKinds)
    Public Shared ReadOnly KeycardStack3 As New PrinterSource(GDeclaration.EPaperSource.EPSKeycardStack3, CardKinds)
    Public Shared ReadOnly KeyCardStack1_2 As New PrinterSource(GDeclaration.EPaperSource.EPSKeyCardStack1_2, CardKinds)
    Public Shared ReadOnly KeyCardStack1_3 As New PrinterSource(GDeclaration.EPaperSource.EPSKeyCardStack1_3, CardKinds)
    Public Shared ReadOnly KeyCardStack2_3 As New PrinterSource(GDeclaration.EPaperSource.EPSKeyCardStack2_3, CardKinds)
    Public Shared ReadOnly KeyCardStack1_2_3 As New PrinterSource(GDeclaration.EPaperSource.EPSKeyCardStack1_2_3, CardKinds)
    Public Shared ReadOnly OnitContactLess As New PrinterSource(GDeclaration.EPaperSource.EPSOnitContactLess, GDeclaration.MediaKindEnum.Keycard, GDeclaration.MediaKindEnum.KeyTicket, GDeclaration.MediaKindEnum.SwatchGloves)
    Public Shared ReadOnly KeyTicketFanfold1 As New PrinterSource(GDeclaration.EPaperSource.EPSKeyTicketFanfold1, GDeclaration.MediaKindEnum.KeyTicket)
    Public Shared ReadOnly Disk As New PrinterSource(GDeclaration.EPaperSource.EPSDisk, GDeclaration.MediaKindEnum.Paper, GDeclaration.MediaKindEnum.Keycard, GDeclaration.MediaKindEnum.KeyTicket, GDeclaration.MediaKindEnum.SwatchGloves)

    ''' <summary>
    ''' Shared fields are initialized in textual order, so this array must stay below the instances.
    ''' </summary>
    Private Shared ReadOnly _all As PrinterSource() = {None, Paper, FrontPaper, PaperBack, PaperStack1, PaperStack2, PaperStack3, PaperStack1_2, PaperStack1_3, PaperStack2_3, PaperStack1_2_3, Paper1, Paper2, KeyCardStack, FrontKeyCard, KeyCardStack1, KeyCardStack2, KeycardStack3, KeyCardStack1_2, KeyCardStack1_3, KeyCardStack2_3, KeyCardStack1_2_3, OnitContactLess, KeyTicketFanfold1, Disk}

    ''' <summary>
    ''' Returns Nothing for a number that is no source.
    ''' </summary>
    Public Shared Function GetKnownPrinterSource(ByVal value As GDeclaration.EPaperSource) As PrinterSource
        For Each item In _all
            If item.Value = value Then Return item
        Next
        Return Nothing
    End Function

    Public Shared Function IsPrinterSourcePaper(ByVal value As GDeclaration.EPaperSource) As Boolean
        Dim source = GetKnownPrinterSource(value)
        Return source IsNot Nothing AndAlso source.IsPaper
    End Function

    Public Shared Function IsPrinterSourceContactless(ByVal value As GDeclaration.EPaperSource) As Boolean
        Dim source = GetKnownPrinterSource(value)
        Return source IsNot Nothing AndAlso source.IsContactless
    End Function
#End Region

End Class
