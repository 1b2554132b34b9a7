' Both functions decide whether an order may be paid on credit by reading a contract customer's
' TermPaymentForInternet flag into a ByRef argument, returning whether the lookup succeeded. One
' finds the customer by company and code; the other reaches it from a B2B contact via its
' G7B2BCODE attribute and a partner B2B record.
Imports GBasic
Partial Public Class GSaleGenerator

    Private Function GetOnCreditSetting(ByVal CompanyCode As GBString, _
                                        ByVal ContractCustomer_Code As GBString, _
                                        ByRef onCredit As Boolean) As Boolean
        ' get settings for credit
        Dim contractCustomer As New GData.GContractCustomer()
        If GDataGDGlobal_definst.GD.FindContractCustomer(CompanyCode, ContractCustomer_Code, contractCustomer) Then
            onCredit = contractCustomer.TermPaymentForInternet.Value
        Else
            ' On a failed lookup the existing [Error] is traced, raised as ErrorEvent at error
            ' level and logged; onCredit keeps its prior value.
            trace.Print(SelraLia.TraceLevel.Error, [Error].message.Message)
            [Error].Level = GDeclaration.EErrorLevel.ELError
            RaiseEvent ErrorEvent([Error])
            HistoryLog.Log([Error].message.Message & "(" & [Error].Info & ")", True, True)
            Return False
        End If
        Return True
    End Function

    Private Function CheckB2B(ByVal ST As IntegrationOrder, _
                                ByVal B2BContact As GDta.GB2BContact, _
                                ByRef OnCredit As Boolean) As Boolean
        Dim contactAttribute As New GDta.GContactAttribute
        ' Each failed lookup below returns False without raising any error and leaves OnCredit
        ' untouched.
        If Not contactAttribute.Find(B2BContact, New GBString("G7B2BCODE")) Then Return False

        Dim PartnerB2B As New GDta.GPartnerB2B()
        If Not PartnerB2B.Find(ST.Partner_CompanyCode, ST.Partner_Code, contactAttribute.StringValue) Then Return False


        Dim contractCustomer As New GData.GContractCustomer()
        If Not GDataGDGlobal_definst.GD.FindContractCustomer(B2BContact.CompanyCode, PartnerB2B.ContractCustomer_Code, contractCustomer) Then Return False

        ' The contact is linked to the found customer and saved with UpdateNeeded cleared before
        ' success is returned.
        B2BContact.ContractCustomer_Code.Value = contractCustomer.Code.Value
        B2BContact.ContractCustomer_CompanyCode.Value = contractCustomer.CompanyCode.Value
        B2BContact.UpdateNeeded.Value = False
        OnCredit = contractCustomer.TermPaymentForInternet.Value
        B2BContact.Update(False)
        Return True
    End Function


End Class
