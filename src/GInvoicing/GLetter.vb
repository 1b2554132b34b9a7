' Defines the records behind letters sent to a contract customer about its account. These are the
' letter itself with debit, credit and balance, the invoice items listed on it, the template
' chosen per letter level and nationality, and a language attached to an info list item. Each
' class keeps its data in public wrapper fields and hands itself to MLetter for the add, find,
' update and delete it offers, forwarding the caller's commit flag. GLetter is built from a
' GContractCustomer. Its ToString and that of GLetterDetail produce semicolon-separated lines with
' amounts formatted in the main currency.
Imports GBasic
Imports GData
Public Class GLetter
    Public InternalRef As New GBDouble
    Public B2BNationality As New GBString
    Public B2BCompanyCode As New GBString
    Public B2BCode As New GBString
    Public B2BName As New GBString
    Public B2BContactName As New GBString
    Public B2BContactSurname As New GBString
    Public B2BAddress1 As New GBString
    Public B2BAddress2 As New GBString
    Public B2BAddress3 As New GBString
    Public B2BZipCode As New GBString
    Public B2BTown As New GBString
    Public B2BCountry As New GBString
    Public B2BMail As New GBString
    Public B2BDefaultPayment As New GBString
    Public B2BPaymentExp As New GBString
    Public B2BPaymentExpCalc As New GBString

    Public B2BDebit As New GBDouble
    Public B2BCredit As New GBDouble
    Public B2BBalance As New GBDouble

    ''' <summary>
    ''' Starts at 1 in the customer constructor and is the last field of every ToString line.
    ''' </summary>
    Public LetterLevel As Integer
    Public InsertDate As New GBDate
    Public LetterPrinted As New GBBoolean
    Public LetterDate As New GBDate
    
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies the customer's values into the letter's own fields, so the letter does not read from
    ''' B2B afterwards; debit and credit come from the caller, not from B2B.
    ''' </summary>
    Public Sub New(ByVal B2B As GContractCustomer, ByVal debit As Double, ByVal credit As Double)
        ' The value from GB.InternalRef() becomes the key that Find and the two detail queries
        ' use.
        InternalRef.Value = GBasicGBGlobal_definst.GB.InternalRef()
        B2BCode.Value = B2B.Code.Value
        B2BCompanyCode.Value = B2B.CompanyCode.Value
        B2BName.Value = B2B.Name.Value
        B2BNationality.Value = B2B.Nationality.Value
        ' A non-empty billing first address line switches the whole address block to the billing
        ' fields. Otherwise every field, including the surname, comes from the main contact. The
        ' billing fields have no surname, so that branch blanks it.
        If Not String.IsNullOrEmpty(B2B.BAddress1.Value) Then
            B2BContactName.Value = B2B.BContactName.Value
            B2BContactSurname.Value = String.Empty
            B2BAddress1.Value = B2B.BAddress1.Value
            B2BAddress2.Value = B2B.BAddress2.Value
            B2BAddress3.Value = B2B.BAddress3.Value
            B2BCountry.Value = B2B.BCountry.Value
            B2BMail.Value = B2B.BMail.Value
            B2BTown.Value = B2B.BTown.Value
            B2BZipCode.Value = B2B.BPostCode.Value
        Else
            B2BContactName.Value = B2B.ContactName.Value
            B2BContactSurname.Value = B2B.ContactSurName.Value
            B2BAddress1.Value = B2B.Address1.Value
            B2BAddress2.Value = B2B.Address2.Value
            B2BAddress3.Value = B2B.Address3.Value
            B2BCountry.Value = B2B.Country.Value
            B2BMail.Value = B2B.Mail.Value
            B2BTown.Value = B2B.Town.Value
            B2BZipCode.Value = B2B.PostCode.Value
        End If

        B2BDefaultPayment.Value = B2B.DefaultPayment.Value
        B2BPaymentExp.Value = B2B.DateOfPayment.Value
        B2BPaymentExpCalc.Value = B2B.DateOfPaymentType.Value

        B2BDebit.Value = debit
        B2BCredit.Value = credit
        ' Credit minus debit, so it is negative when the customer owes: debit 150 and credit 100
        ' give -50.
        B2BBalance.Value = credit - debit

        ' A new letter is level 1, unprinted and has a null letter date; InsertDate is not set
        ' here.
        LetterLevel = 1
        LetterPrinted.Value = False
        LetterDate.SetDateNull()
    End Sub

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        AddNew = MLetter.AddNewLetter(Me, GCommit)
    End Function

    Public Function Find(ByVal InternalRef As GBDouble) As Boolean
        Find = MLetter.FindLetter(InternalRef, Me)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = MLetter.DeleteLetter(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Update = MLetter.UpdateLetter(Me, GCommit)
    End Function

    ''' <summary>
    ''' Both queries filter on InternalRef and InsertDate, so they need a letter whose InsertDate
    ''' has been filled, since the constructor leaves it unset; they differ only in the
    ''' ELetterDetailType requested.
    ''' </summary>
    Public Function GetLateInvoice() As List(Of GLetterDetail)
        GetLateInvoice = MLetter.FindLetterDetails(InternalRef, ELetterDetailType.ELDInvoiceMustBePaid, InsertDate, True)
    End Function

    Public Function GetInvoiceToPay() As List(Of GLetterDetail)
        GetInvoiceToPay = MLetter.FindLetterDetails(InternalRef, ELetterDetailType.ELDInvoiceToPay, InsertDate, True)
    End Function

    ''' <summary>
    ''' Writes 17 semicolon-separated fields: code, nationality, name, contact, address, mail,
    ''' payment mode, debit, credit, balance and level. The balance is written as its absolute
    ''' value, so -50 and 50 print alike. Company code and payment terms are left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim debit As New GBString
        debit.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(B2BDebit.Value, True)
        Dim credit As New GBString
        credit.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(B2BCredit.Value, True)
        Dim Balance As New GBString
        Balance.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(Math.Abs(B2BBalance.Value), True)
        Return B2BCode.ToStringFile & ";" & B2BNationality.ToStringFile & ";" & B2BName.ToStringFile & ";" & B2BContactName.ToStringFile & ";" & B2BContactSurname.ToStringFile & ";" & B2BAddress1.ToStringFile & ";" & B2BAddress2.ToStringFile & ";" & B2BAddress3.ToStringFile & ";" & B2BZipCode.ToStringFile & ";" & B2BTown.ToStringFile & ";" & B2BCountry.ToStringFile & ";" & B2BMail.ToStringFile & ";" & B2BDefaultPayment.ToStringFile & ";" & debit.ToStringFile & ";" & credit.ToStringFile & ";" & Balance.ToStringFile & ";" & LetterLevel.ToString
    End Function
