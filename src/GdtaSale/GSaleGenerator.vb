' Builds sale data for one company code: the constructor loads that company's configuration, opens
' a timestamped history log and sets up an empty B2B order summary keyed by string. The shared
' helpers work out validity dates. CalcEndValidityDate picks a rule from the ticket's validity
' mode and passes unit-based durations to CalcDate, which rounds every result to the last second
' of its day. GetSaleTimeLimit turns a time of day into the most recent matching moment, and
' TestCompanyRight checks one right on the stored company.
Imports GBasic
Imports GData
Imports System.Collections.Generic
Imports GDta

Partial Public Class GSaleGenerator
    Public Event MessageEvent As MessageEventEventHandler
    Public Event CashStateEvent As CashStateEventEventHandler
    Public Event ErrorEvent As ErrorEventEventHandler
    Public Event StartCashStateEvent As StartCashStateEventEventHandler
    Public Event ProgressEvent As ProgressEventEventHandler
    Public Event OrderItemErrorEvent As OrderItemErrorEventEventHandler

    Private MilesLoyaltyAllowed As Boolean
    Private CompanyCode As New GBasic.GBString
    Private DTAConfig As GDta.GConfig
    ''' <summary>
    ''' Set from the constructor's all argument.
    ''' </summary>
    Private TakeAll As Boolean
    Private B2B_OrdersSummary As Dictionary(Of String, IntegrationB2B)
    Private _separator As String = String.Empty
    Private _wrongSep As String = String.Empty
    Private LinkedTicketsProperties As New GBasic.GGenericCollection(Of Boolean)
    Private ColMainOrder As GDta.GCollectionGOrderItem
    Private scashinternalref As String
    Private CurrentPartnerContract As GDta.GPartnerContract
    Private CurrentPartner As GDta.GPartner

    ''' <summary>
    ''' Only the value of CompanyCode is copied into this instance's own GBString, so later changes
    ''' to the caller's object do not reach it.
    ''' </summary>
    Public Sub New(ByVal CompanyCode As GBasic.GBString, ByVal all As Boolean)
        Me.CompanyCode.Value = CompanyCode.Value
        Me.DTAConfig = New GDta.GConfig(CompanyCode.Value)
        HistoryLog = New GBasic.GLogFile
        ' Each run writes to a folder named by the current minute plus a fixed "00", so runs
        ' started in the same minute share one log path.
        HistoryLog.Init(GBasicGBGlobal_definst.GB.GPath & "\History\Guidta\" & System.DateTime.Now.ToString("yyyyMMddHHmm") & "00\log.txt")
        HistoryLog.Log(MMessage.FindMessage(1, 25), True, True)

        TakeAll = all
        Me.B2B_OrdersSummary = New Dictionary(Of String, IntegrationB2B)

    End Sub
    Public Function GetLogFilePath() As String
        Return HistoryLog.GetFilePath
    End Function
    ''' <summary>
    ''' When depot is set, the ticket is ignored and the configured end date is returned. Otherwise
    ''' the ticket's ValidityDateType selects the rule. Any mode not handled here leaves the result
    ''' at Date's default value.
    ''' </summary>
    Private Shared Function CalcEndValidityDate(ByVal tick As GData.GTicket, _
                                            ByVal Usage As Short, _
                                            ByVal StartValidityDate As Date, _
                                            ByVal depot As Boolean) As Date
        Dim NumberOfUnit As Double = 0
        Dim EndValidityDate As Date
        If depot Then
            CalcEndValidityDate = GGlobal.GDataGDGlobal_definst.GD.GDConfig.EndDate.Value
            Exit Function
        End If
        'Calcul de la date de fin de validité 

        Select Case (tick.ValidityDateType)
            Case GData.GDeclaration.EValidityDateMode.EVDMUnit
                Dim unit As New GData.GUnit
                GGlobal.GDataGDGlobal_definst.GD.FindUnit(tick.Unit_CompanyCode, tick.Unit_Code, unit)
                ' Usage counts the unit itself. For example, a usage of 3 with a unit worth 2
                ' reference units gives 6, applied in the unit's RefUnit.
                NumberOfUnit = Usage * unit.NumberOfRefUnit.Value
                EndValidityDate = CalcDate(StartValidityDate, NumberOfUnit, unit.RefUnit)
            Case GData.GDeclaration.EValidityDateMode.EVDMTicket
                NumberOfUnit = tick.Duration.Value
                EndValidityDate = CalcDate(StartValidityDate, NumberOfUnit, tick.DurationUnit)

            Case GData.GDeclaration.EValidityDateMode.EVDMFixedDate
                ' Fixed dates skip CalcDate, so they are returned as stored and are not moved to
                ' the end of the day.
                EndValidityDate = IIf(tick.EndSeason.Value, GGlobal.GDataGDGlobal_definst.GD.GDConfig.EndDate.Value, tick.ValidityDate.Value)

            Case GData.GDeclaration.EValidityDateMode.EVDMReferenceList

                Dim iti As New GInfoListItem

                ' Falls back to the current time if the list item is missing or its label does not
                ' parse as a date.
                If Not GDataGDGlobal_definst.GD.FindInfoListItem(tick.EndValidityReference_CompanyCode, _
                                                  GDataGDGlobal_definst.GD.GDConfig.EndValidityList_Code, _
                                                  tick.EndValidityReference_Code, iti) OrElse Not System.DateTime.TryParse(iti.Label.Value, EndValidityDate) Then
                    EndValidityDate = System.DateTime.Now
                End If
        End Select

        Return EndValidityDate
    End Function
    ''' <summary>
    ''' Units such as rides or relationships do not advance the date. After the step, the time is
    ''' cut to midnight and one day minus one second is added. For example, NightTime with 3 units
    ''' from 10:00 adds 1.5 days to reach 22:00 the next day, which then becomes 23:59:59 on that
    ''' day.
    ''' </summary>
    Private Shared Function CalcDate(ByVal StartDate As Date, ByVal NumberOfUnit As Double, ByVal Unit As GData.GDeclaration.ERefUnit) As Date
        Dim dt As System.DateTime
        Select Case Unit
            Case GData.GDeclaration.ERefUnit.ERUDay
                dt = StartDate.AddDays(NumberOfUnit)
            Case GData.GDeclaration.ERefUnit.NightTime
                dt = StartDate.AddDays(NumberOfUnit / 2)
            Case GData.GDeclaration.ERefUnit.ERUNone, _
            GData.GDeclaration.ERefUnit.Ride, _
            GData.GDeclaration.ERefUnit.Relationship, _
            GData.GDeclaration.ERefUnit.TotDurationUnit
                dt = StartDate
            Case GData.GDeclaration.ERefUnit.ERUMonth
                dt = StartDate.AddMonths(NumberOfUnit)
            Case GData.GDeclaration.ERefUnit.ERUWeek
                dt = StartDate.AddDays(NumberOfUnit * 7)
            Case GData.GDeclaration.ERefUnit.ERUYear
                dt = StartDate.AddYears(NumberOfUnit)
        End Select


        dt = New Date(dt.Year, dt.Month, dt.Day)
        Return dt.AddDays(1).AddSeconds(-1)
    End Function
    ''' <summary>
    ''' A null limit yields the current time. Otherwise today's date is combined with the limit's
    ''' hour, minute and second. If IsSupOrEgalTo holds against now, the date is moved back one day.
    ''' So with a limit of 18:00, a call at 20:00 gives today at 18:00, and a call at 09:00 gives
    ''' yesterday at 18:00.
    ''' </summary>
    Public Shared Function GetSaleTimeLimit(ByVal SaleTimeLimit As GBasic.GBDate) As GBasic.GBDate
        Dim saletimelimit_ As New GBasic.GBDate()
        saletimelimit_.Value = System.DateTime.Now
        With SaleTimeLimit
            If Not .DateTimeIsNull Then
                saletimelimit_.Value = New System.DateTime(System.DateTime.Now.Year, System.DateTime.Now.Month, System.DateTime.Now.Day, .Value.Hour, .Value.Minute, .Value.Second)
                If saletimelimit_.IsSupOrEgalTo(New GBasic.GBDate(System.DateTime.Now)) Then
                    saletimelimit_.Value = saletimelimit_.Value.AddDays(-1)
                End If
            End If
        End With
        Return saletimelimit_
    End Function
    ''' <summary>
    ''' Returns False when the company code cannot be found, so an unknown company has no rights.
    ''' </summary>
    Private Function TestCompanyRight(ByVal Right As String) As Boolean
        Dim company As New GCompany
        If GDataGDGlobal_definst.GD.FindCompany(Me.CompanyCode, company) Then
            Return company.Allow(Right)

        End If
        Return False
    End Function
End Class
