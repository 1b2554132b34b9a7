' Holds one currency, identified by its company code and code, with its display format and
' rounding settings, and rounds, tests, converts and formats amounts in that currency. Exchange
' rates are read and written through GGlobal.MPayment, and a conversion between two currencies of
' type ECTIn is routed through GGlobal.GDI.EuroCurrency. AddNew, Update and Delete first run
' private validation that reports through GGlobal.GDI.Error, and they hand the object to
' GGlobal.MPayment only if that validation passes. The constructor sets the defaults these methods
' rely on: currency precision 0.01, cash precision 0.05 and business round step 1.
Option Explicit On
Imports Microsoft.VisualBasic


''' <summary>
''' Two instances count as the same currency when both Code and CompanyCode match. Convert,
''' FindConvertRateIn and ValidateDelete all use that test.
''' </summary>
Public Class GCurrency
	'~member variables list on Class_Initialize
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGCurrency
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarCode As New GBasic.GBString 'local copy
    Private mvarCodeAlpha As New GBasic.GBString 'local copy
    Private mvarLabel As New GBasic.GBString 'local copy
    Private mvarCFormat As New GBasic.GBString 'local copy
    ''' <summary>
    ''' This is ECTNone after construction, and Mandatory rejects that value. Setting ECTIn on both
    ''' currencies makes Convert and FindConvertRateIn go through the euro currency.
    ''' </summary>
    Private mvarCurrencyType As GDeclaration.ECurrencyType 'local copy
    Private mvarBusinessRoundRule As GBasic.GDeclaration.ERoundDoubleMode 'local copy
    ''' <summary>
    ''' Class_Initialize_Renamed does not set this field, so it keeps the enum's zero value until
    ''' CashRoundRule is assigned.
    ''' </summary>
    Private mvarCashRoundRule As GBasic.GDeclaration.ERoundDoubleMode
    ''' <summary>
    ''' This is the rounding step for RoundCurrencyPrecision and the other currency-precision
    ''' helpers. It defaults to 0.01 and must not exceed BusinessRound for AddNew or Update to pass.
    ''' </summary>
    Private mvarCurrencyPrecision As New GBasic.GBDouble 'local copy
    ''' <summary>
    ''' This is both the step for RoundCashPrecision and the threshold tested by IsZero and
    ''' CalculPaymentDifference. It defaults to 0.05.
    ''' </summary>
    Private mvarCashPrecision As New GBasic.GBDouble 'local copy
    ''' <summary>
    ''' This is the rounding step for CalculateBusinessAmount. It defaults to 1.
    ''' </summary>
    Private mvarBusinessRound As New GBasic.GBDouble 'local copy
    Private mvarStatus As Byte 'local copy
    Private mvarCodeIso As New GBasic.GBString 'local copy
    Private mvarWithBlank As New GBasic.GBBoolean 'local copy
    Private mvarExternalRef As New GBasic.GBString 'local copy
    Private mvarSymbolFirst As New GBasic.GBBoolean 'local copy
    ''' <summary>
    ''' These are the message numbers passed to Error.Init. EMandatoryCode is reported both for an
    ''' empty company code and for an empty code.
    ''' </summary>
    Private Enum MessageEnum
        EMandatoryCode = 0
        EMandatoryCodeAlpha = 1
        EMandatoryLabel = 2
        EMandatoryFormat = 3
        EMandatoryCurrencyType = 4
        EMandatoryBusinessRoundRule = 5
        EValidateBusinessRound = 6
        EValidateDelete = 7
        EMandatoryCodeIso = 8
    End Enum

    ''' <summary>
    ''' Builds a query over TCurrency sorted by CodeAlpha and then CompanyCode, and passes it to
    ''' GGData.MakeItemList along with the column names to use. Company is dereferenced, so it must
    ''' not be Nothing.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Dim Req As String
        Req = "SELECT CompanyCode, CodeAlpha, Label"
        Req = Req & " FROM TCurrency"
        Req = Req & " ORDER BY CodeAlpha, CompanyCode"
        MakeItemList = GData.GGData.MakeItemList(False, Company.IsOtherConfigSuppliers(), Req, "CodeAlpha", "CompanyCode", "Label")
    End Function
    ''' <summary>
    ''' Returns 0 when the absolute difference reaches the cash precision, and otherwise returns the
    ''' difference unchanged. With cash precision 0.05, a difference of 0.03 comes back as 0.03
    ''' while 0.07 comes back as 0.
    ''' </summary>
    Public Function CalculPaymentDifference(ByVal PaymentDifference As Double) As Double
        If GB.IsDoubleGE(System.Math.Abs(PaymentDifference), mvarCashPrecision.Value) = True Then
            CalculPaymentDifference = 0
        Else
            CalculPaymentDifference = PaymentDifference
        End If
    End Function

    ''' <summary>
    ''' Applies exactly the same cash-precision rule as CalculPaymentDifference.
    ''' </summary>
    Public Function CalculRepaymentDifference(ByVal RepaymentDifference As Double) As Double
        CalculRepaymentDifference = CalculPaymentDifference(RepaymentDifference)
    End Function

    Public Function RoundCurrencyPrecision(ByVal Amount As Double) As Double
        RoundCurrencyPrecision = GB.RoundDoubleWithPrecisionSym(Amount, mvarCurrencyPrecision.Value)
    End Function

    Public Function RoundCurrencyPrecision_Decimal(ByVal Amount As Double) As Decimal
        RoundCurrencyPrecision_Decimal = GB.RoundDoubleWithPrecisionSym_Decimal(Amount, mvarCurrencyPrecision.Value)
    End Function

    ''' <summary>
    ''' Rounds to currency precision first and then compares the absolute result with the cash
    ''' precision. With the defaults, a rounded value of 0.04 counts as zero but 0.05 does not.
    ''' </summary>
    Public Function IsZero(ByVal Amount As Double) As Boolean
        Dim RoundAmount As Double
        RoundAmount = RoundCurrencyPrecision(Amount)
        If GB.IsDoubleLT(System.Math.Abs(RoundAmount), mvarCashPrecision.Value) = True Then
            IsZero = True
        Else
            IsZero = False
        End If
    End Function

    ''' <summary>
    ''' The default mode ERMAsymetric selects the Asym call, and any other mode selects the Sym
    ''' call. Both calls use the business round step and BusinessRoundRule, whose default is
    ''' ERDMHighest.
    ''' </summary>
    Public Function CalculateBusinessAmount(ByVal Amount As Double, Optional ByVal Mode As GDeclaration.ERoundMode = GDeclaration.ERoundMode.ERMAsymetric) As Double
        If Mode = GDeclaration.ERoundMode.ERMAsymetric Then
            CalculateBusinessAmount = GB.RoundDoubleWithPrecisionAsym(Amount, mvarBusinessRound.Value, mvarBusinessRoundRule)
        Else
            CalculateBusinessAmount = GB.RoundDoubleWithPrecisionSym(Amount, mvarBusinessRound.Value, mvarBusinessRoundRule)
        End If
    End Function

    ''' <summary>
    ''' Same mode switch as CalculateBusinessAmount, but it uses the cash precision and
    ''' CashRoundRule, which the constructor leaves unset.
    ''' </summary>
    Public Function RoundCashPrecision(ByVal Amount As Double, Optional ByVal Mode As GDeclaration.ERoundMode = GDeclaration.ERoundMode.ERMAsymetric) As Double
        If Mode = GDeclaration.ERoundMode.ERMAsymetric Then
            RoundCashPrecision = GB.RoundDoubleWithPrecisionAsym(Amount, mvarCashPrecision.Value, mvarCashRoundRule)
        Else
            RoundCashPrecision = GB.RoundDoubleWithPrecisionSym(Amount, mvarCashPrecision.Value, mvarCashRoundRule)
        End If
    End Function
    ''' <summary>
    ''' Returns True on success and writes the result into DestinAmount. If no rate is found,
    ''' DestinAmount is left untouched. A rate stored for the pair (X, Y) is read as 1 X = rate Y,
    ''' which is why the direct rate multiplies and the reverse rate divides.
    ''' </summary>
    Public Function Convert(ByVal SourceAmount As Double, ByVal DestinCurrency As GCurrency, ByRef DestinAmount As Double) As Boolean
        Dim Rate As New GBasic.GBDouble
        Dim InterAmount As Double 'used for triangulation
        Convert = True
        ' The same currency on both sides needs no rate lookup, and the amount is copied as is.
        If mvarCode.Value = DestinCurrency.Code.Value And mvarCompanyCode.Value = DestinCurrency.CompanyCode.Value Then
            DestinAmount = SourceAmount
        Else
            ' When both currencies are ECTIn and the source is not the euro, the amount goes
            ' through the euro. Example: euro-to-A rate 2 and euro-to-B rate 4 turn 10 A into 5
            ' euro and then into 20 B.
            If mvarCurrencyType = GDeclaration.ECurrencyType.ECTIn And DestinCurrency.CurrencyType = GDeclaration.ECurrencyType.ECTIn Then
                If mvarCode.Value <> GGlobal.GDI.EuroCurrency.Code.Value Or mvarCompanyCode.Value <> GGlobal.GDI.EuroCurrency.CompanyCode.Value Then
                    Convert = GGlobal.GDI.EuroCurrency.FindExchangeRateIn(Me, Rate)
                    If Convert Then
                        InterAmount = SourceAmount / Rate.Value
                        If DestinCurrency.Code.Value <> GGlobal.GDI.EuroCurrency.Code.Value Or DestinCurrency.CompanyCode.Value <> GGlobal.GDI.EuroCurrency.CompanyCode.Value Then
                            Convert = GGlobal.GDI.EuroCurrency.FindExchangeRateIn(DestinCurrency, Rate)
                            If Convert Then
                                DestinAmount = InterAmount * Rate.Value
                            End If
                        Else
                            ' The destination is the euro itself, so the intermediate amount is
                            ' already the answer.
                            DestinAmount = InterAmount
                        End If
                    End If
                    ' Leaving here means a failed euro lookup returns False without trying the
                    ' direct rates below.
                    Exit Function
                End If
            End If
            ' First tries a rate stored from this currency to the destination. If there is none,
            ' it falls back to the rate stored in the opposite direction and divides by it.
            Convert = FindExchangeRateIn(DestinCurrency, Rate)
            If Convert Then
                DestinAmount = SourceAmount * Rate.Value
            Else
                Convert = DestinCurrency.FindExchangeRateIn(Me, Rate)
                If Convert Then
                    DestinAmount = SourceAmount / Rate.Value
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns a factor in Rate_Renamed and succeeds only with a nonzero rate. A same-currency pair
    ''' gives 1. In the euro route the result is euro-to-destination divided by euro-to-source, so
    ''' rates of 2 and 4 give 2. A direct rate from this currency is returned inverted, so 4 becomes
    ''' 0.25, while a rate stored in the reverse direction is returned as stored.
    ''' </summary>
    Public Function FindConvertRateIn(ByVal DestinCurrency As GCurrency, ByRef Rate_Renamed As GBasic.GBDouble) As Boolean
        Dim InterRate As New GBasic.GBDouble 'used for triangulation
        FindConvertRateIn = True
        ' Starting from 0 means every lookup that fails leaves a value that the final check
        ' rejects.
        Rate_Renamed.Value = 0
        If mvarCode.Value = DestinCurrency.Code.Value And mvarCompanyCode.Value = DestinCurrency.CompanyCode.Value Then
            Rate_Renamed.Value = 1
        ElseIf mvarCurrencyType = GDeclaration.ECurrencyType.ECTIn And DestinCurrency.CurrencyType = GDeclaration.ECurrencyType.ECTIn And (mvarCode.Value <> GGlobal.GDI.EuroCurrency.Code.Value Or mvarCompanyCode.Value <> GGlobal.GDI.EuroCurrency.CompanyCode.Value) Then
            FindConvertRateIn = GGlobal.GDI.EuroCurrency.FindExchangeRateIn(Me, Rate_Renamed)
            If FindConvertRateIn Then
                If DestinCurrency.Code.Value <> GGlobal.GDI.EuroCurrency.Code.Value Or DestinCurrency.CompanyCode.Value <> GGlobal.GDI.EuroCurrency.CompanyCode.Value Then
                    ' This guard keeps the division on the next lines from dividing by a zero
                    ' source rate.
                    If Rate_Renamed.Value <> 0 Then
                        FindConvertRateIn = GGlobal.GDI.EuroCurrency.FindExchangeRateIn(DestinCurrency, InterRate)
                        Rate_Renamed.Value = InterRate.Value / Rate_Renamed.Value
                    End If
                End If
            End If
        Else
            FindConvertRateIn = FindExchangeRateIn(DestinCurrency, Rate_Renamed)
            If FindConvertRateIn Then
                If Rate_Renamed.Value <> 0 Then
                    Rate_Renamed.Value = 1 / Rate_Renamed.Value
                End If
            Else
                FindConvertRateIn = DestinCurrency.FindExchangeRateIn(Me, Rate_Renamed)
            End If
        End If
        ' A lookup that reports success but yields a zero rate is still treated as a failure here.
        FindConvertRateIn = FindConvertRateIn And Rate_Renamed.Value <> 0
    End Function

    ''' <summary>
    ''' Validation runs first, and MPayment.DeleteCurrency is called only if it passes. GCommit is
    ''' passed on unchanged.
    ''' </summary>
    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Dim Valid As Boolean
        Valid = ValidateDelete()
        If Valid Then
            Valid = GGlobal.MPayment.DeleteCurrency(Me, GCommit)
        End If
        Delete = Valid
    End Function

    ''' <summary>
    ''' This currency is passed as the first currency of the link, TCurrency as the second.
    ''' </summary>
    Public Function DeleteLinkExchangeRateIn(ByVal TCurrency As GCurrency, ByVal GCommit As Boolean) As Boolean
        DeleteLinkExchangeRateIn = GGlobal.MPayment.DeleteLinkExchangeRateIn(Me, TCurrency, GCommit)
    End Function
    ''' <summary>
    ''' The rate is stored under (Me, TCurrency), which Convert reads as 1 unit of this currency =
    ''' rate units of TCurrency.
    ''' </summary>
    Public Function AddLinkExchangeRateIn(ByVal TCurrency As GCurrency, ByVal Rate_Renamed As GBasic.GBDouble, ByVal GCommit As Boolean) As Boolean
        AddLinkExchangeRateIn = GGlobal.MPayment.AddLinkExchangeRateIn(Me, TCurrency, Rate_Renamed, GCommit)
    End Function
    ''' <summary>
    ''' The lookup is directional: (Me, TCurrency) is a different pair from (TCurrency, Me). Convert
    ''' and FindConvertRateIn try both orders.
    ''' </summary>
    Public Function FindExchangeRateIn(ByVal TCurrency As GCurrency, ByRef Rate_Renamed As GBasic.GBDouble) As Boolean
        FindExchangeRateIn = GGlobal.MPayment.FindExchangeRateIn(Me, TCurrency, Rate_Renamed)
    End Function


    ''' <summary>
    ''' Update runs the same checks as AddNew: the mandatory fields, ISO code uniqueness and the
    ''' business round step.
    ''' </summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Dim Valid As Boolean
        Valid = ValidateUpdate()
        If Valid Then
            Valid = GGlobal.MPayment.UpdateCurrency(Me, GCommit)
        End If
        Update = Valid
    End Function
    '======================================================================
    'Description: Find a class by the external reference
    'Parameters: ExternalRef: (In) the reference
    'Returns:  Success or failure
    'Date: 6/29/2004
    '======================================================================
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GCurrency)
        FindByExternalRef = GGlobal.MPayment.FindCurrencyByExternalRef(ExternalRef)
    End Function

    Public Function FormatCurrency(ByVal Amount As Double, ByVal WithCodeAlpha As Boolean) As String
        If WithCodeAlpha = True Then
            FormatCurrency = FormatCurr(Amount)
        Else
            FormatCurrency = FormatCurrWithoutCodeAlpha(Amount)
        End If
    End Function

    ''' <summary>
    ''' A string that is not numeric is returned as it is, without formatting.
    ''' </summary>
    Public Function FormatCurrency(ByVal Amount As String, ByVal WithCodeAlpha As Boolean) As String
        If WithCodeAlpha Then
            FormatCurrency = FormatCurr(Amount)
        Else
            FormatCurrency = FormatCurrWithoutCodeAlpha(Amount)
        End If
    End Function

    ''' <summary>
    ''' Builds a .NET custom numeric format. Each character of CodeAlpha is escaped with a backslash
    ''' so that letters such as E are printed literally and not read as format symbols. Example:
    ''' CFormat "#,##0.00", CodeAlpha "EUR", SymbolFirst False and WithBlank True give "#,##0.00
    ''' \E\U\R", so 1234.5 prints as "1,234.50 EUR" under the current culture.
    ''' </summary>
    Public Function FormatCurr(ByVal Amount As Double) As String
        Dim i As Integer = 1
        Dim Format As String
        Dim Temp As String
        Temp = ""
        ' Mid is 1-based, so the loop walks every character. An empty CodeAlpha adds nothing.
        For i = 1 To Len(mvarCodeAlpha.Value)
            Temp = Temp + "\" + Mid(mvarCodeAlpha.Value, i, 1)
        Next
        Format = mvarCFormat.Value
        If mvarSymbolFirst.Value Then
            If mvarWithBlank.Value Then
                Format = Temp & " " & Format
            Else
                Format = Temp & Format
            End If
        Else
            If mvarWithBlank.Value Then
                Format = Format & " " & Temp
            Else
                Format = Format & Temp
            End If
        End If
        ' Double.ToString(String) applies the current culture's group and decimal separators.
        FormatCurr = Amount.ToString(Format)
    End Function

    ''' <summary>
    ''' IsNumeric and CDbl both parse using the current culture.
    ''' </summary>
    Public Function FormatCurr(ByVal Amount As String) As String
        If IsNumeric(Amount) Then
            FormatCurr = FormatCurr(CDbl(Amount))
        Else
            FormatCurr = Amount
        End If
    End Function

    ''' <summary>
    ''' When WithBlank is set, a blank is still appended after the number even though no code
    ''' follows it.
    ''' </summary>
    Public Function FormatCurrWithoutCodeAlpha(ByVal Amount As Double) As String
        Dim Format As String
        Format = mvarCFormat.Value
        If mvarWithBlank.Value Then
            Format = Format & " "
        End If
        FormatCurrWithoutCodeAlpha = Amount.ToString(Format)
    End Function

    Public Function FormatCurrWithoutCodeAlpha(ByVal Amount As String) As String
        If IsNumeric(Amount) Then
            FormatCurrWithoutCodeAlpha = FormatCurrWithoutCodeAlpha(CDbl(Amount))
        Else
            FormatCurrWithoutCodeAlpha = Amount
        End If
    End Function

    ''' <summary>
    ''' Despite the name, no formatting takes place. The amount is only rounded to the currency
    ''' precision and returned as a Double.
    ''' </summary>
    Public Function FormatCurrWithPointDouble(ByVal Amount As Double) As Double
        FormatCurrWithPointDouble = RoundCurrencyPrecision(Amount)
    End Function

    ''' <summary>
    ''' Returns the same format string that FormatCurr builds, so callers can apply it elsewhere.
    ''' With WithCodeAlpha False it is CFormat alone, and unlike FormatCurrWithoutCodeAlpha no blank
    ''' is added.
    ''' </summary>
    Public Function GetFormatCurr(Optional ByVal WithCodeAlpha As Boolean = True) As String
        Dim Rc As String
        Dim i As Integer = 1
        Dim Temp As String

        Rc = mvarCFormat.Value
        If WithCodeAlpha = False Then
            GetFormatCurr = Rc
        Else
            Temp = ""
            For i = 1 To Len(mvarCodeAlpha.Value)
                Temp = Temp + "\" + Mid(mvarCodeAlpha.Value, i, 1)
            Next
            If mvarSymbolFirst.Value Then
                If mvarWithBlank.Value Then
                    Rc = Temp & " " & Rc
                Else
                    Rc = Temp & Rc
                End If
            Else
                If mvarWithBlank.Value Then
                    Rc = Rc & " " & Temp
                Else
                    Rc = Rc & Temp
                End If
            End If
            GetFormatCurr = Rc
        End If
    End Function

    ''' <summary>
    ''' Validation runs first, and MPayment.AddNewCurrency is called only if it passes.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim Valid As Boolean
        Valid = ValidateAddNew()
        If Valid Then
            Valid = GGlobal.MPayment.AddNewCurrency(Me, GCommit)
        End If
        AddNew = Valid
    End Function

    ''' <summary>
    ''' Checks the fields in a fixed order, and each check runs only while every earlier one has
    ''' passed, so at most one error is recorded. The ISO check compares only Code, so a currency
    ''' with the same Code in a different company passes.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim WOk As Boolean
        ' This is a scratch instance handed to FindCurrencyByCodeIso for the currency that already
        ' uses the ISO code.
        Dim TCurrency As GCurrency = New GCurrency()
        WOk = True
        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, MessageEnum.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory", "", "", 0, "")
            WOk = False
        End If
        If WOk And mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, MessageEnum.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory", "", "", 0, "")
            WOk = False
        End If
        If WOk And mvarCodeAlpha.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, MessageEnum.EMandatoryCodeAlpha, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory", "", "", 0, "")
            WOk = False
        End If
        If WOk And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, MessageEnum.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory", "", "", 0, "")
            WOk = False
        End If
        If WOk And mvarCFormat.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, MessageEnum.EMandatoryFormat, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory", "", "", 0, "")
            WOk = False
        End If
        ' ECTNone is the constructor's default, so the currency type has to be set explicitly
        ' before saving.
        If WOk And mvarCurrencyType = GDeclaration.ECurrencyType.ECTNone Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, MessageEnum.EMandatoryCurrencyType, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "Mandatory", "", "", 0, "")
            WOk = False
        End If
        If (WOk) Then
            ' An empty CodeIso is allowed and skips the uniqueness lookup.
            If (mvarCodeIso.Value <> "") Then
                If (GGlobal.MPayment.FindCurrencyByCodeIso(mvarCodeIso, TCurrency)) Then
                    If (TCurrency.Code.Value <> mvarCode.Value) Then
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, MessageEnum.EMandatoryCodeIso, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, "", "", 0, "")
                        WOk = False
                    End If
                End If
            End If
        End If
        Mandatory = WOk
    End Function

    Private Function ValidateUpdate() As Boolean
        Dim Ok As Boolean
        Ok = Mandatory()
        If Ok Then
            Ok = ValidateBusinessRound()

        End If
        ValidateUpdate = Ok
    End Function

    ''' <summary>
    ''' Forbids deleting the main currency or the euro currency. The two checks run independently,
    ''' so both can report an error.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Dim Ok As Boolean
        Ok = True
        If GGlobal.GDI.MainCurrency.Code.Value = mvarCode.Value And GGlobal.GDI.MainCurrency.CompanyCode.Value = mvarCompanyCode.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, MessageEnum.EValidateDelete, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "ValidateDelete", "", "", 0, "")
            Ok = False
        End If
        If GGlobal.GDI.EuroCurrency.Code.Value = mvarCode.Value And GGlobal.GDI.EuroCurrency.CompanyCode.Value = mvarCompanyCode.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, MessageEnum.EValidateDelete, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "ValidateDelete", "", "", 0, "")
            Ok = False
        End If
        ValidateDelete = Ok
    End Function

    Private Function ValidateAddNew() As Boolean
        Dim Ok As Boolean
        Ok = Mandatory()
        If Ok Then
            Ok = ValidateBusinessRound()

        End If
        ValidateAddNew = Ok
    End Function

    ''' <summary>
    ''' The business round step must not be finer than the currency precision. The defaults 0.01 and
    ''' 1 pass, while a BusinessRound of 0.001 fails.
    ''' </summary>
    Private Function ValidateBusinessRound() As Boolean
        Dim Ok As Boolean
        Ok = True
        If CurrencyPrecision.Value > BusinessRound.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, MessageEnum.EValidateBusinessRound, GBasic.GDeclaration.EErrorLevel.ELError, "GCurrency", "ValidateBusinessRound", "", "", 0, "")
            Ok = False
        End If
        ValidateBusinessRound = Ok
    End Function

    ''' <summary>
    ''' The object-typed setters store the object passed in, in place of the one held.
    ''' </summary>
    Public Property SymbolFirst() As GBasic.GBBoolean
        Get
            SymbolFirst = mvarSymbolFirst
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSymbolFirst = Value
        End Set
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    ''' <summary>
    ''' When both sides are ECTIn, conversions go through the euro currency unless the source is the
    ''' euro.
    ''' </summary>
    Public Property CurrencyType() As GDeclaration.ECurrencyType
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.Property
            CurrencyType = mvarCurrencyType
        End Get
        Set(ByVal Value As GDeclaration.ECurrencyType)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.Property = 5
            mvarCurrencyType = Value
        End Set
    End Property

    ''' <summary>
    ''' This rule is used only by RoundCashPrecision.
    ''' </summary>
    Public Property CashRoundRule() As GBasic.GDeclaration.ERoundDoubleMode
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.Property
            CashRoundRule = mvarCashRoundRule
        End Get
        Set(ByVal Value As GBasic.GDeclaration.ERoundDoubleMode)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.Property = 5
            mvarCashRoundRule = Value
        End Set
    End Property

    Public Property BusinessRoundRule() As GBasic.GDeclaration.ERoundDoubleMode
        Get
            BusinessRoundRule = mvarBusinessRoundRule
        End Get
        Set(ByVal Value As GBasic.GDeclaration.ERoundDoubleMode)
            mvarBusinessRoundRule = Value
        End Set
    End Property

    ''' <summary>
    ''' Must stay greater than or equal to CurrencyPrecision, or AddNew and Update fail.
    ''' </summary>
    Public Property BusinessRound() As GBasic.GBDouble
        Get
            BusinessRound = mvarBusinessRound
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarBusinessRound = Value
        End Set
    End Property

    Public Property WithBlank() As GBasic.GBBoolean
        Get
            WithBlank = mvarWithBlank
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            ' This setter copies only Value into the held object. The other object-typed setters
            ' replace the held object instead.
            mvarWithBlank.Value = Value.Value
        End Set
    End Property

    ''' <summary>
    ''' This value is read by IsZero, CalculPaymentDifference and RoundCashPrecision.
    ''' </summary>
    Public Property CashPrecision() As GBasic.GBDouble
        Get
            CashPrecision = mvarCashPrecision
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarCashPrecision = Value
        End Set
    End Property

    Public Property CurrencyPrecision() As GBasic.GBDouble
        Get
            CurrencyPrecision = mvarCurrencyPrecision
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarCurrencyPrecision = Value
        End Set
    End Property

    ''' <summary>
    ''' Code together with CompanyCode forms the currency's identity and the key for price deletion.
    ''' </summary>
    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property CodeAlpha() As GBasic.GBString
        Get
            CodeAlpha = mvarCodeAlpha
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCodeAlpha = Value
        End Set
    End Property

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds a .NET custom numeric format. It must not be empty for AddNew or Update.
    ''' </summary>
    Public Property CFormat() As GBasic.GBString
        Get
            CFormat = mvarCFormat
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCFormat = Value
        End Set
    End Property


    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property


    ''' <summary>
    ''' Optional. When set, no currency with a different Code may already use it.
    ''' </summary>
    Public Property CodeIso() As GBasic.GBString
        Get
            CodeIso = mvarCodeIso
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCodeIso = Value
        End Set
    End Property


    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the defaults that validation and rounding depend on. It is called only from New.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarCodeAlpha.Value = ""
        mvarLabel.Value = ""
        mvarCFormat.Value = ""
        mvarCurrencyType = GDeclaration.ECurrencyType.ECTNone
        mvarBusinessRoundRule = GBasic.GDeclaration.ERoundDoubleMode.ERDMHighest
        mvarStatus = 1

        mvarCurrencyPrecision.Value = 0.01
        mvarCashPrecision.Value = 0.05
        mvarBusinessRound.Value = 1

        mvarCodeIso.Value = ""
        mvarWithBlank.Value = True

        mvarSymbolFirst.Value = False
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    'QR pa00015

    Public Function DeleteAllPrices(ByVal GCommit As Boolean) As Boolean
        ' Deletes this currency's rows from Price. With GCommit it opens its own transaction and
        ' ends it with Ok. Without GCommit it runs inside whatever transaction the caller holds.
        Dim Ok As Boolean = True
        Dim Req As String
        ' If BeginTransaction fails, the query is skipped, but EndTransaction is still called
        ' below with False.
        If GCommit Then Ok = GGlobal.MDB.BeginTransaction
        Req = "DELETE FROM Price WHERE TCurrency_Code" & mvarCode.VBtoSQLEgal
        Req = Req & " AND TCurrency_CompanyCode" & mvarCompanyCode.VBtoSQLEgal
        If Ok Then Ok = GGlobal.MDB.ExecuteQuery(Req)
        If GCommit Then
            GGlobal.MDB.EndTransaction(Ok)
        End If
        ' Returns False if either the transaction start or the delete query failed.
        DeleteAllPrices = Ok

    End Function

End Class