End Class

Public Class GLetterDetail
    Public LetterInternalRef As New GBDouble
    Public ItemCode As New GBString
    Public ItemDate As New GBDate
    Public ItemAmount As New GBDouble
    Public ItemType As ELetterDetailType

    Public Function AddNew(ByVal Commit As Boolean) As Boolean
        AddNew = MLetter.AddNewLetterDetail(Me, Commit)
    End Function

    Public Function Find(ByVal Letter As GLetter, ByVal Code As GBString) As Boolean
        Find = MLetter.FindLetterDetail(Letter.InternalRef, Code, Me)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = MLetter.DeleteLetterDetails(Me, GCommit)
    End Function

    ''' <summary>
    ''' Produces code;date;amount, and ToShortDateString makes the date format follow the current
    ''' culture.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim Amount As New GBString
        Amount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(ItemAmount.Value, True)
        Return ItemCode.ToStringFile & ";" & ItemDate.Value.ToShortDateString & ";" & Amount.ToStringFile
    End Function
End Class

''' <summary>
''' Chooses a template file per letter level and nationality; Find passes those two values to
''' MLetter.
''' </summary>
Public Class GletterConfig
    Public Const NoNationality As String = "_ANY_"
    Public Const SecondLang As String = "_LG2_"

    Public LetterLevel As Integer
    Public Nationality As New GBString
    Public TemplatePath As New GBString

    Public Sub New()

    End Sub

    Public Sub New(ByVal Level As Integer, ByVal Nationality As String, ByVal TemplateFile As String)
        LetterLevel = Level
        Me.Nationality.Value = Nationality
        TemplatePath.Value = TemplateFile
    End Sub

    Public Function Addnew(ByVal GCommit As Boolean) As Boolean
        Addnew = MLetter.AddNewLetterConfig(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Update = MLetter.UpdateLetterConfig(Me, GCommit)
    End Function

    Public Function Find(ByVal Level As Integer, ByVal Nationality As GBString) As Boolean
        Find = MLetter.FindLetterConfig(Level, Nationality, Me)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = MLetter.DeleteLetterConfig(Me, GCommit)
    End Function
End Class

''' <summary>
''' Records a language for one info list item, keyed by company code, list code and item code, which
''' the constructor copies from the item.
''' </summary>
Public Class GLanguage
    Public CompanyCode As New GBString
    Public InfoListItem_List As New GBString
    Public InfoListItem_Code As New GBString
    Public ILanguage As New GBString

    Public Sub New()

    End Sub

    Public Sub New(ByVal Item As GData.GInfoListItem, ByVal Language As String)
        CompanyCode.Value = Item.CompanyCode.Value
        InfoListItem_List.Value = Item.InfoList_Code.Value
        InfoListItem_Code.Value = Item.Code.Value
        ILanguage.Value = Language
    End Sub

    Public Function Addnew(ByVal GCommit As Boolean) As Boolean
        Addnew = MLetter.AddNewLanguage(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Update = MLetter.UpdateLanguage(Me, GCommit)
    End Function

    ''' <summary>
    ''' Takes the whole item rather than the codes held in the fields, so those fields need not be
    ''' set before the lookup.
    ''' </summary>
    Public Function Find(ByVal Item As GData.GInfoListItem) As Boolean
        Find = MLetter.FindLanguage(Item, Me)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = MLetter.DeleteLanguage(Me, GCommit)
    End Function
End Class
