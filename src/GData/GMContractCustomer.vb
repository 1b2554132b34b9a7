Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration
Imports System.Collections.Generic
Imports System.Text

''' <summary>
''' Data access for contract customers, contracts and their price group, invoice group and cash desk
''' model links. Each write method takes GCommit to decide whether it opens and ends its own
''' transaction. Failures come back as False, with details set on GGlobal.GDI.Error.
''' </summary>
Friend Class GMContractCustomer

    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMContractCustomer

    ' ContractCustomer
    Private Enum Error_renamed
        ''' <summary>
        ''' These members are used as message numbers with Error.Init and FindMessage. Their
        ''' positions pick the text, so reordering or inserting members changes the messages shown.
        ''' </summary>
        EFindContractCustomer
        EFindContract
        EColumnCode
        EColumnName
        EColumnZipCode
        EColumnTown
        EColumnCountry
        EColumnClientType
        EColumnExternalReference
        EColumnCompanyCode
    End Enum

    ''' <summary>
    ''' Open cursor shared by FindFirstContractCustomer and FindNextContractCustomer. It stays open
    ''' between calls and is closed when it runs out, so only one such walk can be in progress per
    ''' instance.
    ''' </summary>
    Private ContractCustomerResultSet As GBasic.GMDBResultSet

    ''' <summary>Find list of contract customer from name (eventually equal to *)</summary>
    ''' <param name="CompanyCode">CompanyCode of the company.</param>
    ''' <param name="Label">Label of the contract customer.</param>
    ''' <param name="contractCustomerList">List of ContractCustomer.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    Public Function FindContractCustomerListWithLabel(ByVal CompanyCode As GBasic.GBString, ByVal Label As GBasic.GBString, ByRef contractCustomerList As GCollectionGContractCustomer) As Boolean

        Dim mySelect As String
        Dim mKeySet As GBasic.GMDBResultSet = Nothing
        Dim MyOk As Boolean
        Dim MyContractCustomer As GContractCustomer
        MyOk = True
        ' The list is replaced before the query, so on failure the caller gets an empty list, not
        ' its old one.
        contractCustomerList = New GCollectionGContractCustomer

        ' Get results
        mySelect = _
          "SELECT CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town," + _
          "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob," + _
          "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_CompanyCode,CustomerType,DateOfPayment_CompanyCode," + _
          "DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,BillingPeriod_CompanyCode,BillingPeriod,DefaultPayment_CompanyCode," + _
          "DefaultPayment,Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,OrderEntry,InvoicingWithGroup,ContractType,Valid," + _
          "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,BAddress1,BAddress2,BAddress3,BPostCode,BTown," + _
          "BCountry, BTelephonNumber,BFaxNumber,BMail,BContactName,Group_CompanyCode,Group_Code,Group_Type,PaymentGroup_CompanyCode," + _
          "PaymentGroup_Code,PaymentGroup_Type,Contract_CompanyCode,Contract_Code,Account_Code, Account_CompanyCode,TaxID,DeliveryNoteValid," + _
          "SmallDeliveryNote,BigDeliveryNote,DeliveryNoteCopyQuantity,ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code," + _
          "RideContract_Code,RideContract_CompanyCode,TermPaymentForInternet"
        mySelect = mySelect & " FROM ContractCustomer"
        mySelect = mySelect & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        mySelect = mySelect & " AND Name" & Label.VBtoSQLEgal
        ' Rows come in the company's B2B customer order.
        mySelect = mySelect & GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTB2BCustomer, "")
        MyOk = GGlobal.MDB.ExecuteQueryWithResultNoNbr(mySelect, mKeySet)
        If MyOk Then
            While mKeySet.EOF = False
                ' Init MyContractCustomer
                MyContractCustomer = New GContractCustomer
                ' A new object is made per row, because the collection keeps a reference to each
                ' one.
                InitContractCustomerFromResultSet(mKeySet, MyContractCustomer)
                ' Move result to collection
                contractCustomerList.Add(MyContractCustomer)
                mKeySet.MoveNext()
            End While
        End If

        If mKeySet IsNot Nothing Then
            mKeySet.Close()
        End If

        ' Return result
        FindContractCustomerListWithLabel = MyOk
    End Function

    ''' <summary>Find a contract customer with its company code and its code.</summary>
    ''' <param name="CompanyCode">Contract company code.</param>
    ''' <param name="Code">Contract code.</param>
    ''' <param name="ContractCustomer">Loaded contract customer.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    Public Function FindContractCustomer(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef ContractCustomer As GData.GContractCustomer) As Boolean

        ' ContractCustomer must already be an instance, because its fields are filled in place,
        ' not replaced.
        Dim mySelect As String
        Dim mKeySet As GBasic.GMDBResultSet = Nothing
        Dim MyOk As Boolean
        Dim MyCount As Integer

        MyOk = True

        ' Get object list
        mySelect = _
            "SELECT CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town," + _
            "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob," + _
            "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_companyCode,CustomerType,DateOfPayment_CompanyCode," + _
            "DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,BillingPeriod_CompanyCode,BillingPeriod,DefaultPayment_CompanyCode," + _
            "DefaultPayment,Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,OrderEntry,InvoicingWithGroup,ContractType,Valid," + _
            "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,BAddress1,BAddress2,BAddress3,BPostCode,BTown," + _
            "BCountry, BTelephonNumber,BFaxNumber,BMail,BContactName,Group_CompanyCode,Group_Code,Group_Type,PaymentGroup_CompanyCode," + _
            "PaymentGroup_Code,PaymentGroup_Type,Contract_CompanyCode,Contract_Code,Account_Code, Account_CompanyCode,TaxID,DeliveryNoteValid," + _
            "SmallDeliveryNote,BigDeliveryNote,DeliveryNoteCopyQuantity,ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code," + _
            "RideContract_Code,RideContract_CompanyCode,TermPaymentForInternet"
        mySelect = mySelect & " FROM ContractCustomer "
        mySelect = mySelect & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        mySelect = mySelect & " AND Code" & Code.VBtoSQLEgal
        MyOk = GGlobal.MDB.ExecuteQueryWithResult(mySelect, mKeySet, MyCount)
        If MyOk Then
            ' Both zero rows and duplicates are errors, and the message for EFindContractCustomer
            ' is logged with the key.
            If MyCount <> 1 Then
                ' Error : Not one and only one result
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_renamed.EFindContractCustomer, EErrorLevel.ELError, "GMContractCustomer", "FindContractCustomer", CompanyCode.Value & " " & Code.Value)
                '************
                MyOk = False
            Else
                ' Move result to object
                InitContractCustomerFromResultSet(mKeySet, ContractCustomer)
            End If
        End If
        ' remove resultset if not all rows have been read
        If Not mKeySet Is Nothing Then
            ' The set is closed on every path, including the error ones, since it may still hold
            ' rows.
            mKeySet.Close()
        End If

        ' Return result
        FindContractCustomer = MyOk
    End Function

    ''' <summary>Find first contract customer.</summary>
    ''' <param name="Company">Company.</param>
    ''' <param name="WithSuppliers"><b>True</b> if we must take into account suppliers's configuration, <b>False</b> else.</param>
    ''' <param name="ContractCustomer">Contract customer object to fill.</param>
    ''' <returns>Return TRUE if no error else FALSE.</returns>
    Public Function FindFirstContractCustomer(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef ContractCustomer As GData.GContractCustomer) As Boolean

        Dim mySelect As String
        Dim MyCount As Integer
        Dim MyOk As Boolean
        MyOk = True

        ' Get object list
        mySelect = _
            "SELECT CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town," + _
            "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob," + _
            "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_companyCode,CustomerType,DateOfPayment_CompanyCode," + _
            "DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,BillingPeriod_CompanyCode,BillingPeriod,DefaultPayment_CompanyCode," + _
            "DefaultPayment,Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,OrderEntry,InvoicingWithGroup,ContractType,Valid," + _
            "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,BAddress1,BAddress2,BAddress3,BPostCode,BTown," + _
            "BCountry, BTelephonNumber,BFaxNumber,BMail,BContactName,Group_CompanyCode,Group_Code,Group_Type,PaymentGroup_CompanyCode," + _
            "PaymentGroup_Code,PaymentGroup_Type,Contract_CompanyCode,Contract_Code,Account_Code, Account_CompanyCode,TaxID,DeliveryNoteValid," + _
            "SmallDeliveryNote,BigDeliveryNote,DeliveryNoteCopyQuantity,ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code," + _
            "RideContract_Code,RideContract_CompanyCode,TermPaymentForInternet"
        mySelect = mySelect & " FROM ContractCustomer "
        mySelect = mySelect & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        ' Rows come in the B2B customer order configured for the company, which is the order
        ' FindFirst and FindNext walk.
        mySelect = mySelect & GGlobal.GDI.OrderByClause(Company.Code, GDeclaration.EDataType.EDTB2BCustomer, "")

        ' The result set goes into the field, not a local, so FindNextContractCustomer can
        ' continue from it.
        MyOk = GGlobal.MDB.ExecuteQueryWithResult(mySelect, ContractCustomerResultSet, MyCount)
        ' No rows is reported as False, like a query error, so the caller cannot tell the two
        ' apart by the return value.
        If MyCount = 0 Then
            If ContractCustomerResultSet IsNot Nothing Then
                ContractCustomerResultSet.Close()
            End If
            MyOk = False
        End If

        If MyOk Then
            InitContractCustomerFromResultSet(ContractCustomerResultSet, ContractCustomer)
        End If
        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "FindFirstContractCustomer"
            GGlobal.GDI.Error.Info = Company.Code.Value
        End If

        ' Return result
        FindFirstContractCustomer = MyOk
    End Function

    ''' <summary>Find a contract customer with its external reference.</summary>
    ''' <param name="ExternalRef">Contract customer external reference.</param>
    ''' <returns>Returns the contract customers list if found or Nothing in all over cases.</returns>
    Public Function FindContractCustomerByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GContractCustomer)

        Dim mySelect As String
        Dim MyCount As Integer
        Dim mKeySet As GBasic.GMDBResultSet = Nothing
        Dim MyContractCustomer As GContractCustomer
        Dim MyList As GBasic.GGenericCollection(Of GContractCustomer) = Nothing

        mySelect = _
            "SELECT CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town," + _
            "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob," + _
            "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_companyCode,CustomerType,DateOfPayment_CompanyCode," + _
            "DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,BillingPeriod_CompanyCode,BillingPeriod,DefaultPayment_CompanyCode," + _
            "DefaultPayment,Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,OrderEntry,InvoicingWithGroup,ContractType,Valid," + _
            "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,BAddress1,BAddress2,BAddress3,BPostCode,BTown," + _
            "BCountry, BTelephonNumber,BFaxNumber,BMail,BContactName,Group_CompanyCode,Group_Code,Group_Type,PaymentGroup_CompanyCode," + _
            "PaymentGroup_Code,PaymentGroup_Type,Contract_CompanyCode,Contract_Code,Account_Code, Account_CompanyCode,TaxID,DeliveryNoteValid," + _
            "SmallDeliveryNote,BigDeliveryNote,DeliveryNoteCopyQuantity,ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code," + _
            "RideContract_Code,RideContract_CompanyCode,TermPaymentForInternet"
        mySelect = mySelect & " FROM ContractCustomer "
        ' There is no company condition: customers of every company with this reference are
        ' returned.
        mySelect = mySelect & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal
        ' Nothing means the query failed, and an empty list means no match.
        If GGlobal.MDB.ExecuteQueryWithResult(mySelect, mKeySet, MyCount) Then
            MyList = New GBasic.GGenericCollection(Of GContractCustomer)
            While mKeySet.EOF = False
                ' Init MyContractCustomer
                MyContractCustomer = New GContractCustomer
                InitContractCustomerFromResultSet(mKeySet, MyContractCustomer)
                ' Move result to collection
                MyList.Add(MyContractCustomer)
                mKeySet.MoveNext()
            End While
        End If
        If mKeySet IsNot Nothing Then
            mKeySet.Close()
        End If

        Return MyList
    End Function

    ''' <summary>Find all contract customer by contract and contract customer type.</summary>
    ''' <param name="Type">Contract customer type.</param>
    ''' <param name="contract">The contract for which we are looking for all customers.</param>
    ''' <returns>Returns the customer contracts list.</returns>
    Public Function FindAllContractCustomerByContractAndType(ByVal type As GBasic.GBString, ByVal contract As GDeclaration.EContractCUType) As GBasic.GGenericCollection(Of GContractCustomer)
        Dim mySelect As String
        Dim myCount As Integer
        Dim mKeySet As GBasic.GMDBResultSet = Nothing
        Dim myContractCustomer As GContractCustomer
        Dim myList As GBasic.GGenericCollection(Of GContractCustomer) = Nothing

        mySelect = "SELECT CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town," + _
            "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob," + _
            "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_companyCode,CustomerType,DateOfPayment_CompanyCode," + _
            "DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,BillingPeriod_CompanyCode,BillingPeriod,DefaultPayment_CompanyCode," + _
            "DefaultPayment,Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,OrderEntry,InvoicingWithGroup,ContractType,Valid," + _
            "InsertDate,UpdateDate,ActCalendar_CompanyCode,ActCalendar_Code,ActCalendar_Type,BAddress1,BAddress2,BAddress3,BPostCode,BTown," + _
            "BCountry, BTelephonNumber,BFaxNumber,BMail,BContactName,Group_CompanyCode,Group_Code,Group_Type,PaymentGroup_CompanyCode," + _
            "PaymentGroup_Code,PaymentGroup_Type,Contract_CompanyCode,Contract_Code,Account_Code, Account_CompanyCode,TaxID,DeliveryNoteValid," + _
            "SmallDeliveryNote,BigDeliveryNote,DeliveryNoteCopyQuantity,ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code," + _
            "RideContract_Code,RideContract_CompanyCode,TermPaymentForInternet"
        mySelect = mySelect & " FROM ContractCustomer "
        ' ECCUTContract also takes rows with ContractType 0, so those count as contract customers.
        If contract = GDeclaration.EContractCUType.ECCUTContract Then
            mySelect = mySelect & " WHERE (ContractType=" & CInt(contract)
            mySelect = mySelect & " OR ContractType=" & 0 & ")"
        Else
            mySelect = mySelect & " WHERE ContractType=" & CInt(contract)
        End If
        ' A Nothing type drops the customer type condition.
        If type IsNot Nothing Then mySelect = mySelect & " AND CustomerType" & type.VBtoSQLEgal
        If GGlobal.MDB.ExecuteQueryWithResult(mySelect, mKeySet, myCount) Then
            myList = New GBasic.GGenericCollection(Of GContractCustomer)
            While mKeySet.EOF = False
                ' Init MyContractCustomer
                myContractCustomer = New GContractCustomer
                InitContractCustomerFromResultSet(mKeySet, myContractCustomer)
                ' Move result to collection
                myList.Add(myContractCustomer)
                mKeySet.MoveNext()
            End While
        End If
        If mKeySet IsNot Nothing Then
            mKeySet.Close()
        End If

        Return myList
    End Function

    ''' <summary>Find next contract customer with previously selected company.</summary>
    ''' <param name="ContractCustomer">Customer if no error else empty.</param>
    ''' <returns>Returns true if no error, false if error.</returns>
    Public Function FindNextContractCustomer(ByRef ContractCustomer As GData.GContractCustomer) As Boolean

        ' Call only after FindFirstContractCustomer returned True and before this method returned
        ' False, since the cursor field is used without a check. At the end the cursor is closed
        ' and False is returned with ContractCustomer left untouched.
        FindNextContractCustomer = True
        ContractCustomerResultSet.MoveNext()
        If ContractCustomerResultSet.EOF Then
            FindNextContractCustomer = False
            ContractCustomerResultSet.Close()
        End If
        If FindNextContractCustomer Then
            InitContractCustomerFromResultSet(ContractCustomerResultSet, ContractCustomer)
        End If

    End Function

    ''' <summary>Initialize a contract customer from information stored in a result set.</summary>
    ''' <param name="myResult">Result set containing information.</param>
    ''' <param name="ContractCustomer">Object to initialize.</param>
    Private Sub InitContractCustomerFromResultSet(ByRef myResult As GBasic.GMDBResultSet, ByRef ContractCustomer As GContractCustomer)

        ' Columns are read by name. Every SELECT that feeds this method must list all of them, so
        ' a new column goes into each of those select lists, the insert, the update and here.
        ContractCustomer.CompanyCode.SQLToVB(myResult.rdoColumns("CompanyCode").Value)
        ContractCustomer.Code.SQLToVB(myResult.rdoColumns("Code").Value)
        ContractCustomer.Name.SQLToVB(myResult.rdoColumns("Name").Value)
        ContractCustomer.Address1.SQLToVB(myResult.rdoColumns("Address1").Value)
        ContractCustomer.Address2.SQLToVB(myResult.rdoColumns("Address2").Value)
        ContractCustomer.Address3.SQLToVB(myResult.rdoColumns("Address3").Value)
        ContractCustomer.PostCode.SQLToVB(myResult.rdoColumns("PostCode").Value)
        ContractCustomer.Town.SQLToVB(myResult.rdoColumns("Town").Value)
        ContractCustomer.Country.SQLToVB(myResult.rdoColumns("Country").Value)
        ContractCustomer.TelephonNumber.SQLToVB(myResult.rdoColumns("TelephonNumber").Value)
        ContractCustomer.FaxNumber.SQLToVB(myResult.rdoColumns("FaxNumber").Value)
        ContractCustomer.Mail.SQLToVB(myResult.rdoColumns("Mail").Value)
        ContractCustomer.ContactName.SQLToVB(myResult.rdoColumns("ContactName").Value)
        ContractCustomer.ContactSurName.SQLToVB(myResult.rdoColumns("ContactSurName").Value)
        ContractCustomer.ContactJob.SQLToVB(myResult.rdoColumns("ContactJob").Value)
        ContractCustomer.ExternRef.SQLToVB(myResult.rdoColumns("ExternRef").Value)
        ContractCustomer.ActivityCode.SQLToVB(myResult.rdoColumns("ActivityCode").Value)
        ContractCustomer.LegalStatus.SQLToVB(myResult.rdoColumns("LegalStatus").Value)
        ContractCustomer.Comment.SQLToVB(myResult.rdoColumns("Comment").Value)
        ' Flag columns pass GGlobal.MDB.BaseType, so the conversion follows the database driver in
        ' use.
        ContractCustomer.Valid.SQLToVB(myResult.rdoColumns("Valid").Value, GGlobal.MDB.BaseType)
        ContractCustomer.InsertDate.SQLToVB(myResult.rdoColumns("InsertDate").Value)
        ContractCustomer.UpdateDate.SQLToVB(myResult.rdoColumns("UpdateDate").Value)
        ContractCustomer.ActCalendar_CompanyCode.SQLToVB(myResult.rdoColumns("ActCalendar_CompanyCode").Value)
        ContractCustomer.ActCalendar_Code.SQLToVB(myResult.rdoColumns("ActCalendar_Code").Value)
        ContractCustomer.ActCalendar_Type.SQLToVB(myResult.rdoColumns("ActCalendar_Type").Value)
        ContractCustomer.CustomerType_CompanyCode.SQLToVB(myResult.rdoColumns("CustomerType_CompanyCode").Value)
        ContractCustomer.CustomerType.SQLToVB(myResult.rdoColumns("CustomerType").Value)
        ContractCustomer.DateOfPayment_CompanyCode.SQLToVB(myResult.rdoColumns("DateOfPayment_CompanyCode").Value)
        ContractCustomer.DateOfPayment.SQLToVB(myResult.rdoColumns("DateOfPayment").Value)
        ContractCustomer.DateOfPaymentType_CompanyCode.SQLToVB(myResult.rdoColumns("DateOfPaymentType_CompanyCode").Value)
        ContractCustomer.DateOfPaymentType.SQLToVB(myResult.rdoColumns("DateOfPaymentType").Value)
        ContractCustomer.BillingPeriod_CompanyCode.SQLToVB(myResult.rdoColumns("BillingPeriod_CompanyCode").Value)
        ContractCustomer.BillingPeriod.SQLToVB(myResult.rdoColumns("BillingPeriod").Value)
        ContractCustomer.DefaultPayment_CompanyCode.SQLToVB(myResult.rdoColumns("DefaultPayment_CompanyCode").Value)
        ContractCustomer.DefaultPayment.SQLToVB(myResult.rdoColumns("DefaultPayment").Value)
        ContractCustomer.Nationality_CompanyCode.SQLToVB(myResult.rdoColumns("Nationality_CompanyCode").Value)
        ContractCustomer.Nationality.SQLToVB(myResult.rdoColumns("Nationality").Value)
        ContractCustomer.CashDeskPayment.SQLToVB(myResult.rdoColumns("CashDeskPayment").Value, GGlobal.MDB.BaseType)
        ContractCustomer.NumberOfVoucher.SQLToVB(myResult.rdoColumns("NumberOfVoucher").Value, GGlobal.MDB.BaseType)
        ContractCustomer.OrderEntry.SQLToVB(myResult.rdoColumns("OrderEntry").Value, GGlobal.MDB.BaseType)
        ContractCustomer.InvoicingWithGroup.SQLToVB(myResult.rdoColumns("InvoicingWithGroup").Value, GGlobal.MDB.BaseType)
        ' ContractType, the delivery note settings, the copy quantity and SortOrder are converted
        ' directly rather than through SQLToVB, so a NULL in these columns fails the conversion.
        ContractCustomer.ContractType = myResult.rdoColumns("ContractType").Value
        ContractCustomer.BAddress1.SQLToVB(myResult.rdoColumns("BAddress1").Value)
        ContractCustomer.BAddress2.SQLToVB(myResult.rdoColumns("BAddress2").Value)
        ContractCustomer.BAddress3.SQLToVB(myResult.rdoColumns("BAddress3").Value)
        ContractCustomer.BPostCode.SQLToVB(myResult.rdoColumns("BPostCode").Value)
        ContractCustomer.BTown.SQLToVB(myResult.rdoColumns("BTown").Value)
        ContractCustomer.BCountry.SQLToVB(myResult.rdoColumns("BCountry").Value)
        ContractCustomer.BTelephonNumber.SQLToVB(myResult.rdoColumns("BTelephonNumber").Value)
        ContractCustomer.BFaxNumber.SQLToVB(myResult.rdoColumns("BFaxNumber").Value)
        ContractCustomer.BMail.SQLToVB(myResult.rdoColumns("BMail").Value)
        ContractCustomer.BContactName.SQLToVB(myResult.rdoColumns("BContactName").Value)

        ContractCustomer.Group_CompanyCode.SQLToVB(myResult.rdoColumns("Group_CompanyCode").Value)
        ContractCustomer.Group_Code.SQLToVB(myResult.rdoColumns("Group_Code").Value)
        ContractCustomer.Group_Type.SQLToVB(myResult.rdoColumns("Group_Type").Value)
        ContractCustomer.PaymentGroup_CompanyCode.SQLToVB(myResult.rdoColumns("PaymentGroup_CompanyCode").Value)
        ContractCustomer.PaymentGroup_Code.SQLToVB(myResult.rdoColumns("PaymentGroup_Code").Value)
        ContractCustomer.PaymentGroup_Type.SQLToVB(myResult.rdoColumns("PaymentGroup_Type").Value)
        ContractCustomer.Contract_Code.SQLToVB(myResult.rdoColumns("Contract_Code").Value)
        ContractCustomer.Contract_CompanyCode.SQLToVB(myResult.rdoColumns("Contract_CompanyCode").Value)
        ContractCustomer.AccountCode.SQLToVB(myResult.rdoColumns("Account_Code").Value)
        ContractCustomer.AccountCompanyCode.SQLToVB(myResult.rdoColumns("Account_CompanyCode").Value)
        ContractCustomer.TaxID.SQLToVB(myResult.rdoColumns("TaxID").Value)
        ContractCustomer.DeliveryNoteValid.SQLToVB(myResult.rdoColumns("DeliveryNoteValid").Value)
        ContractCustomer.SmallDeliveryNote = CType(myResult.rdoColumns("SmallDeliveryNote").Value, GDeclaration.EDeliveryNoteProperties)
        ContractCustomer.BigDeliveryNote = CType(myResult.rdoColumns("BigDeliveryNote").Value, GDeclaration.EDeliveryNoteProperties)
        ContractCustomer.DeliveryNoteCopyQuantity = CType(myResult.rdoColumns("DeliveryNoteCopyQuantity").Value, Integer)
        ContractCustomer.ExternalRef.SQLToVB(myResult.rdoColumns("ExternalRef").Value)

        ContractCustomer.SortOrder = CType(myResult.rdoColumns("SortOrder").Value, Long)

        ContractCustomer.DunningDate_CompanyCode.SQLToVB(myResult.rdoColumns("DunningDate_CompanyCode").Value)
        ContractCustomer.DunningDate_Code.SQLToVB(myResult.rdoColumns("DunningDate_Code").Value)

        ContractCustomer.RideContract_Code.SQLToVB(myResult.rdoColumns("RideContract_Code").Value)
        ContractCustomer.RideContract_CompanyCode.SQLToVB(myResult.rdoColumns("RideContract_CompanyCode").Value)

        ContractCustomer.TermPaymentForInternet.SQLToVB(myResult.rdoColumns("TermPaymentForInternet").Value, GGlobal.MDB.BaseType)

    End Sub

    ''' <summary>Get the list of the sale price groupes in a contract.</summary>
    ''' <param name="contract">Contract.</param>
    ''' <param name="PGList">List of PriceGroup.</param>
    ''' <returns>Returns true if no error; false else.</returns>
    Public Function GetSalePriceGroupeList(ByVal contract As GContract, ByRef PGList As GBasic.GCollectionGCodeAndCompany) As Boolean

        Dim mKeySet As GBasic.GMDBResultSet = Nothing
        Dim mySelect As String
        Dim MyCount As Integer
        Dim MyOk As Boolean
        Dim PG As GBasic.GCodeAndCompany
        Dim MyString As New GBasic.GBString

        MyOk = True

        'initialisation of the list PGList
        PGList = New GBasic.GCollectionGCodeAndCompany

        ' Construct SQL select on relative three-column primary keys
        mySelect = "SELECT PriceGroup_CompanyCode,PriceGroup_Code"
        mySelect = mySelect & " FROM ContractPriceGroup"
        mySelect = mySelect & " WHERE CompanyCode" & contract.CompanyCode.VBtoSQLEgal
        mySelect = mySelect & " AND Contract_Code" & contract.Code.VBtoSQLEgal

        ' Find keys
        MyOk = GGlobal.MDB.ExecuteQueryWithResult(mySelect, mKeySet, MyCount)

        'loop on these keys
        If MyOk Then
            While mKeySet.EOF = False
                PG = New GBasic.GCodeAndCompany
                ' Store PriceGroup_Code in PG.Code
                MyString.SQLToVB(mKeySet.rdoColumns("PriceGroup_Code").Value)
                PG.Code = MyString.Value
                ' Store PriceGroup_CompanyCode in PG.Company
                MyString.SQLToVB(mKeySet.rdoColumns("PriceGroup_CompanyCode").Value)
                PG.CompanyCode = MyString.Value

                ' Add PriceGroup to the collection
                PGList.Add(PG)
                mKeySet.MoveNext()
            End While
            mKeySet.Close()
        End If

        GetSalePriceGroupeList = MyOk

    End Function

    ''' <summary>Add a new contract customer.</summary>
    ''' <param name="ContractCustomer">ContractCustomer to add.</param>
    ''' <param name="GCommit">Commit in database.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    Public Function AddNewContractCustomer(ByVal ContractCustomer As GContractCustomer, ByVal GCommit As Boolean) As Boolean

        Dim InsertDate As New GBasic.GBDate
        ' Contract 
        Dim myInsert As String
        Dim MyOk As Boolean
        MyOk = True

        ' Get actualisation date
        InsertDate.Value = Now

        ' Add command for fields
        myInsert = " INSERT INTO ContractCustomer (CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town,"
        myInsert = myInsert & "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob,"
        myInsert = myInsert & "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_CompanyCode,CustomerType,DateOfPayment_CompanyCode,"
        myInsert = myInsert & "DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,BillingPeriod_CompanyCode,BillingPeriod,"
        myInsert = myInsert & "DefaultPayment_CompanyCode,DefaultPayment,Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,"
        myInsert = myInsert & "OrderEntry, InvoicingWithGroup, ContractType, Valid, InsertDate, UpdateDate, ActCalendar_CompanyCode, ActCalendar_Code, ActCalendar_Type, "
        myInsert = myInsert & "BAddress1,BAddress2,BAddress3,BPostCode,BTown,BCountry, BTelephonNumber,BFaxNumber,BMail,"
        myInsert = myInsert & "BContactName,Group_CompanyCode,Group_Code,Group_Type,PaymentGroup_CompanyCode,PaymentGroup_Code,PaymentGroup_Type, Contract_CompanyCode,"
        myInsert = myInsert & "Contract_Code, Account_Code, Account_companycode,TaxID,DeliveryNoteValid,SmallDeliveryNote,BigDeliveryNote,DeliveryNoteCopyQuantity,"
        myInsert = myInsert & "ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code, RideContract_Code, RideContract_CompanyCode,TermPaymentForInternet)"

        ' Add command for values
        myInsert = myInsert & " VALUES (" & ContractCustomer.CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Code.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Name.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Address1.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Address2.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Address3.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.PostCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Town.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Country.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.TelephonNumber.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.FaxNumber.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Mail.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.ContactName.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.ContactSurName.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.ContactJob.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.ExternRef.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.ActivityCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.LegalStatus.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Comment.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.CustomerType_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.CustomerType.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.DateOfPayment_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.DateOfPayment.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.DateOfPaymentType_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.DateOfPaymentType.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BillingPeriod_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BillingPeriod.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.DefaultPayment_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.DefaultPayment.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Nationality_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Nationality.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.CashDeskPayment.VBtoSQL(GGlobal.MDB.BaseType)
        myInsert = myInsert & "," & ContractCustomer.NumberOfVoucher.VBtoSQL(GGlobal.MDB.BaseType)
        myInsert = myInsert & "," & ContractCustomer.OrderEntry.VBtoSQL(GGlobal.MDB.BaseType)
        myInsert = myInsert & "," & ContractCustomer.InvoicingWithGroup.VBtoSQL(GGlobal.MDB.BaseType)
        myInsert = myInsert & "," & ContractCustomer.ContractType
        myInsert = myInsert & "," & ContractCustomer.Valid.VBtoSQL(GGlobal.MDB.BaseType)
        ' InsertDate and UpdateDate get the same moment, so they are equal on a new row.
        myInsert = myInsert & "," & InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        myInsert = myInsert & "," & InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        myInsert = myInsert & "," & ContractCustomer.ActCalendar_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.ActCalendar_Code.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.ActCalendar_Type.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BAddress1.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BAddress2.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BAddress3.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BPostCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BTown.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BCountry.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BTelephonNumber.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BFaxNumber.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BMail.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.BContactName.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Group_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Group_Code.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Group_Type.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.PaymentGroup_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.PaymentGroup_Code.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.PaymentGroup_Type.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Contract_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.Contract_Code.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.AccountCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.AccountCompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.TaxID.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.DeliveryNoteValid.VBtoSQL(GGlobal.MDB.BaseType)
        myInsert = myInsert & "," & ContractCustomer.SmallDeliveryNote
        myInsert = myInsert & "," & ContractCustomer.BigDeliveryNote
        myInsert = myInsert & "," & ContractCustomer.DeliveryNoteCopyQuantity
        myInsert = myInsert & "," & ContractCustomer.ExternalRef.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.SortOrder
        myInsert = myInsert & "," & ContractCustomer.DunningDate_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.DunningDate_Code.VBtoSQL

        myInsert = myInsert & "," & ContractCustomer.RideContract_Code.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer.RideContract_CompanyCode.VBtoSQL

        myInsert = myInsert & "," & ContractCustomer.TermPaymentForInternet.VBtoSQL(GGlobal.MDB.BaseType)

        myInsert = myInsert & ")"

        ' Begin Transaction
        If GCommit Then
            ' With GCommit the statement runs in its own transaction. Without it, the caller is
            ' responsible for beginning and ending any transaction.
            MyOk = GGlobal.MDB.BeginTransaction
        End If

        ' Execute SQL order
        If MyOk Then MyOk = GGlobal.MDB.ExecuteQuery(myInsert)

        ' End Transaction
        If GCommit Then GGlobal.MDB.EndTransaction(MyOk)

        ' Error if any
        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "AddNewContractCustomer"
            GGlobal.GDI.Error.Info = ContractCustomer.CompanyCode.Value & " " & ContractCustomer.Code.Value
        End If

        ' Return result
        AddNewContractCustomer = MyOk
    End Function

    ''' <summary>Update a contract.</summary>
    ''' <param name="ContractCustomer">ContractCustomer to update.</param>
    ''' <param name="GCommit">Commit in database.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    ''' <remarks>CompanyCode and Code cannot be modified.</remarks>
    Public Function UpdateContractCustomer(ByVal ContractCustomer As GContractCustomer, ByVal GCommit As Boolean) As Boolean

        ' Contract 
        Dim myUpdate As String
        Dim MyOk As Boolean
        Dim UpdateDate As New GBasic.GBDate
        MyOk = True

        ' Get actualisation date
        UpdateDate.Value = Now

        ' Add command for fields
        myUpdate = "UPDATE ContractCustomer SET Name=" & ContractCustomer.Name.VBtoSQL
        myUpdate = myUpdate & ",Address1=" & ContractCustomer.Address1.VBtoSQL
        myUpdate = myUpdate & ",Address2=" & ContractCustomer.Address2.VBtoSQL
        myUpdate = myUpdate & ",Address3=" & ContractCustomer.Address3.VBtoSQL
        myUpdate = myUpdate & ",PostCode=" & ContractCustomer.PostCode.VBtoSQL
        myUpdate = myUpdate & ",Town=" & ContractCustomer.Town.VBtoSQL
        myUpdate = myUpdate & ",Country=" & ContractCustomer.Country.VBtoSQL
        myUpdate = myUpdate & ",TelephonNumber=" & ContractCustomer.TelephonNumber.VBtoSQL
        myUpdate = myUpdate & ",FaxNumber=" & ContractCustomer.FaxNumber.VBtoSQL
        myUpdate = myUpdate & ",Mail=" & ContractCustomer.Mail.VBtoSQL
        myUpdate = myUpdate & ",ContactName=" & ContractCustomer.ContactName.VBtoSQL
        myUpdate = myUpdate & ",ContactSurName=" & ContractCustomer.ContactSurName.VBtoSQL
        myUpdate = myUpdate & ",ContactJob=" & ContractCustomer.ContactJob.VBtoSQL
        myUpdate = myUpdate & ",ExternRef=" & ContractCustomer.ExternRef.VBtoSQL
        myUpdate = myUpdate & ",ActivityCode=" & ContractCustomer.ActivityCode.VBtoSQL
        myUpdate = myUpdate & ",LegalStatus=" & ContractCustomer.LegalStatus.VBtoSQL
        myUpdate = myUpdate & ",Comment=" & ContractCustomer.Comment.VBtoSQL
        myUpdate = myUpdate & ",CustomerType_CompanyCode=" & ContractCustomer.CustomerType_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ",CustomerType=" & ContractCustomer.CustomerType.VBtoSQL
        myUpdate = myUpdate & ",DateOfPayment_CompanyCode=" & ContractCustomer.DateOfPayment_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ",DateOfPayment=" & ContractCustomer.DateOfPayment.VBtoSQL
        myUpdate = myUpdate & ",DateOfPaymentType_CompanyCode=" & ContractCustomer.DateOfPaymentType_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ",DateOfPaymentType=" & ContractCustomer.DateOfPaymentType.VBtoSQL
        myUpdate = myUpdate & ",BillingPeriod_CompanyCode=" & ContractCustomer.BillingPeriod_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ",BillingPeriod=" & ContractCustomer.BillingPeriod.VBtoSQL
        myUpdate = myUpdate & ",DefaultPayment_CompanyCode=" & ContractCustomer.DefaultPayment_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ",DefaultPayment=" & ContractCustomer.DefaultPayment.VBtoSQL
        myUpdate = myUpdate & ",Nationality_CompanyCode=" & ContractCustomer.Nationality_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ",Nationality=" & ContractCustomer.Nationality.VBtoSQL
        myUpdate = myUpdate & ",CashDeskPayment=" & ContractCustomer.CashDeskPayment.VBtoSQL(GGlobal.MDB.BaseType)
        myUpdate = myUpdate & ",NumberOfVoucher=" & ContractCustomer.NumberOfVoucher.VBtoSQL(GGlobal.MDB.BaseType)
        myUpdate = myUpdate & ",OrderEntry=" & ContractCustomer.OrderEntry.VBtoSQL(GGlobal.MDB.BaseType)
        myUpdate = myUpdate & ",InvoicingWithGroup=" & ContractCustomer.InvoicingWithGroup.VBtoSQL(GGlobal.MDB.BaseType)
        myUpdate = myUpdate & ",ContractType=" & ContractCustomer.ContractType
        myUpdate = myUpdate & ",Valid=" & ContractCustomer.Valid.VBtoSQL(GGlobal.MDB.BaseType)
        myUpdate = myUpdate & ",UpdateDate=" & UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        myUpdate = myUpdate & ",ActCalendar_CompanyCode=" & ContractCustomer.ActCalendar_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ",ActCalendar_Code=" & ContractCustomer.ActCalendar_Code.VBtoSQL
        myUpdate = myUpdate & ",ActCalendar_Type=" & ContractCustomer.ActCalendar_Type.VBtoSQL
        myUpdate = myUpdate & ",BAddress1=" & ContractCustomer.BAddress1.VBtoSQL
        myUpdate = myUpdate & ",BAddress2=" & ContractCustomer.BAddress2.VBtoSQL
        myUpdate = myUpdate & ",BAddress3=" & ContractCustomer.BAddress3.VBtoSQL
        myUpdate = myUpdate & ",BPostCode=" & ContractCustomer.BPostCode.VBtoSQL
        myUpdate = myUpdate & ",BTown=" & ContractCustomer.BTown.VBtoSQL
        myUpdate = myUpdate & ",BCountry=" & ContractCustomer.BCountry.VBtoSQL
        myUpdate = myUpdate & ",BTelephonNumber=" & ContractCustomer.BTelephonNumber.VBtoSQL
        myUpdate = myUpdate & ",BFaxNumber=" & ContractCustomer.BFaxNumber.VBtoSQL
        myUpdate = myUpdate & ",BMail=" & ContractCustomer.BMail.VBtoSQL
        myUpdate = myUpdate & ",BContactName=" & ContractCustomer.BContactName.VBtoSQL
        myUpdate = myUpdate & ",Group_CompanyCode=" & ContractCustomer.Group_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ",Group_Type=" & ContractCustomer.Group_Type.VBtoSQL
        myUpdate = myUpdate & ",Group_Code=" & ContractCustomer.Group_Code.VBtoSQL
        myUpdate = myUpdate & ",PaymentGroup_CompanyCode=" & ContractCustomer.PaymentGroup_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ",PaymentGroup_Type=" & ContractCustomer.PaymentGroup_Type.VBtoSQL
        myUpdate = myUpdate & ",PaymentGroup_Code=" & ContractCustomer.PaymentGroup_Code.VBtoSQL
        myUpdate = myUpdate & ",Contract_CompanyCode=" & ContractCustomer.Contract_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ",Contract_Code=" & ContractCustomer.Contract_Code.VBtoSQL
        myUpdate = myUpdate & ",Account_CompanyCode = " & ContractCustomer.AccountCompanyCode.VBtoSQL
        myUpdate = myUpdate & ",Account_Code = " & ContractCustomer.AccountCode.VBtoSQL
        myUpdate = myUpdate & ",TaxID=" & ContractCustomer.TaxID.VBtoSQL
        myUpdate = myUpdate & ",DeliveryNoteValid=" & ContractCustomer.DeliveryNoteValid.VBtoSQL(GGlobal.MDB.BaseType)
        myUpdate = myUpdate & ",SmallDeliveryNote=" & ContractCustomer.SmallDeliveryNote
        myUpdate = myUpdate & ",BigDeliveryNote=" & ContractCustomer.BigDeliveryNote
        myUpdate = myUpdate & ",DeliveryNoteCopyQuantity=" & ContractCustomer.DeliveryNoteCopyQuantity
        myUpdate = myUpdate & ",ExternalRef=" & ContractCustomer.ExternalRef.VBtoSQL
        myUpdate = myUpdate & ",SortOrder=" & ContractCustomer.SortOrder
        myUpdate = myUpdate & ",DunningDate_CompanyCode=" & ContractCustomer.DunningDate_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ",DunningDate_Code=" & ContractCustomer.DunningDate_Code.VBtoSQL
        myUpdate = myUpdate & ",RideContract_Code=" & ContractCustomer.RideContract_Code.VBtoSQL
        myUpdate = myUpdate & ",RideContract_CompanyCode=" & ContractCustomer.RideContract_CompanyCode.VBtoSQL

        myUpdate = myUpdate & ",TermPaymentForInternet=" & ContractCustomer.TermPaymentForInternet.VBtoSQL(GGlobal.MDB.BaseType)

        ' Construct SQL select on relative three-column primary key
        myUpdate = myUpdate & " WHERE CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
        myUpdate = myUpdate & " AND Code" & ContractCustomer.Code.VBtoSQLEgal

        ' Begin Transaction
        If GCommit Then
            MyOk = GGlobal.MDB.BeginTransaction
        End If

        ' Execute SQL order
        If MyOk Then MyOk = GGlobal.MDB.ExecuteQuery(myUpdate)

        ' End Transaction
        If GCommit Then GGlobal.MDB.EndTransaction(MyOk)

        ' Error if any
        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "UpdateContractCustomer"
            GGlobal.GDI.Error.Info = ContractCustomer.CompanyCode.Value & " " & ContractCustomer.Code.Value
        End If

        ' Return result
        UpdateContractCustomer = MyOk
    End Function

    ''' <summary>Update the sort order of the contracts.</summary>
    ''' <param name="ContractCustomers">List of contract customers in the right order.</param>
    ''' <param name="GCommit">Commit in database.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    ''' <remarks>CompanyCode and Code cannot be modified.</remarks>
    Public Function UpdateContractCustomerSortOrder(ByVal ContractCustomers As List(Of GContractCustomer), ByVal GCommit As Boolean) As Boolean

        ' Numbers the given customers 1, 2, 3 and so on in list order. Then every other customer
        ' of the last listed customer's company gets the next number. With three listed customers,
        ' the rest all get 4 and sort after them.
        Dim myUpdate As String
        Dim MyOk As Boolean
        Dim sortOrder As Long = 1
        Dim companyCode As New GBasic.GBString

        ' Initialize return value
        MyOk = False

        ' Reset the last listed customer's company
        If ContractCustomers.Count > 0 Then companyCode.Value = ContractCustomers(ContractCustomers.Count - 1).CompanyCode.Value
        MyOk = ResetContractCustomerSortOrder(GCommit, companyCode)
        If MyOk Then

            ' Begin Transaction
            If GCommit Then
                ' The reset clears SortOrder for every row of that company and ends its own
                ' transaction before this one begins. A failure below therefore leaves those rows
                ' at 0.
                MyOk = GGlobal.MDB.BeginTransaction
            End If

            ' For each contract customer...
            For Each contractCustomer As GContractCustomer In ContractCustomers

                ' Update sort order of this contract customer
                myUpdate = "UPDATE ContractCustomer SET"
                myUpdate = myUpdate & " SortOrder=" & sortOrder

                ' Construct SQL select on relative three-column primary key
                myUpdate = myUpdate & " WHERE CompanyCode" & contractCustomer.CompanyCode.VBtoSQLEgal
                myUpdate = myUpdate & " AND Code" & contractCustomer.Code.VBtoSQLEgal

                ' Execute SQL order
                If MyOk Then MyOk = GGlobal.MDB.ExecuteQuery(myUpdate)

                ' Next customer will have sort order incremented
                companyCode.Value = contractCustomer.CompanyCode.Value
                ' companyCode ends up holding the company of the last listed customer, and it
                ' selects the rows for the catch-all update below.
                sortOrder = sortOrder + 1

                ' If error, exit loop
                If MyOk = False Then
                    GGlobal.GDI.Error.Class = "GMContractCustomer"
                    GGlobal.GDI.Error.Method = "UpdateContractCustomerSortOrder"
                    GGlobal.GDI.Error.Info = contractCustomer.CompanyCode.Value & " " & contractCustomer.Code.Value
                    Exit For
                End If
            Next

            If MyOk Then

                ' Update sort order of other contract customers: default sort order = 0
                myUpdate = "UPDATE ContractCustomer SET"
                ' Rows still at 0 were not in the list. They all share the number after the last
                ' listed one, so they sort after the listed customers.
                myUpdate = myUpdate & " SortOrder=" & sortOrder
                myUpdate = myUpdate & " WHERE CompanyCode" & companyCode.VBtoSQLEgal
                myUpdate = myUpdate & " AND SortOrder=0"

                ' Execute SQL order
                MyOk = GGlobal.MDB.ExecuteQuery(myUpdate)

                ' If error
                If MyOk = False Then
                    GGlobal.GDI.Error.Class = "GMContractCustomer"
                    GGlobal.GDI.Error.Method = "UpdateContractCustomerSortOrder"
                    GGlobal.GDI.Error.Info = companyCode.Value
                End If
            End If

            ' End Transaction
            If GCommit Then
                GGlobal.MDB.EndTransaction(MyOk)
            End If
        End If

        ' Return result
        Return MyOk
    End Function

    ''' <summary>Delete a contract customer in database.</summary>
    ''' <param name="ContractCustomer">Contract customer to delete.</param>
    ''' <param name="GCommit">Commit in database.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    ''' <remarks>GMContractCustomer cannot be deleted until entry code.</remarks>
    Public Function DeleteContractCustomer(ByVal ContractCustomer As GData.GContractCustomer, ByVal GCommit As Boolean) As Boolean

        Dim myDelete As String
        Dim MyOk As Boolean
        Dim Contract As GContract

        Contract = New GContract
        MyOk = True

        ' Begin Transaction
        If GCommit Then
            MyOk = GGlobal.MDB.BeginTransaction
        End If
        
        'delete all entries in ContractCustomerGroup, where the ContractCustomer is this we want to delete
        If MyOk Then
            ' Link rows go first and the customer row last, so the customer is never removed while
            ' rows still point at it. Each step only runs if the one before succeeded.
            myDelete = "DELETE FROM ContractCustomerGroup"
            myDelete = myDelete & " WHERE CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            myDelete = myDelete & " AND ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal
            ' Execute SQL order
            MyOk = GGlobal.MDB.ExecuteQuery(myDelete)
        End If

        'delete all entries in CashDeskModelContractCustomer with ContractCustomer
        If MyOk Then
            myDelete = "DELETE FROM CashDeskModelContractCustomer"
            myDelete = myDelete & " WHERE ContractCustomer_CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            myDelete = myDelete & " AND ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal
            ' Execute SQL order
            MyOk = GGlobal.MDB.ExecuteQuery(myDelete)
        End If

        ' update all referencing tables
        'contractCustomer itself
        If MyOk Then
            myDelete = "DELETE FROM ContractCustomer"
            myDelete = myDelete & " WHERE CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            myDelete = myDelete & " AND Code" & ContractCustomer.Code.VBtoSQLEgal
            ' Execute SQL order
            MyOk = GGlobal.MDB.ExecuteQuery(myDelete)

        End If

        ' End Transaction
        If GCommit Then GGlobal.MDB.EndTransaction(MyOk)

        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "DeleteContractCustomer"
            GGlobal.GDI.Error.Info = ContractCustomer.CompanyCode.Value & " " & ContractCustomer.Code.Value
        End If

        ' Return result
        DeleteContractCustomer = MyOk
    End Function

    ''' <summary>Reset the sort order of the contract customers.</summary>
    ''' <param name="GCommit">Commit in database.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    ''' <remarks>CompanyCode and Code cannot be modified.</remarks>
    Public Function ResetContractCustomerSortOrder(ByVal GCommit As Boolean, Optional ByVal companyCode As GBasic.GBString = Nothing) As Boolean

        Dim myUpdate As String
        Dim MyOk As Boolean

        ' Initialize return value
        MyOk = True

        ' Construct SQL update
        myUpdate = "UPDATE ContractCustomer SET"
        ' Without companyCode there is no WHERE clause: every contract customer of every company is reset.
        myUpdate = myUpdate & " SortOrder=0"
        If companyCode IsNot Nothing Then myUpdate = myUpdate & " WHERE CompanyCode" & companyCode.VBtoSQLEgal

        ' Begin Transaction
        If GCommit Then
            MyOk = GGlobal.MDB.BeginTransaction
        End If

        ' Execute SQL order
        If MyOk Then MyOk = GGlobal.MDB.ExecuteQuery(myUpdate)

        ' End Transaction
        If GCommit Then GGlobal.MDB.EndTransaction(MyOk)

        ' Error if any
        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "ResetContractCustomerSortOrder"
            GGlobal.GDI.Error.Info = String.Empty
        End If

        ' Return result
        Return MyOk
    End Function

    ''' <summary>Add a new contract.</summary>
    ''' <param name="Contract">Contract to add.</param>
    ''' <param name="GCommit">Commit in database.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    Public Function AddNewContract(ByVal Contract As GContract, ByVal GCommit As Boolean) As Boolean

        Dim InsertDate As New GBasic.GBDate
        ' Contract 
        Dim myInsert As String
        Dim MyOk As Boolean
        MyOk = True

        ' Get actualisation date
        InsertDate.Value = Now

        ' Add command for fields
        myInsert = " INSERT INTO Contract (CompanyCode,Code,Label,"
        myInsert = myInsert & "InsertDate,UpdateDate,PriceGroup_CompanyCode,PrivilegedPriceGroup)"

        ' Add command for values
        myInsert = myInsert & " VALUES (" & Contract.CompanyCode.VBtoSQL
        myInsert = myInsert & "," & Contract.Code.VBtoSQL
        myInsert = myInsert & "," & Contract.Label.VBtoSQL
        myInsert = myInsert & "," & InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        myInsert = myInsert & "," & InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        myInsert = myInsert & "," & Contract.PriceGroup_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & Contract.PrivilegedPriceGroup.VBtoSQL
        myInsert = myInsert & ")"

        ' Begin Transaction
        If GCommit Then
            MyOk = GGlobal.MDB.BeginTransaction
        End If

        ' Execute SQL order
        If MyOk Then MyOk = GGlobal.MDB.ExecuteQuery(myInsert)

        ' End Transaction
        If GCommit Then GGlobal.MDB.EndTransaction(MyOk)

        ' Error if any
        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "AddNewContract"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        ' Return result
        AddNewContract = MyOk
    End Function

    ''' <summary>Update a contract.</summary>
    ''' <param name="Contract">Contract to update.</param>
    ''' <param name="GCommit">Commit in database.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    ''' <remarks>CompanyCode and Code cannot be modified.</remarks>
    Public Function UpdateContract(ByVal Contract As GContract, ByVal GCommit As Boolean) As Boolean

        ' Contract 
        Dim myUpdate As String
        Dim MyOk As Boolean
        Dim UpdateDate As New GBasic.GBDate
        MyOk = True

        ' Get actualisation date
        UpdateDate.Value = Now

        ' Add command for fields
        myUpdate = "UPDATE Contract SET Label=" & Contract.Label.VBtoSQL
        myUpdate = myUpdate & ",PriceGroup_CompanyCode = " & Contract.PriceGroup_CompanyCode.VBtoSQL
        myUpdate = myUpdate & ", PrivilegedPriceGroup = " & Contract.PrivilegedPriceGroup.VBtoSQL
        myUpdate = myUpdate & ", UpdateDate = " & UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)

        ' Construct SQL select on relative three-column primary key
        myUpdate = myUpdate & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
        myUpdate = myUpdate & " AND Code" & Contract.Code.VBtoSQLEgal

        ' Begin Transaction
        If GCommit Then
            MyOk = GGlobal.MDB.BeginTransaction
        End If

        ' Execute SQL order
        If MyOk Then MyOk = GGlobal.MDB.ExecuteQuery(myUpdate)

        ' End Transaction
        If GCommit Then GGlobal.MDB.EndTransaction(MyOk)

        ' Error if any
        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "UpdateContract"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        ' Return result
        UpdateContract = MyOk
    End Function

    ''' <summary>Delete a contract in database.</summary>
    ''' <param name="Contract">Contract to delete.</param>
    ''' <param name="GCommit">Commit in database.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    ''' <remarks>GMContract cannot be deleted until entry code PG0101A, DB0101A.</remarks>
    Public Function DeleteContract(ByVal Contract As GData.GContract, ByVal GCommit As Boolean) As Boolean

        Dim myDelete As String
        Dim MyOk As Boolean
        MyOk = True

        ' Begin Transaction
        If GCommit Then
            MyOk = GGlobal.MDB.BeginTransaction
        End If

        'delete entries in the ContractPriceGroup
        If MyOk Then
            ' Price group links are removed before the contract row, and the contract delete only
            ' runs if that succeeded.
            myDelete = "DELETE FROM ContractPriceGroup"
            myDelete = myDelete & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            myDelete = myDelete & " AND Contract_Code" & Contract.Code.VBtoSQLEgal
            ' Execute SQL order
            MyOk = GGlobal.MDB.ExecuteQuery(myDelete)
        End If

        'delete this contract itself
        If MyOk Then
            myDelete = "DELETE FROM Contract"
            myDelete = myDelete & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            myDelete = myDelete & " AND Code" & Contract.Code.VBtoSQLEgal
            ' Execute SQL order
            MyOk = GGlobal.MDB.ExecuteQuery(myDelete)
        End If

        ' End Transaction
        If GCommit Then GGlobal.MDB.EndTransaction(MyOk)

        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "DeleteContractCustomer"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        ' Return result
        DeleteContract = MyOk
    End Function

    ''' <summary>Find all contracts of a company.</summary>
    ''' <param name="Company">Company.</param>
    ''' <param name="WithSuppliers"><b>True</b> if we must take into account suppliers's configuration, <b>False</b> else.</param>
    ''' <param name="List">The list of all contracts.</param>
    ''' <returns>Returns true if no error; false else.</returns>
    Public Function FindAllContracts(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef List As GCollectionGAbstractGContract) As Boolean

        Dim MyResult As GBasic.GMDBResultSet = Nothing
        Dim mySelect As String
        Dim MyCount As Integer
        Dim MyOk As Boolean
        Dim Contract As GContract
        MyOk = True
        'initialisation of the list List
        List = New GCollectionGAbstractGContract

        ' Construct SQL select on relative three-column primary keys
        mySelect = "SELECT CompanyCode,Code, Label,InsertDate,UpdateDate,"
        mySelect = mySelect & " PriceGroup_CompanyCode,PrivilegedPriceGroup"
        mySelect = mySelect & " FROM Contract "
        mySelect = mySelect & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)

        ' Find keys
        MyOk = GGlobal.MDB.ExecuteQueryWithResult(mySelect, MyResult, MyCount)

        'loop on these keys
        If MyOk Then
            While MyResult.EOF = False
                ' A new object is made per row, because the list keeps a reference to each one.
                Contract = New GContract
                initWithResult(MyResult, Contract)
                List.Add(Contract)

                MyResult.MoveNext()
            End While
            MyResult.Close()
        End If

        ' Return result
        FindAllContracts = MyOk
    End Function

    ''' <summary>Find a contract with its company code and its code.</summary>
    ''' <param name="CompanyCode">Contract company code.</param>
    ''' <param name="Code">Contract code.</param>
    ''' <param name="Contract">Loaded contract.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    Public Function FindContract(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Contract As GData.GContract) As Boolean

        Dim mySelect As String
        Dim mKeySet As GBasic.GMDBResultSet = Nothing
        Dim MyOk As Boolean
        Dim MyCount As Integer

        MyOk = True

        ' Get object list
        mySelect = "SELECT CompanyCode,Code, Label,InsertDate,UpdateDate,"
        mySelect = mySelect & " PriceGroup_CompanyCode,PrivilegedPriceGroup"
        mySelect = mySelect & " FROM Contract "
        mySelect = mySelect & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        mySelect = mySelect & " AND Code" & Code.VBtoSQLEgal
        MyOk = GGlobal.MDB.ExecuteQueryWithResult(mySelect, mKeySet, MyCount)

        'loop on these keys
        If MyOk Then
            If MyCount <> 1 Then
                ' Error : Not one and only one result
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_renamed.EFindContract, EErrorLevel.ELError, "GMContractCustomer", "FindContract", CompanyCode.Value & " " & Code.Value)
                '************
                MyOk = False
            Else
                ' Move result to object
                Contract = New GContract
                ' Unlike FindContractCustomer, a fresh GContract replaces the caller's object.
                initWithResult(mKeySet, Contract)
            End If
        End If
        If mKeySet IsNot Nothing Then
            mKeySet.Close()
        End If

        ' Return result
        FindContract = MyOk
    End Function

    ''' <summary>Initialize a contract object with information stored in a result set.</summary>
    ''' <param name="myresult"></param>
    ''' <param name="contract"></param>
    ''' <remarks></remarks>
    Private Sub initWithResult(ByVal myresult As GBasic.GMDBResultSet, ByRef contract As GContract)
        contract.CompanyCode.SQLToVB(myresult.rdoColumns("CompanyCode").Value)
        contract.Code.SQLToVB(myresult.rdoColumns("Code").Value)
        contract.Label.SQLToVB(myresult.rdoColumns("Label").Value)
        contract.InsertDate.SQLToVB(myresult.rdoColumns("InsertDate").Value)
        contract.UpdateDate.SQLToVB(myresult.rdoColumns("UpdateDate").Value)

        contract.PriceGroup_CompanyCode.SQLToVB(myresult.rdoColumns("PriceGroup_CompanyCode").Value)
        contract.PrivilegedPriceGroup.SQLToVB(myresult.rdoColumns("PrivilegedPriceGroup").Value)

    End Sub

    ''' <summary>Find a contract by company and customer code.</summary>
    ''' <param name="CompanyCode">Company Code.</param>
    ''' <param name="CustomerCode">Customer Code.</param>
    ''' <param name="Contract">Returned contract.</param>
    ''' <returns>Returns true if no error; false else.</returns>
    Public Function FindContractWithCustomer(ByVal CompanyCode As GBasic.GBString, ByVal CustomerCode As GBasic.GBString, ByRef Contract As GContract) As Boolean
        Dim MyResult As GBasic.GMDBResultSet = Nothing
        Dim mySelect As String
        Dim MyCount As Integer
        Dim MyOk As Boolean

        MyOk = True

        ' Get object list
        mySelect = "SELECT A.CompanyCode,A.Code, A.Label,A.InsertDate,"
        mySelect = mySelect & " A.UpdateDate, A.PriceGroup_CompanyCode,A.PrivilegedPriceGroup"
        ' The join is on the customer's contract keys. The company condition applies to the
        ' contract, and the customer is matched by code alone. More than one match is an error,
        ' like none.
        mySelect = mySelect & " FROM Contract A ,ContractCustomer CC"
        mySelect = mySelect & " WHERE A.CompanyCode" & CompanyCode.VBtoSQLEgal
        mySelect = mySelect & " AND CC.Code" & CustomerCode.VBtoSQLEgal
        mySelect = mySelect & " AND CC.Contract_CompanyCode=A.CompanyCode"
        mySelect = mySelect & " AND CC.Contract_Code=A.Code"
        MyOk = GGlobal.MDB.ExecuteQueryWithResult(mySelect, MyResult, MyCount)

        'loop on this 2 keys
        If MyOk Then
            If MyCount <> 1 Then
                ' Error : Not one and only one result
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_renamed.EFindContractCustomer, EErrorLevel.ELError, "GMContractCustomer", "FindContract", CompanyCode.Value & " " & CustomerCode.Value)
                '************
                MyOk = False
            Else
                ' Move result to object
                Contract = New GContract
                initWithResult(MyResult, Contract)
            End If
        End If
        If MyResult IsNot Nothing Then
            MyResult.Close()
        End If

        ' Return result
        FindContractWithCustomer = MyOk
    End Function

    '***** Contract Price Group *****


    ''' <summary>Add a link between a contract and a price group.</summary>
    ''' <param name="Contract">Contract.</param>
    ''' <param name="PriceGroup">Price group.</param>
    ''' <param name="GCommit">Commit in database.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    Public Function AddLinkPG(ByVal Contract As GContract, ByVal PriceGroup As GPriceGroup, ByVal GCommit As Boolean) As Boolean

        Dim myInsert As String
        Dim MyOk As Boolean
        MyOk = True

        ' Add command for fields
        myInsert = " INSERT INTO ContractPriceGroup (CompanyCode,Contract_Code,PriceGroup_CompanyCode,PriceGroup_Code)"

        ' Add command for values
        myInsert = myInsert & " VALUES (" & Contract.CompanyCode.VBtoSQL
        myInsert = myInsert & "," & Contract.Code.VBtoSQL
        myInsert = myInsert & "," & PriceGroup.CompanyCode.VBtoSQL
        myInsert = myInsert & "," & PriceGroup.Code.VBtoSQL
        myInsert = myInsert & ")"

        ' Begin Transaction
        If GCommit Then
            MyOk = GGlobal.MDB.BeginTransaction
        End If

        ' Execute SQL order
        If MyOk Then MyOk = GGlobal.MDB.ExecuteQuery(myInsert)

        ' End Transaction
        If GCommit Then GGlobal.MDB.EndTransaction(MyOk)

        ' Error if any
        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContract"
            GGlobal.GDI.Error.Method = "AddLinkPG"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        ' Return result
        AddLinkPG = MyOk
    End Function

    ''' <summary>Delete all price group's links with a contract.</summary>
    ''' <param name="Contract">Contract.</param>
    ''' <param name="GCommit">Commit in database.</param>
    ''' <returns>Returns true if OK; if an error occurs, returns false</returns>
    Public Function DeleteAllPG(ByVal Contract As GData.GContract, ByVal GCommit As Boolean) As Boolean

        Dim myDelete As String
        Dim MyOk As Boolean
        MyOk = True

        ' Begin Transaction
        If GCommit Then
            MyOk = GGlobal.MDB.BeginTransaction
        End If

        If MyOk Then
            ' Delete commands for fields
            myDelete = "DELETE FROM ContractPriceGroup"

            ' Construct SQL select on relative three-column primary key
            myDelete = myDelete & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            myDelete = myDelete & " AND Contract_Code" & Contract.Code.VBtoSQLEgal

            ' Execute SQL order
            MyOk = GGlobal.MDB.ExecuteQuery(myDelete)
        End If

        ' End Transaction
        If GCommit Then
            GGlobal.MDB.EndTransaction(MyOk)
        End If

        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "DeleteAllPG"
            GGlobal.GDI.Error.Info = Contract.CompanyCode.Value & " " & Contract.Code.Value
        End If

        ' Return result
        DeleteAllPG = MyOk
    End Function

    '***** CustomerInvoiceGroup *****

    ''' <summary>Delete all invoice group links with a contract customer.</summary>
    ''' <param name="ContractCustomer"></param>
    ''' <param name="GCommit"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteAllInvoiceGroups(ByVal ContractCustomer As GContractCustomer, ByVal GCommit As Boolean) As Boolean

        Dim myDelete As String
        Dim MyOk As Boolean
        MyOk = True

        ' Begin Transaction
        If GCommit Then
            MyOk = GGlobal.MDB.BeginTransaction
        End If

        If MyOk Then
            ' Delete commands for fields
            myDelete = " DELETE FROM ContractCustomerGroup"

            ' Construct SQL select on relative three-column primary key
            myDelete = myDelete & " WHERE CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            myDelete = myDelete & " AND ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal

            ' Execute SQL order
            MyOk = GGlobal.MDB.ExecuteQuery(myDelete)
        End If

        ' End Transaction
        If GCommit Then
            GGlobal.MDB.EndTransaction(MyOk)
        End If

        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "DeleteAllInvoiceGroups"
            GGlobal.GDI.Error.Info = ContractCustomer.CompanyCode.Value & " " & ContractCustomer.Code.Value
        End If

        ' Return result
        DeleteAllInvoiceGroups = MyOk
    End Function

    ''' <summary>Add a link between a contract customer and an invoice group.</summary>
    ''' <param name="ContractCustomer_CompanyCode"></param>
    ''' <param name="ContractCustomer_Code"></param>
    ''' <param name="Group"></param>
    ''' <param name="GCommit"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddLinkInvoiceGroup(ByVal ContractCustomer_CompanyCode As GBasic.GBString, ByVal ContractCustomer_Code As GBasic.GBString, ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean

        Dim myInsert As String
        Dim MyOk As Boolean
        MyOk = True

        ' Add command for fields
        myInsert = " INSERT INTO ContractCustomerGroup (CompanyCode,ContractCustomer_Code,Group_CompanyCode,Group_Type,Group_Code)"

        ' Add command for values
        myInsert = myInsert & " VALUES (" & ContractCustomer_CompanyCode.VBtoSQL
        myInsert = myInsert & "," & ContractCustomer_Code.VBtoSQL
        myInsert = myInsert & "," & Group.CompanyCode.VBtoSQL
        myInsert = myInsert & "," & Group.GroupType_Code.VBtoSQL
        myInsert = myInsert & "," & Group.Code.VBtoSQL
        myInsert = myInsert & ")"

        ' Begin Transaction
        If GCommit Then
            MyOk = GGlobal.MDB.BeginTransaction
        End If

        ' Execute SQL order
        If MyOk Then MyOk = GGlobal.MDB.ExecuteQuery(myInsert)

        ' End Transaction
        If GCommit Then
            GGlobal.MDB.EndTransaction(MyOk)
        End If

        ' Error if any
        If MyOk = False Then
            GGlobal.GDI.Error.Class = "GMContractCustomer"
            GGlobal.GDI.Error.Method = "AddLinkInvoiceGroup"
            GGlobal.GDI.Error.Info = ContractCustomer_CompanyCode.Value & " " & ContractCustomer_Code.Value
        End If

        ' Return result
        AddLinkInvoiceGroup = MyOk
    End Function

    ''' <summary>Delete all contract customers links with an invoice group.</summary>
    ''' <param name="Group"></param>
    ''' <param name="GCommit"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteInvoiceGroupLinkForAllContractCustomers(ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean

        Dim myDelete As String
        Dim MyOk As Boolean
        MyOk = True

        ' Begin Transaction
        If GCommit Then
            MyOk = GGlobal.MDB.BeginTransaction
        End If

        If MyOk Then
            ' Delete commands for fields
            myDelete = " DELETE FROM ContractCustomerGroup"

            ' Construct SQL select on relative three-column primary key
            myDelete = myDelete & " WHERE Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
            myDelete = myDelete & " AND Group_Code" & Group.Code.VBtoSQLEgal
            myDelete = myDelete & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal

            ' Execute SQL order
            MyOk = GGlobal.MDB.ExecuteQuery(myDelete)
        End If

        ' End Transaction
        If GCommit Then
            GGlobal.MDB.EndTransaction(MyOk)
        End If

        ' Return result
        DeleteInvoiceGroupLinkForAllContractCustomers = MyOk
    End Function

    ''' <summary>Find list of contract customers (Code, CompanyCode) allowed for a given cashDeskModel.</summary>
    ''' <param name="cdm"></param>
    ''' <param name="ccList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllowedCCListFromCashDeskModel(ByVal cdm As GData.GCashDeskModel, ByRef ccList As GBasic.GCollectionGCodeAndCompany) As Boolean

        Dim mKeySet As GBasic.GMDBResultSet = Nothing
        Dim mySelect As String
        Dim MyCount As Integer
        Dim MyOk As Boolean
        Dim MyString As New GBasic.GBString

        ccList = New GBasic.GCollectionGCodeAndCompany

        MyOk = True

        ' Construct SQL select on relative three-column primary keys
        mySelect = "SELECT ContractCustomer_Code,ContractCustomer_CompanyCode"
        mySelect = mySelect & " FROM CashDeskModelContractCustomer"
        mySelect = mySelect & " WHERE CashDeskModel_CompanyCode" & cdm.CompanyCode.VBtoSQLEgal
        mySelect = mySelect & " AND CashDeskModel_Code" & cdm.Code.VBtoSQLEgal

        ' Find keys
        MyOk = GGlobal.MDB.ExecuteQueryWithResult(mySelect, mKeySet, MyCount)

        'loop on these keys
        If MyOk Then
            While mKeySet.EOF = False
                Dim myCC As New GBasic.GCodeAndCompany
                ' Store ContractCustomer_Code in PG.Code
                MyString.SQLToVB(mKeySet.rdoColumns("ContractCustomer_Code").Value)
                myCC.Code = MyString.Value
                ' Store ContractCustomer_CompanyCode in PG.Company
                MyString.SQLToVB(mKeySet.rdoColumns("ContractCustomer_CompanyCode").Value)
                myCC.CompanyCode = MyString.Value

                ' Add PriceGroup to the collection
                ccList.Add(myCC)
                mKeySet.MoveNext()
            End While
            mKeySet.Close()
        End If

        GetAllowedCCListFromCashDeskModel = MyOk
    End Function

    ''' <summary>Find all contract customers.</summary>
    ''' <param name="CompanyCode">Code of the company.</param>
    ''' <param name="contractCustomers">List to fill.</param>
    ''' <returns>True if successful, false otherwise.</returns>
    Public Function FindAllContractCustomer(ByVal CompanyCode As GBasic.GBString, ByRef ContractCustomers As List(Of GContractCustomer)) As Boolean

        ' ContractCustomers must be an existing list: rows are appended to what it holds, not
        ' replacing it.
        Dim mySelect As String
        Dim mKeySet As GBasic.GMDBResultSet = Nothing
        Dim contractCustomer As New GContractCustomer
        Dim myOk As Boolean

        Try

            ' Get object list
            mySelect = "SELECT CompanyCode,Code,Name,Address1,Address2,Address3,PostCode,Town,"
            mySelect = mySelect & "Country, TelephonNumber,FaxNumber,Mail,ContactName,ContactSurName,ContactJob,"
            mySelect = mySelect & "ExternRef,ActivityCode,LegalStatus,Comment,CustomerType_companyCode,CustomerType,"
            mySelect = mySelect & "DateOfPayment_CompanyCode,DateOfPayment,DateOfPaymentType_CompanyCode,DateOfPaymentType,"
            mySelect = mySelect & "BillingPeriod_CompanyCode,BillingPeriod,DefaultPayment_CompanyCode,DefaultPayment,"
            mySelect = mySelect & "Nationality_CompanyCode,Nationality,CashDeskPayment,NumberOfVoucher,OrderEntry,"
            mySelect = mySelect & "InvoicingWithGroup,ContractType,Valid,InsertDate,UpdateDate,ActCalendar_CompanyCode,"
            mySelect = mySelect & "ActCalendar_Code,ActCalendar_Type,BAddress1,BAddress2,BAddress3,BPostCode,BTown,"
            mySelect = mySelect & "BCountry, BTelephonNumber,BFaxNumber,BMail,BContactName,Group_CompanyCode,Group_Code,"
            mySelect = mySelect & "Group_Type,PaymentGroup_CompanyCode,PaymentGroup_Code,PaymentGroup_Type,Contract_CompanyCode,"
            mySelect = mySelect & "Contract_Code,Account_Code, Account_CompanyCode,TaxID,DeliveryNoteValid,SmallDeliveryNote,"
            mySelect = mySelect & "BigDeliveryNote,DeliveryNoteCopyQuantity,ExternalRef,SortOrder,DunningDate_CompanyCode,DunningDate_Code,"
            mySelect = mySelect & "RideContract_Code,RideContract_CompanyCode,TermPaymentForInternet"
            mySelect = mySelect & " FROM ContractCustomer "
            mySelect = mySelect & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            mySelect = mySelect & GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTB2BCustomer, "")


            myOk = GGlobal.MDB.ExecuteQueryWithResultNoNbr(mySelect, mKeySet)

            If myOk Then
                While mKeySet.EOF = False
                    InitContractCustomerFromResultSet(mKeySet, contractCustomer)
                    ContractCustomers.Add(contractCustomer)
                    ' A fresh object is made after each Add, because the list keeps the one just
                    ' added.
                    contractCustomer = Nothing
                    contractCustomer = New GContractCustomer
                    mKeySet.MoveNext()
                End While
            End If

        Finally

            ' Finally closes the set even if a row fails to convert, and the exception still
            ' reaches the caller.
            If mKeySet IsNot Nothing Then
                mKeySet.Close()
            End If

        End Try

        Return myOk
    End Function

#Region "Method(s) dedicated to the pad of customers objects"

    ''' <summary>Update the pad table and return the rows number.</summary>
    ''' <param name="companyCode">Company code.</param>
    ''' <param name="cashDeskCode">Cash desk code.</param>
    ''' <param name="filtersFromString">Collection containing the information entered in pad in the filtered columns which type is string.</param>
    ''' <param name="filtersFromInfoList">Collection containing the information entered in pad in the filtered columns which type is infoList.</param>
    ''' <param name="sortDirections">Classification columns and their associated directions (ASC/DESC).</param>
    ''' <param name="currentPageNumber">Current page number.</param>
    ''' <param name="table">The table to fill</param>
    ''' <param name="filteredObjectsNumber">Total rows number matching with entered filter(s).</param>
    ''' <param name="limitedIds">Ids of objects to take into account.</param>
    ''' <returns>True if successful, False otherwise.</returns>
    ''' <remarks>The pad displays the first page, we consider the page number start at 1.</remarks>
    Public Function UpdateObjectsPadTable(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal sortDirections As Dictionary(Of String, ESortDirection), ByVal currentPageNumber As Integer, ByRef table As DataTable, ByRef filteredObjectsNumber As Integer, ByVal limitedIds As GBasic.GCollectionGBString) As Boolean

        ' First rebuilds the pad view through BuildObjectsPadRequest, then fills table with one
        ' page of at most 50 rows. When no filter and no limitedIds are given,
        ' filteredObjectsNumber is 0 even if the company has customers.
        Dim selectClause As New StringBuilder
        Dim orderByClause As New StringBuilder
        Dim reverseOrderByClause As New StringBuilder
        Dim whereClause As New StringBuilder
        Dim viewName As String
        Dim request As StringBuilder

        ' Build the objects pad request
        BuildObjectsPadRequest(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, sortDirections, limitedIds, True, selectClause, orderByClause, reverseOrderByClause, whereClause)

        ' Get the view name
        viewName = GetContractCustomersViewTableName(companyCode, cashDeskCode)

        ' Filter(s) have been entered by user or limitedIds[] is usefull
        If ExistAtLeastOneFilter(filtersFromString, filtersFromInfoList) OrElse limitedIds IsNot Nothing Then

            ' Get matching objects number with entered filter(s)
            filteredObjectsNumber = 0
            ' The count uses the same WHERE clause as the page query, so the page count matches
            ' the rows the windows below can reach. If the count fails, filteredObjectsNumber
            ' stays 0 and the page math runs as for an empty result.
            Dim countRequest As New StringBuilder("SELECT COUNT(*) FROM " & viewName & " " & whereClause.ToString)
            Dim countTable As DataTable = Nothing
            If GGlobal.MDB.ExecuteQueryWithResultNoNbr(countRequest.ToString, countTable) Then
                filteredObjectsNumber = CType(countTable.Rows(0)(0), Integer)
            End If

            ' Get the pages number
            Dim pagesNumber As Integer = 0
            ' An empty result still counts as one page, so the pad always has a page 1 to show.
            If filteredObjectsNumber = 0 Then
                pagesNumber = 1
            Else
                ' Pages hold 50 rows and the last one may be partial, so the count rounds up: 100
                ' rows give 2 pages, 101 give 3.
                If filteredObjectsNumber Mod 50 = 0 Then
                    pagesNumber = filteredObjectsNumber \ 50
                Else
                    pagesNumber = (filteredObjectsNumber \ 50) + 1
                End If
            End If

            ' Every windowed branch below ends with ") AS viewName". That lets the outer WHERE and
            ' ORDER BY, which name viewName columns, bind to the window instead of the whole view.
            ' A negative page number skips windowing and returns every matching row.
            Dim fromClause As New StringBuilder

            ' Build 'from' clause
            If whereClause.Length = 0 OrElse currentPageNumber < 0 Then
                ' Whole objects will be displayed in the pad
                fromClause.Append(" FROM " & viewName)
            Else
                ' Some objects will be displayed in the pad

                ' In this case, 50 objects will be displayed in the pad (the first page)
                If currentPageNumber = 1 Then
                    fromClause.Append(" FROM (SELECT TOP ")
                    Dim topNumber As Integer = 50
                    fromClause.Append(topNumber.ToString)
                    fromClause.Append(" c.* FROM " & viewName & " AS c")
                    If whereClause.Length > 0 Then
                        Dim tmpWhereClause As New StringBuilder(whereClause.ToString)
                        ' The clauses were built with columns qualified by viewName. Inside the
                        ' derived table those names must point at the alias c instead, or they
                        ' would refer to the outer table.
                        tmpWhereClause.Replace(viewName & ".", "c.")
                        fromClause.Append(tmpWhereClause.ToString)
                    End If
                    Dim tmpOrderByClause As New StringBuilder(orderByClause.ToString)
                    tmpOrderByClause.Replace(viewName & ".", "c.")
                    fromClause.Append(tmpOrderByClause.ToString)
                    fromClause.Append(") AS " & viewName)

                    ' In this case, the pad displays the last page
                ElseIf currentPageNumber = pagesNumber Then

                    ' On the last page the rows are taken from the end, using the reversed order.
                    ' The count is whatever is left after the full pages: 230 rows give 5 pages
                    ' and 230 - 4*50 = 30 rows here. The outer ORDER BY puts them back in display
                    ' order.
                    Dim objectsNumber As Integer = filteredObjectsNumber - ((pagesNumber - 1) * 50)
                    If objectsNumber = 0 Then
                        objectsNumber = 50
                    End If
                    fromClause.Append(" FROM (SELECT TOP " & objectsNumber.ToString & " c.* FROM " & viewName & " AS c")
                    If whereClause.Length > 0 Then
                        Dim tmpWhereClause As New StringBuilder(whereClause.ToString)
                        tmpWhereClause.Replace(viewName & ".", "c.")
                        fromClause.Append(tmpWhereClause.ToString)
                    End If
                    Dim tmpReverseOrderByClause As New StringBuilder(reverseOrderByClause.ToString)
                    tmpReverseOrderByClause.Replace(viewName & ".", "c.")
                    fromClause.Append(tmpReverseOrderByClause.ToString)
                    fromClause.Append(") AS " & viewName)

                    ' In this case, display backward
                ElseIf currentPageNumber > pagesNumber / 2 Then

                    ' Get the number of objects to display in the last page of the SQL request
                    Dim objectsNumber As Integer = filteredObjectsNumber - ((currentPageNumber - 1) * 50)
                    ' Pages past the midpoint are cut from the end of the list. The inner query
                    ' takes, in reverse order, every row from the start of this page to the end.
                    ' The outer TOP 50 then works in forward order and keeps this page. Example
                    ' with 230 rows: page 4 gives 230 - 3*50 = 80 rows (rows 151 to 230), and the
                    ' outer query keeps rows 151 to 200. The midpoint test divides as a real
                    ' number, so with 5 pages only pages 3 and 4 take this branch.
                    fromClause.Append(" FROM (SELECT TOP ")
                    fromClause.Append(50)
                    fromClause.Append(" c1.* FROM (SELECT TOP ")
                    fromClause.Append(objectsNumber.ToString)
                    fromClause.Append(" c2.* FROM " & viewName & " AS c2")
                    If whereClause.Length > 0 Then
                        Dim tmpWhereClause As New StringBuilder(whereClause.ToString)
                        tmpWhereClause.Replace(viewName & ".", "c2.")
                        fromClause.Append(tmpWhereClause.ToString)
                    End If
                    Dim tmpReverseOrderByClause As New StringBuilder(reverseOrderByClause.ToString)
                    tmpReverseOrderByClause.Replace(viewName & ".", "c2.")
                    fromClause.Append(tmpReverseOrderByClause.ToString)
                    fromClause.Append(") AS c1 ")
                    If whereClause.Length > 0 Then
                        Dim tmpWhereClause As New StringBuilder(whereClause.ToString)
                        tmpWhereClause.Replace(viewName & ".", "c1.")
                        fromClause.Append(tmpWhereClause.ToString)
                    End If
                    Dim tmpOrderByClause As New StringBuilder(orderByClause.ToString)
                    tmpOrderByClause.Replace(viewName & ".", "c1.")
                    fromClause.Append(tmpOrderByClause.ToString)
                    fromClause.Append(") AS " & viewName)

                Else

                    ' Get the number of objects to display in the current page of the SQL request
                    Dim objectsNumber As Integer = currentPageNumber * 50
                    ' Pages up to the midpoint are cut from the start of the list. The inner query
                    ' takes the first page*50 rows in display order. The outer TOP 50 runs in
                    ' reverse order and keeps the last 50 of them. Page 2 takes rows 1 to 100 and
                    ' keeps rows 51 to 100. Picking the nearer end keeps the inner TOP small: page
                    ' 4 of 5 reads 80 rows from the end instead of 200 from the start.
                    fromClause.Append(" FROM (SELECT TOP ")
                    fromClause.Append(50)
                    fromClause.Append(" c1.* FROM (SELECT TOP ")
                    fromClause.Append(objectsNumber.ToString)
                    fromClause.Append(" c2.* FROM " & viewName & " AS c2")
                    If whereClause.Length > 0 Then
                        Dim tmpWhereClause As New StringBuilder(whereClause.ToString)
                        tmpWhereClause.Replace(viewName & ".", "c2.")
                        fromClause.Append(tmpWhereClause.ToString)
                    End If
                    Dim tmpOrderByClause As New StringBuilder(orderByClause.ToString)
                    tmpOrderByClause.Replace(viewName & ".", "c2.")
                    fromClause.Append(tmpOrderByClause.ToString)
                    fromClause.Append(") AS c1 ")
                    If whereClause.Length > 0 Then
                        Dim tmpWhereClause As New StringBuilder(whereClause.ToString)
                        tmpWhereClause.Replace(viewName & ".", "c1.")
                        fromClause.Append(tmpWhereClause.ToString)
                    End If
                    Dim tmpReverseOrderByClause As New StringBuilder(reverseOrderByClause.ToString)
                    tmpReverseOrderByClause.Replace(viewName & ".", "c1.")
                    fromClause.Append(tmpReverseOrderByClause.ToString)
                    fromClause.Append(") AS " & viewName)

                End If
            End If

            ' The whole WHERE and ORDER BY apply again to the windowed rows. This ORDER BY is what
            ' puts a page taken in reversed order back in display order.
            request = New StringBuilder(selectClause.ToString & fromClause.ToString & whereClause.ToString & orderByClause.ToString)
            If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(request.ToString, table) Then
                Return False
            End If

        Else

            ' No filter has been entered by user

            filteredObjectsNumber = 0

            ' To build the columns of the table based on columns of the view
            request = New StringBuilder(selectClause.ToString & " FROM " & viewName & " WHERE 1=2")
            If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(request.ToString, table) Then
                Return False
            End If

        End If

        ' Give a caption to each column of the table
        For Each column As DataColumn In table.Columns
            ' Captions are chosen by view column name. Renaming a column in
            ' CreateContractCustomersView or BuildObjectsPadRequest needs the same change here and
            ' in the Select of GetObjectsPadPage.
            Select Case column.ColumnName
                Case "MyCode"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnCode)
                Case "MyCompanyCode"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnCompanyCode)
                Case "Name"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnName)
                Case "PostCode"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnZipCode)
                Case "Town"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnTown)
                Case "Country"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnCountry)
                Case "ContractCustomerTypeLabel"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnClientType)
                Case "ExternalRef"
                    column.Caption = GGlobal.MMessage.FindMessage(MyDomain, Error_renamed.EColumnExternalReference)
            End Select
        Next

        Return True
    End Function

    ''' <summary>Get the total number of objects displayed for a company.</summary>
    ''' <param name="companyCode">Company code.</param>
    ''' <returns>The total number of objects.</returns>
    Public Function GetTotalObjectsNumber(ByVal companyCode As GBasic.GBString) As Integer

        Dim countTable As DataTable = Nothing
        ' This counts the table, not the pad view, so filters and limitedIds do not apply. A
        ' failed query also returns 0.
        Dim request As String = "SELECT COUNT(*) FROM ContractCustomer WHERE CompanyCode" & companyCode.VBtoSQLEgal

        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(request, countTable) Then
            Return CType(countTable.Rows(0)(0), Integer)
        Else
            Return 0
        End If

    End Function

    ''' <summary>Returns the page containing a contract customer.</summary>
    ''' <param name="companyCode">Company code.</param>
    ''' <param name="cashDeskCode">Cash desk code.</param>
    ''' <param name="filtersFromString">Collection containing the information entered in pad in the filtered columns which type is string.</param>
    ''' <param name="filtersFromInfoList">Collection containing the information entered in pad in the filtered columns which type is infoList.</param>
    ''' <param name="sortDirections">Classification columns and their associated directions (ASC/DESC).</param>
    ''' <param name="objectId">Id of the object to find the matching page number.</param>
    ''' <param name="limitedIds">Ids of objects to take into account.</param>
    ''' <returns>The page number if the product has been found, -1 if an error occurs or if the object has not been found.</returns>
    Public Function GetObjectsPadPage(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal sortDirections As Dictionary(Of String, ESortDirection), ByVal objectId As String, ByVal limitedIds As GBasic.GCollectionGBString) As Integer

        ' The page is the object's 1-based position in the filtered, sorted list, divided by 50
        ' and rounded up. The position is found by counting the rows sorted at or before the
        ' object. The comparison built below must therefore follow the same columns, the same
        ' order and the same directions as the ORDER BY of BuildObjectsPadRequest. Both read the
        ' keys of the same sortDirections dictionary.
        Dim selectClause As New StringBuilder
        Dim orderByClause As New StringBuilder
        Dim reverseOrderByClause As New StringBuilder
        Dim whereClause As New StringBuilder
        Dim request As StringBuilder
        Dim viewName As String
        Dim fromClause As New StringBuilder
        Dim viewRequest As StringBuilder
        Dim rset As GBasic.GMDBResultSet
        Dim ret As Integer
        Dim pageNumber As Integer

        ' The view id is empty: incorrect argument
        If String.IsNullOrEmpty(objectId) Then
            Return -1
        End If

        ' Build the objects pad request
        BuildObjectsPadRequest(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, sortDirections, limitedIds, True, selectClause, orderByClause, reverseOrderByClause, whereClause)

        ' Get the view name
        viewName = GetContractCustomersViewTableName(companyCode, cashDeskCode)

        ' The full SQL from clause
        fromClause.Append(" FROM " & viewName)

        ' Get the object's information
        rset = Nothing
        ' The object's own values for each sortable column are read first, because they bound the
        ' "sorted before" test. The object must appear exactly once in the view, otherwise -1 is
        ' returned.
        viewRequest = New StringBuilder("SELECT * FROM " & viewName & " WHERE " & viewName & ".Id " & New GBasic.GBString(objectId).VBtoSQLEgal)
        ret = -1
        Dim id As New GBasic.GBString
        Dim myCode As New GBasic.GBString
        Dim myCompanyCode As New GBasic.GBString
        Dim name As New GBasic.GBString
        Dim postCode As New GBasic.GBString
        Dim town As New GBasic.GBString
        Dim country As New GBasic.GBString
        Dim infoListItem As New GBasic.GBString
        Dim externalRef As New GBasic.GBString
        If GGlobal.MDB.ExecuteQueryWithResult(viewRequest.ToString, rset, ret) AndAlso ret = 1 Then
            id.SQLToVB(rset.rdoColumns("Id"))
            myCode.SQLToVB(rset.rdoColumns("MyCode"))
            myCompanyCode.SQLToVB(rset.rdoColumns("MyCompanyCode"))
            name.SQLToVB(rset.rdoColumns("Name"))
            postCode.SQLToVB(rset.rdoColumns("PostCode"))
            town.SQLToVB(rset.rdoColumns("Town"))
            country.SQLToVB(rset.rdoColumns("Country"))
            infoListItem.SQLToVB(rset.rdoColumns("ContractCustomerTypeLabel"))
            externalRef.SQLToVB(rset.rdoColumns("ExternalRef"))
        Else
            If rset IsNot Nothing Then
                rset.Close()
            End If
            Return -1
        End If
        If rset IsNot Nothing Then
            rset.Close()
        End If

        ' Increment the WHERE clause to determine the object's page number
        Dim appendClause As New StringBuilder("(SELECT COUNT(*) FROM " & viewName)
        If whereClause.Length > 0 Then
            appendClause.Insert(0, " AND ")
            appendClause.Append(whereClause.ToString & " AND ")
        Else
            appendClause.Insert(0, " WHERE ")
            appendClause.Append(" WHERE ")
        End If
        appendClause.Append("Id" & New GBasic.GBString(objectId).VBtoSQLEgal & ")=1")
        Dim testRequest As New StringBuilder
        Dim subClause As New StringBuilder
        Dim greaterOrSmallerClause As New StringBuilder
        ' This builds the lexicographic "sorted before" test over the sort columns. For Name
        ' ascending then Town descending it reads: Name < n OR (Name = n AND Town > t) OR (Name =
        ' n AND Town = t AND Id <= id).
        If (Not sortDirections Is Nothing) AndAlso (sortDirections.Count > 0) Then
            For Each column As String In sortDirections.Keys
                If subClause.Length > 0 Then
                    subClause.Append(" AND ")
                End If

                Dim firstPartClause As String = viewName & "." & column & ""
                Dim contractCustomerCodeValue As New GBasic.GBString
                ' Each sort column needs its value from the row read above. A new sortable column
                ' must be added both to that read and to this Select.
                Select Case column
                    Case "MyCode"
                        contractCustomerCodeValue = myCode
                    Case "MyCompanyCode"
                        contractCustomerCodeValue = myCompanyCode
                    Case "Name"
                        contractCustomerCodeValue = name
                    Case "PostCode"
                        contractCustomerCodeValue = postCode
                    Case "Town"
                        contractCustomerCodeValue = town
                    Case "Country"
                        contractCustomerCodeValue = country
                    Case "ContractCustomerTypeLabel"
                        contractCustomerCodeValue = infoListItem
                    Case "ExternalRef"
                        contractCustomerCodeValue = externalRef
                End Select

                Dim secondPartClause As String = IIf(contractCustomerCodeValue IsNot Nothing, contractCustomerCodeValue.TranslateLikeCriteria(False), Nothing)
                If secondPartClause IsNot Nothing AndAlso secondPartClause.Length = 1 Then
                    secondPartClause = "'" & secondPartClause & "'"
                End If
                ' Ascending columns count the rows with a smaller value, and descending columns
                ' the rows with a larger value, matching the directions of the ORDER BY.
                Dim clause As String = firstPartClause & IIf(sortDirections(column) = ESortDirection.ASC, "<", ">") & IIf(secondPartClause IsNot Nothing, secondPartClause, Nothing)
                If greaterOrSmallerClause.Length > 0 Then
                    ' From the second column on, each test is prefixed by equality on all the
                    ' earlier columns, which subClause holds.
                    clause = " OR (" & subClause.ToString & clause & ")"
                End If
                greaterOrSmallerClause.Append(clause)

                ' subClause grows only after the test is built, so while a column is handled it
                ' holds equality on the columns before that one.
                subClause.Append(firstPartClause.ToString & contractCustomerCodeValue.VBtoSQLEgal)
            Next
        End If
        If subClause.Length > 0 Then
            subClause.Append(" AND")
        End If
        If greaterOrSmallerClause.Length = 0 Then greaterOrSmallerClause.Append("1=0")
        If greaterOrSmallerClause.Length > 0 Then
            greaterOrSmallerClause.Append(" OR (" & subClause.ToString)
            ' The last tie-break is Id, which is also the last ORDER BY key. Using <= counts the
            ' object itself, so resNbr is its 1-based position. Position 100 falls on page 2,
            ' position 101 on page 3.
            greaterOrSmallerClause.Append(" '" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(" & viewName & ".MyCompanyCode) & '"), New GBasic.GBString("' & RTRIM(" & viewName & ".MyCode)")) & " <= " & id.TranslateLikeCriteria(False) & ")")
            ' The "sorted before" test is ANDed with the user filters, so only rows shown in the
            ' pad are counted.
            If whereClause.Length > 0 Then
                whereClause.Append(" AND (" & greaterOrSmallerClause.ToString & ")")
            Else
                whereClause.Append(greaterOrSmallerClause.ToString)
            End If
        End If
        ' Each returned row is one object sorted at or before the target. Only the number of rows
        ' is used.
        testRequest.Append("SELECT " & viewName & ".MyCode " & fromClause.ToString & whereClause.ToString & appendClause.ToString)

        Dim idntRet As Integer = -1
        Dim idntRset As GBasic.GMDBResultSet = Nothing
        Dim resNbr As Integer = -1
        If GGlobal.MDB.ExecuteQueryWithResult(testRequest.ToString, idntRset, resNbr) Then
            ' No row means the object is filtered out, and the pad then goes to page 1.
            If resNbr = 0 Then
                pageNumber = 1
            ElseIf resNbr Mod 50 = 0 Then
                pageNumber = resNbr \ 50
            Else
                pageNumber = (resNbr \ 50) + 1
            End If
            If idntRset IsNot Nothing Then
                idntRset.Close()
            End If
        Else
            If idntRset IsNot Nothing Then
                idntRset.Close()
            End If
            ' A failed query returns -1, the same value as for an unknown object.
            pageNumber = idntRet
        End If

        Return pageNumber
    End Function

    ''' <summary>Build a query dedicacted to the objects pad table (based on a view) and returns each part of the query under its object form.</summary>
    ''' <param name="companyCode">Company code.</param>
    ''' <param name="cashDeskCode">Cash desk code.</param>
    ''' <param name="filtersFromString">Collection containing the information entered in pad in the filtered columns which type is string.</param>
    ''' <param name="filtersFromInfoList">Collection containing the information entered in pad in the filtered columns which type is infoList.</param>
    ''' <param name="sortDirections">Classification columns and their associated directions (ASC/DESC).</param>
    ''' <param name="limitedIds">Ids of objects to take into account.</param>
    ''' <param name="createView">True if the view needs to be created or updates, False if not.</param>
    ''' <param name="selectClause">SELECT clause of the query.</param>
    ''' <param name="orderByClause">ORDER BY clause of the query.</param>
    ''' <param name="reverseOrderByClause">ORDER BY clause of the query (the last arguments take opposite values).</param>
    ''' <param name="whereClause">WHERE clause of the query.</param>
    ''' <returns>True if successful, false otherwise.</returns>
    Private Function BuildObjectsPadRequest(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal sortDirections As Dictionary(Of String, ESortDirection), ByVal limitedIds As GBasic.GCollectionGBString, ByVal createView As Boolean, ByRef selectClause As StringBuilder, ByRef orderByClause As StringBuilder, ByRef reverseOrderByClause As StringBuilder, ByRef whereClause As StringBuilder) As Boolean

        ' Update the view
        If createView AndAlso Not CreateContractCustomersView(companyCode, cashDeskCode, limitedIds) Then
            ' If the view cannot be rebuilt, the clauses are left as the caller passed them.
            Return False
        End If

        ' Get the constant value of contract customer type (Contarct or Prestation)
        Dim infoListCode As New GBasic.GBString(UpgradeSupport.GDGlobal_definst.GD.GetSystemInfoList(GDeclaration.EInfoListType.ESysContractCustomerType).Code)

        ' Get the view name
        Dim viewName As String = GetContractCustomersViewTableName(companyCode, cashDeskCode)

        ' SELECT clause
        selectClause = New StringBuilder("SELECT " & viewName & ".Id," & viewName & ".Name," & viewName & ".PostCode," & viewName & ".Town,")
        selectClause.Append(viewName & ".Country," & viewName & ".ContractCustomerTypeLabel,")

        Dim company As GCompany = GDataProxy.GetCompany(companyCode)
        ' MyCompanyCode is only selected when the company has IsOtherConfigSuppliers set. The
        ' WHERE clause filters on it in every case.
        If company IsNot Nothing AndAlso company.IsOtherConfigSuppliers Then
            selectClause.Append(viewName & ".MyCompanyCode,")
        End If

        selectClause.Append(viewName & ".MyCode," & viewName & ".ExternalRef")

        ' ORDER BY clause
        orderByClause = New StringBuilder
        reverseOrderByClause = New StringBuilder
        ' sortDirections must not be Nothing, because its keys are read without a check. Each key
        ' gives one ORDER BY term, and the same term with the opposite direction in the reverse
        ' clause used by the paging windows.
        For Each column As String In sortDirections.Keys
            If orderByClause.Length > 0 Then
                orderByClause.Append(", ")
            End If
            If reverseOrderByClause.Length > 0 Then
                reverseOrderByClause.Append(", ")
            End If
            orderByClause.Append(viewName & "." & column.ToString)
            reverseOrderByClause.Append(viewName & "." & column.ToString)
            If sortDirections(column) = ESortDirection.DESC Then
                orderByClause.Append(" DESC")
                reverseOrderByClause.Append(" ASC")
            Else
                orderByClause.Append(" ASC")
                reverseOrderByClause.Append(" DESC")
            End If
        Next
        If orderByClause.Length > 0 Then
            orderByClause.Append(", ")
        End If
        If reverseOrderByClause.Length > 0 Then
            reverseOrderByClause.Append(", ")
        End If
        ' Id is appended to both clauses as the last key, so rows with equal sort values still
        ' have one fixed order. The paging windows and the position count in GetObjectsPadPage
        ' rely on the reverse clause being the exact mirror of the forward one.
        orderByClause.Append(viewName & ".Id ASC")
        reverseOrderByClause.Append(viewName & ".Id DESC")
        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")

        ' First part of the WHERE clause (with user filters)
        Dim firstFiltersClause As New StringBuilder
        If filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each column As String In filtersFromString.Keys
                If firstFiltersClause.Length > 0 Then
                    firstFiltersClause.Append(" AND ")
                End If
                ' String filters are partial matches using LIKE, while the info-list filters below
                ' compare for equality.
                firstFiltersClause.Append(viewName & "." & column.ToString & " LIKE " & filtersFromString(column).TranslateLikeCriteria(False))
            Next
        End If
        If filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each column As String In filtersFromInfoList.Keys
                If firstFiltersClause.Length > 0 Then
                    firstFiltersClause.Append(" AND ")
                End If
                Dim columnValue As New GBasic.GBString
                ' The type filter arrives as an item id. Only its child code is compared, and
                ' against CustomerType rather than the label column shown in the pad.
                If column = "ContractCustomerTypeLabel" Then
                    firstFiltersClause.Append(viewName & ".CustomerType")
                    columnValue.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(column).Value).Value
                Else
                    firstFiltersClause.Append(viewName & "." & column.ToString)
                    columnValue.Value = filtersFromInfoList(column).Value
                End If
                ' Filter used for infla' tarif on empty label of user type
                If column = "ContractCustomerTypeLabel" AndAlso String.IsNullOrEmpty(columnValue.Value) Then
                    ' A blank value still counts as a filter. ExistAtLeastOneFilter makes the same
                    ' substitution, and the two must stay in step, or the pad treats the filter as
                    ' absent.
                    columnValue.Value = " "
                End If
                firstFiltersClause.Append(columnValue.VBtoSQLEgal)
            Next
        End If
        If firstFiltersClause.Length > 0 Then
            firstFiltersClause.Insert(0, " AND (")
            firstFiltersClause.Append(")")
        End If

        ' WHERE clause
        whereClause = New StringBuilder(" WHERE " & viewName & ".MyCompanyCode ")
        whereClause.Append(companyCode.VBtoSQLEgal)
        whereClause.Append(firstFiltersClause.ToString)

        Return True
    End Function

    ''' <summary>Create or update the the view dedicated to the customer's pad.</summary>
    ''' <param name="companyCode">Company code.</param>
    ''' <param name="cashDeskCode">Cash desk code (where the view is supposed to be used).</param>
    ''' <param name="limitedIds">Ids of objects to take into account.</param>
    ''' <returns>True if successful, false otherwise.</returns>
    Private Function CreateContractCustomersView(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal limitedIds As GBasic.GCollectionGBString) As Boolean

        ' customerType field corresponds to a child, so the info list will be updated
        Dim infoListCode As New GBasic.GBString(UpgradeSupport.GDGlobal_definst.GD.GetSystemInfoList(GDeclaration.EInfoListType.ESysContractCustomerType).Code)
        ' Find out if the info list is empty
        Dim emptyInfoList As Boolean = UpgradeSupport.GDGlobal_definst.GD.InfoListItemIsEmpty(infoListCode)

        ' [FI] : FI 20058
        ' Filter : Take into account only 'ids' in parameter list
        Dim limitedIdsClause As New StringBuilder
        ' If limitedIds is Nothing, the view is not restricted. An empty collection gives 1=2 and
        ' an empty view. Otherwise only the listed ids are kept.
        If limitedIds IsNot Nothing Then
            If limitedIds.Count > 0 Then
                For Each id As GBasic.GBString In limitedIds
                    If limitedIdsClause.Length > 0 Then
                        limitedIdsClause.Append(", ")
                    End If
                    limitedIdsClause.Append(id.VBtoSQL())
                Next
                ' FormatId is given SQL fragments instead of values, so the result is an
                ' expression the database evaluates per row from the trimmed CompanyCode and Code.
                ' The view's Id column is built the same way, so the ids in limitedIds are
                ' compared in that same layout.
                limitedIdsClause.Insert(0, "'" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(c.CompanyCode) & '"), New GBasic.GBString("' & RTRIM(c.Code)")) & " IN (")
                limitedIdsClause.Append(")")
            Else
                limitedIdsClause.Append("1=2")
            End If
            limitedIdsClause.Insert(0, " AND ")
        End If

        Dim infoListSelectClause As New StringBuilder("SELECT ")
        ' This is the same Id expression as in the limitedIds filter, and both must change
        ' together.
        infoListSelectClause.Append("'" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(c.CompanyCode) & '"), New GBasic.GBString("' & RTRIM(c.Code)")) & " AS Id, ")
        infoListSelectClause.Append("c.Name, c.PostCode, c.Town, c.Country, ")
        ' When the customer type info list has no items there is nothing to join, so the typed
        ' branch gives blank type columns.
        If Not emptyInfoList Then
            infoListSelectClause.Append("c.CustomerType, t1.Label AS ContractCustomerTypeLabel, ")
        Else
            infoListSelectClause.Append("'' AS CustomerType, '' AS ContractCustomerTypeLabel, ")
        End If
        ' Codes are trimmed here, so MyCompanyCode and MyCode in the view carry no trailing
        ' blanks, and Id is built from the same trimmed values.
        infoListSelectClause.Append("RTRIM(c.CompanyCode) AS MyCompanyCode, RTRIM(c.Code) AS MyCode, c.ExternalRef")

        Dim infoListFromClause As New StringBuilder(" FROM ContractCustomer as c")
        If Not emptyInfoList Then
            infoListFromClause.Append(", InfoListItem AS t1")
        End If

        Dim infoListWhereClause As New StringBuilder(" WHERE c.CompanyCode " & companyCode.VBtoSQLEgal)
        If Not emptyInfoList Then
            infoListWhereClause.Append(" AND (")
            infoListWhereClause.Append("(c.CustomerType_CompanyCode = t1.CompanyCode OR RTRIM(t1.CompanyCode) = '')")
            ' A typed customer only appears when its type matches an item of the customer type
            ' info list, and the label comes from that item.
            infoListWhereClause.Append(" AND c.CustomerType = t1.Code")
            infoListWhereClause.Append(" AND t1.InfoList_Code" & infoListCode.VBtoSQLEgal)
            infoListWhereClause.Append(")")
        End If
        ' The first branch takes customers with both type columns set, and the second takes those
        ' with both NULL. A customer with only one of them NULL is in neither branch and never
        ' appears in the pad.
        infoListWhereClause.Append(" AND NOT c.CustomerType IS NULL AND NOT c.CustomerType_CompanyCode IS NULL ")
        If limitedIdsClause.Length > 0 Then
            infoListWhereClause.Append(limitedIdsClause)
        End If

        ' Customers without a type get blank type columns, so both branches of the UNION have the
        ' same columns in the same order.
        Dim notInfoListSelectClause As New StringBuilder("SELECT ")
        notInfoListSelectClause.Append("'" & GBasic.GGBasic.FormatId(New GBasic.GBString("' & RTRIM(c.CompanyCode) & '"), New GBasic.GBString("' & RTRIM(c.Code)")) & " AS Id, ")
        notInfoListSelectClause.Append("c.Name, c.PostCode, c.Town, c.Country, '' AS CustomerType, '' AS ContractCustomerTypeLabel, ")
        notInfoListSelectClause.Append("RTRIM(c.CompanyCode) AS MyCompanyCode, RTRIM(c.Code) AS MyCode, c.ExternalRef")
        Dim notInfoListFromClause As New StringBuilder(" FROM ContractCustomer as c")
        Dim notInfoListWhereClause As New StringBuilder(" WHERE c.CompanyCode " & companyCode.VBtoSQLEgal)
        notInfoListWhereClause.Append(" AND c.CustomerType IS NULL AND c.CustomerType_CompanyCode IS NULL ")
        If limitedIdsClause.Length > 0 Then
            notInfoListWhereClause.Append(limitedIdsClause)
        End If

        ' Update the view
        Dim viewName As String = GetContractCustomersViewTableName(companyCode, cashDeskCode)
        ' The old view is dropped before CREATE VIEW. The result of the drop is ignored, so the
        ' first call, when there is no view yet, still goes on to create it.
        If GGlobal.MDB.BaseType = EDBDriverType.EDBDriverTypeAccess Then
            GGlobal.MDB.ExecuteQuery("DROP TABLE " & viewName)
        ElseIf GGlobal.MDB.BaseType = EDBDriverType.GDBOSQLServer Then
            GGlobal.MDB.ExecuteQuery("DROP VIEW " & viewName)
        End If
        ' Both pad entry points pass createView True, so the view is rebuilt on every request. It
        ' then reflects the current customers and the limitedIds of the latest call for this
        ' company and cash desk.
        Dim fullSelectClause As New StringBuilder("CREATE VIEW " & viewName & " AS ")
        fullSelectClause.Append("(" & infoListSelectClause.ToString & infoListFromClause.ToString & infoListWhereClause.ToString & ")")
        fullSelectClause.Append(" UNION ")
        fullSelectClause.Append("(" & notInfoListSelectClause.ToString & notInfoListFromClause.ToString & notInfoListWhereClause.ToString & ")")
        If Not GGlobal.MDB.ExecuteQuery(fullSelectClause.ToString) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>Get the view dedicated to the contract customers pad name.</summary>
    ''' <param name="companyCode">Company code.</param>
    ''' <param name="cashDeskCode">Cash desk code.</param>
    ''' <returns>The name of the contract customers view.</returns>
    Private Function GetContractCustomersViewTableName(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString) As String

        ' There is one view per company and cash desk: company C1 at cash desk 2 uses
        ' ContractCustomersViewC1_2. Both values become part of an SQL object name.
        Return "ContractCustomersView" & companyCode.Value & "_" & cashDeskCode.Value

    End Function

    ''' <summary>Check if at least one filter has been set.</summary>
    ''' <param name="filtersFromString">The collection of filters applied on string values.</param>
    ''' <param name="filtersFromInfoList">The collection of filters applied on info list values.</param>
    ''' <returns>True if at least on filter has been entered, false otherwise.</returns>
    Private Function ExistAtLeastOneFilter(ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString)) As Boolean
        ' A key whose value is empty does not count as a filter, and either dictionary may be
        ' Nothing. The type column gets the same blank substitution as in BuildObjectsPadRequest,
        ' so choosing an empty type counts as a filter here too.
        Dim oneFilterExists As Boolean = False
        ' Check if at least one filter on strings has been entered
        If Not oneFilterExists AndAlso (filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0) Then
            For Each column As String In filtersFromString.Keys
                oneFilterExists = Not String.IsNullOrEmpty(filtersFromString(column).Value)
                If oneFilterExists Then
                    Exit For
                End If
            Next
        End If
        ' Check if at least one filter on info lists has been entered
        If Not oneFilterExists AndAlso (filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0) Then
            For Each column As String In filtersFromInfoList.Keys
                Dim columnValue As New GBasic.GBString
                If column = "ContractCustomerTypeLabel" Then
                    columnValue.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(column).Value).Value
                Else
                    columnValue.Value = filtersFromInfoList(column).Value
                End If
                ' Filter used for infla' tarif on empty label of user type
                If column = "ContractCustomerTypeLabel" AndAlso String.IsNullOrEmpty(columnValue.Value) Then
                    columnValue.Value = " "
                End If
                oneFilterExists = Not String.IsNullOrEmpty(columnValue.Value)
                If oneFilterExists Then
                    Exit For
                End If
            Next
        End If

        Return oneFilterExists
    End Function

#End Region

End Class
