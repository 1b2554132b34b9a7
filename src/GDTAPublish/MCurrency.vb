Imports GBasic
Imports GData
Imports GDta

Module MCurrency
#Region "Public Methods -------"

#Region "CurrencyCodeEnum"

    ''' <summary>
    ''' Gets the currency code.
    ''' </summary>
    ''' <param name="g7CurrencyCodeIso">The g7 currency code iso.</param>
    Friend Function GetCurrencyCode(ByVal g7CurrencyCodeIso As String) As GDTACommon.CurrencyCodeEnum
        ' Enum.Parse is case-sensitive and throws ArgumentException when the ISO code names no
        ' CurrencyCodeEnum member, so every stored code must match a member name exactly.
        Return [Enum].Parse(GetType(GDTACommon.CurrencyCodeEnum), g7CurrencyCodeIso)
    End Function

#End Region 'CurrencyCodeEnum

#Region "RoundingRuleCodeEnum"

    ''' <summary>
    ''' Gets the currency rounding rule.
    ''' </summary>
    ''' <param name="rule">The rule.</param>
    Friend Function GetCurrencyRoundingRule(ByVal rule As GBasic.GDeclaration.ERoundDoubleMode) As GDTACommon.RoundingRuleCodeEnum
        Select Case rule
            Case GBasic.GDeclaration.ERoundDoubleMode.ERDMNearest
                Return GDTACommon.RoundingRuleCodeEnum.ROUND_NEAREST_PRECISION_DOWN
            Case GBasic.GDeclaration.ERoundDoubleMode.ERDMLowest
                Return GDTACommon.RoundingRuleCodeEnum.ROUND_LOWER_PRECISION
            Case GBasic.GDeclaration.ERoundDoubleMode.ERDMHighest
                Return GDTACommon.RoundingRuleCodeEnum.ROUND_HIGHER_PRECISION
        End Select
    End Function

#End Region 'RoundingRuleCodeEnum

#Region "Currency"

    ''' <summary>
    ''' Gets the currency.
    ''' </summary>
    ''' <param name="currency">The currency.</param>
    Friend Function GetCurrency(ByVal currency As GData.GCurrency) As GDTACommon.Currency
        Dim curr As New GDTACommon.Currency
        With curr
            .Currency1 = currency.Label.Value
            .CurrencyCode = GetCurrencyCode(currency.CodeIso.Value)
            ' The precision is a power of ten, so its negated log gives the digit count: 0.01
            ' gives 2 and 1 gives 0. A zero precision gives infinity, and CInt then throws
            ' OverflowException.
            .DigitsAfterDecimalPoint = CInt(-Math.Log10(currency.CurrencyPrecision.Value))
            .RoundingPrecision = currency.BusinessRound.Value
            .RoundingRule = GetCurrencyRoundingRule(currency.BusinessRoundRule)
        End With

        Return curr
    End Function

#End Region 'Currency

#End Region 'Public Methods

#Region "MCalculation"

    ''' <summary>
    ''' Gets the calculation rule.
    ''' </summary>
    ''' <param name="ticket">The ticket.</param>
    Friend Function GetCalculationRule(ByVal ticket As GTmpTicket) As GDTACommon.CalculationCodeEnum
        ' A prorata ticket is priced by the aliquote rule. Any other ticket takes today's season
        ' price.
        If ticket.ProrataPrice.Value Then
            Return GDTACommon.CalculationCodeEnum.ALIQUOTE_PRICE
        Else
            Return GDTACommon.CalculationCodeEnum.TODAY_SEASON_PRICE
        End If
    End Function

#End Region 'MCalculation

#Region "Compare functions"

    ''' <summary>
    ''' Ares the calculation setting equal.
    ''' </summary>
    ''' <param name="cs1">The cs1.</param>
    ''' <param name="cs2">The cs2.</param>
    Friend Function AreCalculationSettinsEqual(ByVal cs1 As GDTACommon.CalculationSetting, ByVal cs2 As GDTACommon.CalculationSetting) As Boolean
        ' Only CalculationRule is compared. Other members of the two settings do not affect the
        ' result.
        Return cs1.CalculationRule = cs2.CalculationRule
    End Function

#End Region 'Compare functions
End Module
