Option Strict Off
Option Explicit On

''' <summary>
''' A bank account of a company (Account). Records are stored through GGlobal.MPayment.
''' </summary>
Public Class GAccount

    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Num As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public Country_Renamed As Short
    Public BankName As New GBasic.GBString
    Public BankBIC As New GBasic.GBString
    Public BankAddress1 As New GBasic.GBString
    Public BankAddress2 As New GBasic.GBString
    Public BankPostCode As New GBasic.GBString
    Public BankTown As New GBasic.GBString
    Public BankCountry As New GBasic.GBString
    Public ExternalRef As New GBasic.GBString

    ' The countries of an account, numbered in the order the back office lists them.
    Private Enum ECountry
        Other
        Allemagne
        Autriche
        Belgique
        Danemark
        Espagne
        Finland
        France
        Irlande
        Islande
        Italie
        Luxembourg
        Norvege
        PaysBas
        Portugal
        RoyaumeUni
        Suede
        Suisse
    End Enum

    Public Function GetNbOfCountry() As Short
        Return [Enum].GetValues(GetType(ECountry)).Length
    End Function

    Public Function GetOtherCountryCode() As Short
        Return ECountry.Other
    End Function
    Public Function GetAllemagneCountryCode() As Short
        Return ECountry.Allemagne
    End Function
    Public Function GetAutricheCountryCode() As Short
        Return ECountry.Autriche
    End Function
    Public Function GetBelgiqueCountryCode() As Short
        Return ECountry.Belgique
    End Function
    Public Function GetDanemarkCountryCode() As Short
        Return ECountry.Danemark
    End Function
    Public Function GetEspagneCountryCode() As Short
        Return ECountry.Espagne
    End Function
    Public Function GetFinlandCountryCode() As Short
        Return ECountry.Finland
    End Function
    Public Function GetFranceCountryCode() As Short
        Return ECountry.France
    End Function
    Public Function GetIrlandeCountryCode() As Short
        Return ECountry.Irlande
    End Function
    Public Function GetIslandeCountryCode() As Short
        Return ECountry.Islande
    End Function
    Public Function GetItalieCountryCode() As Short
        Return ECountry.Italie
    End Function
    Public Function GetLuxembourgCountryCode() As Short
        Return ECountry.Luxembourg
    End Function
    Public Function GetNorvegeCountryCode() As Short
        Return ECountry.Norvege
    End Function
    Public Function GetPaysBasCountryCode() As Short
        Return ECountry.PaysBas
    End Function
    Public Function GetPortugalCountryCode() As Short
        Return ECountry.Portugal
    End Function
    Public Function GetRoyaumeUniCountryCode() As Short
        Return ECountry.RoyaumeUni
    End Function
    Public Function GetSuedeCountryCode() As Short
        Return ECountry.Suede
    End Function
    Public Function GetSuisseCountryCode() As Short
        Return ECountry.Suisse
    End Function

    ' The message of each country in the catalogue's country list (numbered as CountryCodeEnum), in
    ' the order of ECountry; Other is its entry 0.
    Private Shared ReadOnly CountryMessages As GDeclaration.CountryCodeEnum() = {0, GDeclaration.CountryCodeEnum.DE, GDeclaration.CountryCodeEnum.AT,
        GDeclaration.CountryCodeEnum.BE, GDeclaration.CountryCodeEnum.DK, GDeclaration.CountryCodeEnum.ES, GDeclaration.CountryCodeEnum.FI,
        GDeclaration.CountryCodeEnum.FR, GDeclaration.CountryCodeEnum.IE, GDeclaration.CountryCodeEnum.IS, GDeclaration.CountryCodeEnum.IT,
        GDeclaration.CountryCodeEnum.LU, GDeclaration.CountryCodeEnum.NO, GDeclaration.CountryCodeEnum.NL, GDeclaration.CountryCodeEnum.PT,
        GDeclaration.CountryCodeEnum.GB, GDeclaration.CountryCodeEnum.SE, GDeclaration.CountryCodeEnum.CH}

    ''' <summary>
    ''' The name of the country of this number, from the message catalogue.
    ''' </summary>
    Public Function GetCountryLabel(ByVal Country As Short) As String
        Return GGlobal.MMessage.FindMessage(GDeclaration.EGDDomain.EGDDCountries, CountryMessages(Country))
    End Function

    ''' <summary>
    ''' The IBAN check (ISO 13616): the first four characters moved to the end, letters turned into
    ''' numbers (A = 10 ... Z = 35), the whole number modulo 97 must be 1. Spaces are ignored.
    ''' </summary>
    Public Function CheckIbanValidity() As Boolean
        Dim Iban As String = Num.Value.Replace(" ", "").ToUpperInvariant()
        If Iban.Length < 5 Then Return False
        Iban = Iban.Substring(4) & Iban.Substring(0, 4)
        Dim Remainder As Integer = 0
        For Each c As Char In Iban
            Dim Digits As String
            If Char.IsDigit(c) Then
                Digits = c
            ElseIf c >= "A"c And c <= "Z"c Then
                Digits = CStr(AscW(c) - AscW("A"c) + 10)
            Else
                Return False
            End If
            For Each d As Char In Digits
                Remainder = (Remainder * 10 + (AscW(d) - AscW("0"c))) Mod 97
            Next
        Next
        Return Remainder = 1
    End Function

    ''' <summary>
    ''' True when no other account (another company or code) has this number.
    ''' </summary>
    Public Function IsASingleKey() As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim Query As String = "SELECT Code FROM Account WHERE Num" & Num.VBtoSQLEgal
        Query = Query & " AND NOT (CompanyCode" & CompanyCode.VBtoSQLEgal & " AND Code" & Code.VBtoSQLEgal & ")"
        Dim OK As Boolean = GGlobal.MDB.ExecuteQueryWithResult(Query, rs, Nbr)
        If rs IsNot Nothing Then rs.Close()
        Return OK AndAlso Nbr = 0
    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GAccount)
        Return GGlobal.MPayment.FindAccountByExternalRef(ExternalRef)
    End Function

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPayment.AddNewAccount(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPayment.UpdateAccount(Me, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPayment.DeleteAccount(Me, GCommit)
    End Function

End Class
