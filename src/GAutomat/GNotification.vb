' Wraps data from the configuration service and the permission reader into objects the automat
' exposes: notifications with a localized description, permissions with their reload status, and
' price categories that list their sellable tickets. GetNotificationsAnswer pairs a result code
' with an optional notification array. GPermission tells its parent read view which permission was
' chosen for extension. GPriceCategory turns its stored ticket keys into ticket info on demand,
' through MTicket and GD lookups.
Imports GACDTA.ConfigurationService
Imports GBasic
Imports GData

Public Structure GetNotificationsAnswer
    Private _result As GetNotificationsResult
    Private _notifications As GNotification()

    ''' <summary>
    ''' Notifications stays Nothing, whatever result is passed.
    ''' </summary>
    Friend Sub New(ByVal res As GetNotificationsResult)
        _result = res
        _notifications = Nothing
    End Sub

    ''' <summary>
    ''' Nothing and an empty array both give NoneFound; any element gives OK.
    ''' </summary>
    Friend Sub New(ByVal notificationList As GNotification())
        _notifications = notificationList
        If Not notificationList Is Nothing AndAlso notificationList.Length > 0 Then
            _result = GetNotificationsResult.OK
        Else
            _result = GetNotificationsResult.NoneFound
        End If
    End Sub

    Public ReadOnly Property Result() As GetNotificationsResult
        Get
            Return _result
        End Get
    End Property

    Public ReadOnly Property Notifications() As GNotification()
        Get
            Return _notifications
        End Get
    End Property
End Structure

''' <summary>
''' Sorts by ValidFrom, earliest first, through CompareTo.
''' </summary>
Public Class GNotification
    Implements IComparable(Of GNotification)
    Private _id As String
    Private _name As String
    Private _description As String
    Private _severity As SeverityLevel
    Private _validFrom, _validTo As Date
    Private _recipients As String()

    ''' <summary>
    ''' Copies identity, validity window and recipients, then maps severity HIGH to Error, MED to
    ''' Warn and LOW to Info; any other value keeps the default. Finally it picks the description in
    ''' the machine's language.
    ''' </summary>
    Friend Sub New(ByVal source As Notification, ByVal lang As ELanguageAutomat)
        Dim g7LangCode As ELanguageAutomat
        With source
            _id = .Id
            _name = .Name
            _validFrom = .ValidFrom
            _validTo = .ValidTo
            _recipients = .Recipients
        End With
        Select Case source.Severity
            Case SeverityTypeEnum.HIGH
                _severity = SeverityLevel.Error
            Case SeverityTypeEnum.LOW
                _severity = SeverityLevel.Info
            Case SeverityTypeEnum.MED
                _severity = SeverityLevel.Warn
        End Select
        ' No descriptions give an empty string; otherwise the first text whose language maps to
        ' lang wins.
        If source.Description Is Nothing OrElse source.Description.Length = 0 Then
            _description = [String].Empty
        Else
            For Each content As LocalizedText In source.Description
                If TryGetG7Lang(content.LanguageCode, g7LangCode) AndAlso g7LangCode = lang Then
                    _description = content.Text
                    Exit For
                End If
            Next
            ' A matching text that is itself empty also ends up here, as does a list where no
            ' language matched.
            If String.IsNullOrEmpty(_description) Then
                ' If no translation exists for machine's language (e.g. it or es) prefer the first one available
                _description = source.Description(0).Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the part of the enum name before the first underscore and parses it case-insensitively
    ''' as an ELanguageAutomat, so a name such as AB_CD is tried as AB. An unknown prefix makes
    ''' Parse throw, which is reported as False with g7Lang left untouched.
    ''' </summary>
    Private Shared Function TryGetG7Lang(ByVal lang As LanguageCodeEnum, ByRef g7Lang As ELanguageAutomat) As Boolean
        Dim enumCode As [String] = lang.ToString()
        Dim splitted As String() = enumCode.Split("_"c)
        Try
            g7Lang = CType([Enum].Parse(GetType(ELanguageAutomat), splitted(0), True), ELanguageAutomat)
            Return True
        Catch
            Return False
        End Try
    End Function

    Public ReadOnly Property Id() As String
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property

    Public ReadOnly Property Severity() As SeverityLevel
        Get
            Return _severity
        End Get
    End Property

    Public ReadOnly Property ValidFrom() As Date
        Get
            Return _validFrom
        End Get
    End Property

    Public ReadOnly Property ValidTo() As Date
        Get
            Return _validTo
        End Get
    End Property

    Public ReadOnly Property Recipients() As String()
        Get
            Return _recipients
        End Get
    End Property

    Public Function CompareTo(ByVal other As GNotification) As Integer Implements IComparable(Of GNotification).CompareTo
        ' Order by ValidFrom property
        Return ValidFrom.CompareTo(other.ValidFrom)
    End Function
End Class

''' <summary>
''' Wraps one permission read from a keycard and tracks whether it can be extended;
''' SelectToBeExtended records the chosen permission on the parent view.
''' </summary>
Public Class GPermission
    Friend PermissionView As GSDControl.PermissionView

    Private _pReloadStatus As PReloadStatusEnum

    Friend collExtTicketCodes As New GCollectionString
    Private _parent As ReadKCView

    Friend Property PReloadStatus() As GAutomat.PReloadStatusEnum
        Get
            Return _pReloadStatus
        End Get
        Set(ByVal value As PReloadStatusEnum)
            _pReloadStatus = value
        End Set
    End Property

    ''' <summary>
    ''' The status is fixed here from the check time. A permission not valid at that time gives
    ''' NoLongerValid; otherwise a reloadable permission gives CanExtend only while bUseReload is
    ''' set, and every other case gives CannotExtend.
    ''' </summary>
    Friend Sub New(ByVal permView As GSDControl.PermissionView, ByVal parentView As ReadKCView, ByVal datetimeCheckValid As Date)
        Me.PermissionView = permView
        Me._parent = parentView

        If Not permView.IsValid(datetimeCheckValid) Then
            Me.PReloadStatus = PReloadStatusEnum.NoLongerValid

        ElseIf permView.IsReloadable And bUseReload Then
            Me.PReloadStatus = PReloadStatusEnum.CanExtend
        Else
            Me.PReloadStatus = PReloadStatusEnum.CannotExtend
        End If
    End Sub

    Friend ReadOnly Property Parent() As ReadKCView
        Get
            Return _parent
        End Get
    End Property

    ''' <summary>
    ''' Only a CanExtend permission can be selected; it then replaces whatever the parent view held
    ''' as the permission to extend.
    ''' </summary>
    Public Function SelectToBeExtended() As Boolean

        If Me.PReloadStatus <> PReloadStatusEnum.CanExtend Then
            SelectToBeExtended = False
        Else
            Parent.PermissionToBeExtended = Me
            SelectToBeExtended = True
        End If
    End Function

    Public ReadOnly Property bExtensionOK() As Boolean
        Get
            bExtensionOK = (Me.PReloadStatus = PReloadStatusEnum.CanExtend)
        End Get
    End Property

    Public ReadOnly Property IsAlreadyUsed As Boolean
        Get
            Return PermissionView.IsAlreadyUsed
        End Get
    End Property

    Public ReadOnly Property IsDeposit As Boolean
        Get
            Return PermissionView.IsDeposit
        End Get
    End Property

    Public ReadOnly Property IsCapableLastUse As Boolean
        Get
            Return PermissionView.IsCapableLastUse
        End Get
    End Property

    Public ReadOnly Property LastUseDate As Date
        Get
            Return PermissionView.LastUseDate
        End Get
    End Property

    Public ReadOnly Property CashDeskCode As String
        Get
            Return PermissionView.CashDeskCode
        End Get
    End Property

    Public ReadOnly Property EndValidity As Date
        Get
            Return PermissionView.EndValidityDate
        End Get
    End Property

    Public ReadOnly Property TicketNumber As Integer
        Get
            Return PermissionView.TicketNumber
        End Get
    End Property

    Public ReadOnly Property TicketCode() As String
        Get
            Return PermissionView.TicketCode
        End Get
    End Property

    Public ReadOnly Property TicketUsage() As Short
        Get
            Return PermissionView.TicketUsage
        End Get
    End Property

    ''' <summary>
    ''' Prefers the ticket's localized label, with '|' handled as in MTicket.FindILabel, when the
    ''' code and usage resolve to a ticket of the company; otherwise falls back to the permission
    ''' view's own label.
    ''' </summary>
    Public ReadOnly Property TicketLabel() As String
        Get
            Dim t As GTicket = New GTicket
            If Not String.IsNullOrEmpty(TicketCode) AndAlso GD.FindTicketWithoutKey(UI.CompanyCode, New GBString(TicketCode), TicketUsage, t) Then
                Return MTicket.FindILabel(GGlobal.CurrentLanguage, t)
            Else
                Return PermissionView.Label
            End If
        End Get
    End Property

    ''' <summary>
    ''' Copies each display property into a DisplayProperty of this class; a view with no properties
    ''' gives an empty array, not Nothing.
    ''' </summary>
    Public Function GetDisplayProperties() As DisplayProperty()
        Dim collDP As New List(Of DisplayProperty)

        If PermissionView.GetDisplayProperties Is Nothing Then Return collDP.ToArray

        For Each dp As GSDControl.PermissionView.DisplayProperty In PermissionView.GetDisplayProperties
            collDP.Add(New DisplayProperty(dp))
        Next
        Return collDP.ToArray

    End Function

    Public Structure DisplayProperty
        Private _name As String
        Private _value As String

        Friend Sub New(ByVal prop As GSDControl.PermissionView.DisplayProperty)
            _name = prop.Name
            _value = prop.Value
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Value() As String
            Get
                Return _value
            End Get
        End Property

    End Structure

    Public Overrides Function ToString() As String
        ' Nothing when no permission view is held.
        If PermissionView Is Nothing Then Return Nothing
        Return PermissionView.Label
    End Function
End Class

''' <summary>
''' One price group offered in a context, with its sellable tickets stored as code-plus-usage keys,
''' as built by MTicket.LoadTickets.
''' </summary>
Public Class GPriceCategory
    Private _context As EContext
    Private _kcview As ReadKCView
    Private _priceGroup As GPriceGroup
    Private _tickets As GCollectionString

    ''' <summary>
    ''' Loads the group's tickets immediately; a failed load leaves an empty collection, so the
    ''' category shows no products.
    ''' </summary>
    Friend Sub New(ByVal ctx As EContext, ByVal readView As ReadKCView, ByVal priceGroup As GPriceGroup)
        Me._context = ctx
        Me._kcview = readView
        Me._priceGroup = priceGroup
        Me._tickets = New GCollectionString
        If Not GGlobal.MTicket.LoadTickets(_priceGroup, _tickets) Then
            _tickets = New GCollectionString
        End If
    End Sub

    ''' <summary>
    ''' Uses the given ticket collection as is; Nothing is tolerated by GetProductsCount and
    ''' GetProduct.
    ''' </summary>
    Friend Sub New(ByVal ctx As EContext, ByVal readView As ReadKCView, ByVal priceGroup As GPriceGroup, ByVal tickets As GCollectionString)

        Me._context = ctx
        Me._kcview = readView

        Me._priceGroup = priceGroup

        Me._tickets = tickets
    End Sub

    ''' <summary>
    ''' Extension and pay-later contexts count only when the read view has a data carrier, reload
    ''' always counts, and any other context gives False.
    ''' </summary>
    Friend ReadOnly Property IsReloadExtensionPayLater() As Boolean
        Get
            Select Case _context
                Case EContext.EContextExtension, EContext.EContextPayLater
                    If _kcview.ReadStatus.DataCarrier IsNot Nothing Then Return True
                Case EContext.EContextReload
                    Return True
            End Select
            Return False
        End Get
    End Property

    Friend ReadOnly Property KCView() As ReadKCView
        Get
            Return _kcview
        End Get
    End Property

    Public ReadOnly Property Context() As GDeclaration.EContext
        Get
            Return _context
        End Get
    End Property

    Public ReadOnly Property Code() As String
        Get
            Return _priceGroup.Code.Value
        End Get
    End Property

    Public ReadOnly Property CompanyCode() As String
        Get
            Return _priceGroup.CompanyCode.Value
        End Get
    End Property

    Public ReadOnly Property Label() As String
        Get
            Return _priceGroup.Label.Value
        End Get
    End Property

    Public ReadOnly Property SortOrder() As Long
        Get
            Return _priceGroup.SortOrder
        End Get
    End Property

    Public Function FindILabel(ByVal lang As ELanguageAutomat) As String
        ' Uses the best group label for the language, with no '|' replacement, unlike the ticket
        ' label.
        Return GPriceGroup.FindBestLabel(_priceGroup, GGlobal.ConvertLanguageToGData(lang)).Label
    End Function

    Public Function GetProductsCount() As Integer
        If _tickets Is Nothing Then Return 0
        Return _tickets.Count
    End Function

    ''' <summary>
    ''' index is zero-based while the collection is one-based, so index 0 reads item 1. An index out
    ''' of range, a ticket not found in the price group, or a failed Init each return Nothing after
    ''' logging or tracing.
    ''' </summary>
    Public Function GetProduct(ByVal index As Integer) As GTicketInfo
        If _tickets Is Nothing Then Return Nothing
        Dim TickKey As String
        Try
            TickKey = _tickets.Item(index + 1)
        Catch ex As Exception
            LogError("GPriceCategory.GetProduct - Index out of range: " & index)
            Return Nothing
        End Try

        ' recupero il ticketCode di quella posizione
        Dim ts As New GTicketCodeUsage("", TickKey)
        ' The key is split back into the ticket code and the usage it was built from.
        Dim TicketCode As New GBString
        TicketCode.Value = ts.Code
        Dim Usage As Short = ts.Usage
        ts = Nothing
        'effettuo i controlli
        Dim myTicket As New GTicket
        If (Not GD.FindTicketWithoutKeyInPG(_priceGroup.CompanyCode, _priceGroup.Code, UI.CompanyCode, TicketCode, Usage, myTicket)) Then
            Dim s As String = "<" & _priceGroup.Code.Value & "> <" & TickKey & ">"
            LogGError("Error FindTicketWithoutKeyInPG " & s)
            Return Nothing
        End If
        Dim tci As GTicketInfo = New GTicketInfo(Me, _priceGroup, myTicket, Usage)
        ' The trace shows index against the last valid index, for example 0/4 for five tickets.
        Dim traceMsg As String = String.Format("GetProduct {0}/{1} - {2} - {3}", index, _tickets.Count - 1, Context.ToString(), tci.PriceGroupTicketId)
        If Not tci.Init() Then
            Trace(SelraLia.TraceLevel.Info, traceMsg & " : ERROR " & GetLastError())
            Return Nothing
        End If
        Trace(SelraLia.TraceLevel.Info, traceMsg & " OK")
        Return tci
    End Function

    Public Overrides Function ToString() As String
        Return Label
    End Function
End Class
