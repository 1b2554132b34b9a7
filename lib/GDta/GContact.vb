''' <summary>
''' A contact of the partner bookings (table Contact, one row per contact whatever its kind:
''' ContactType 1 person, 2 company, 3 group), with its addresses (table ContactAddress) and
''' attributes (table ContactAttribute).
''' </summary>
Public MustInherit Class GContact

    Public CompanyCode As New GBString
    Public ContactID As New GBString
    Public DTAContactID As New GBString
    Public Abbreviation As New GBString
    Public Salutation As New GBString
    Public Phone As New GBString
    Public MobilePhone As New GBString
    Public Fax As New GBString
    Public EMail As New GBString
    Public Website As New GBString
    Public UpdateNeeded As New GBBoolean

    Protected MustOverride ReadOnly Property ContactType() As Integer

    ''' <summary>The columns of the kind of contact and their values, in the same order.</summary>
    Protected MustOverride Function KindColumns() As String()
    Protected MustOverride Function KindValues() As Object()
    Protected MustOverride Sub ReadKind(ByVal rs As GMDBResultSet)

    Private Function CommonValues() As Object()
        Return New Object() {DTAContactID.Value, Abbreviation.Value, Salutation.Value, Phone.Value, MobilePhone.Value, Fax.Value, EMail.Value, Website.Value, UpdateNeeded.Value}
    End Function

    Private Const CommonColumns As String = "DTAContactID, Abbreviation, Salutation, Phone, MobilePhone, Fax, EMail, Website, UpdateNeeded"

    Public Function AddNew(ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
        Dim columns As String = "CompanyCode, ContactID, ContactType, " & CommonColumns & ", " & String.Join(", ", KindColumns())
        Dim values As New List(Of Object) From {"", CompanyCode.Value, ContactID.Value, ContactType}
        values.AddRange(CommonValues())
        values.AddRange(KindValues())
        values(0) = "INSERT INTO Contact (" & columns & ") VALUES (" & String.Join(", ", Enumerable.Repeat("?", values.Count - 1).ToArray()) & ")"
        Return GGDta.Execute(GGDta.Connection(mdb), WithTransaction, values.ToArray())
    End Function

    ''' <summary>Writes the data of the contact (not its addresses and attributes).</summary>
    Public Function UpdateContactData(ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
        Dim sets As New List(Of String)
        For Each c As String In (CommonColumns.Split(","c).Select(Function(x) x.Trim()).Concat(KindColumns()))
            sets.Add(c & "=?")
        Next
        Dim values As New List(Of Object) From {"UPDATE Contact SET ContactType=?, " & String.Join(", ", sets.ToArray()) & " WHERE CompanyCode=? AND ContactID=?", ContactType}
        values.AddRange(CommonValues())
        values.AddRange(KindValues())
        values.Add(CompanyCode.Value)
        values.Add(ContactID.Value)
        Return GGDta.Execute(GGDta.Connection(mdb), WithTransaction, values.ToArray())
    End Function

    ''' <summary>Writes the data of the contact in the GDta database of the library.</summary>
    Public Function Update(ByVal WithTransaction As Boolean) As Boolean
        Return UpdateContactData(Nothing, WithTransaction)
    End Function

    Public Function DeleteAllAddresses(ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(GGDta.Connection(mdb), WithTransaction, New Object() {"DELETE FROM ContactAddress WHERE Contact_CompanyCode=? AND Contact_ContactID=?", CompanyCode.Value, ContactID.Value})
    End Function

    Public Function DeleteAllAttributes(ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(GGDta.Connection(mdb), WithTransaction, New Object() {"DELETE FROM ContactAttribute WHERE Contact_CompanyCode=? AND Contact_ContactID=?", CompanyCode.Value, ContactID.Value})
    End Function

    ''' <summary>
    ''' The contact of that id, as a GB2CContact, GB2BContact or GGroupContact; Nothing when
    ''' there is none.
    ''' </summary>
    Public Shared Function GetContact(ByVal CompanyCode As GBString, ByVal ContactID As GBString, Optional ByVal mdb As GMDB = Nothing) As GContact
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.Connection(mdb), "SELECT * FROM Contact WHERE CompanyCode=? AND ContactID=?", rs, CompanyCode.Value, ContactID.Value) OrElse rs.EOF Then Return Nothing
        Dim c As GContact
        Select Case CInt(GGDta.Col(rs, "ContactType"))
            Case 2
                c = New GB2BContact
            Case 3
                c = New GGroupContact
            Case Else
                c = New GB2CContact
        End Select
        c.CompanyCode.SQLToVB(GGDta.Col(rs, "CompanyCode"))
        c.ContactID.SQLToVB(GGDta.Col(rs, "ContactID"))
        c.DTAContactID.SQLToVB(GGDta.Col(rs, "DTAContactID"))
        c.Abbreviation.SQLToVB(GGDta.Col(rs, "Abbreviation"))
        c.Salutation.SQLToVB(GGDta.Col(rs, "Salutation"))
        c.Phone.SQLToVB(GGDta.Col(rs, "Phone"))
        c.MobilePhone.SQLToVB(GGDta.Col(rs, "MobilePhone"))
        c.Fax.SQLToVB(GGDta.Col(rs, "Fax"))
        c.EMail.SQLToVB(GGDta.Col(rs, "EMail"))
        c.Website.SQLToVB(GGDta.Col(rs, "Website"))
        c.UpdateNeeded.SQLToVB(GGDta.Col(rs, "UpdateNeeded"))
        c.ReadKind(rs)
        Return c
    End Function

End Class

''' <summary>A person.</summary>
Public Class GB2CContact
    Inherits GContact

    Public Title As New GBString
    Public FirstName As New GBString
    Public MiddleName As New GBString
    Public LastName As New GBString
    Public AdditionalFirstName As New GBString
    Public AdditionalLastName As New GBString
    Public Gender As GDeclaration.EGender
    Public Nationality As New GBString
    Public AcceptsMailing As New GBBoolean
    Public BirthDate As New GBDate(Date.MinValue)
    Public Photo As Byte()
    ' The code of the client in the cash desks that this contact became.
    Public ClientCode As New GBString

    Protected Overrides ReadOnly Property ContactType() As Integer
        Get
            Return 1
        End Get
    End Property

    Protected Overrides Function KindColumns() As String()
        Return New String() {"Title", "FirstName", "MiddleName", "LastName", "AdditionalFirstName", "AdditionalLastName", "Gender", "Nationality", "AcceptsMailing", "BirthDate", "Photo", "ClientCode"}
    End Function

    Protected Overrides Function KindValues() As Object()
        Return New Object() {Title.Value, FirstName.Value, MiddleName.Value, LastName.Value, AdditionalFirstName.Value, AdditionalLastName.Value, CInt(Gender), Nationality.Value, AcceptsMailing.Value, GGDta.DateParam(BirthDate), Photo, ClientCode.Value}
    End Function

    Protected Overrides Sub ReadKind(ByVal rs As GMDBResultSet)
        Title.SQLToVB(GGDta.Col(rs, "Title"))
        FirstName.SQLToVB(GGDta.Col(rs, "FirstName"))
        MiddleName.SQLToVB(GGDta.Col(rs, "MiddleName"))
        LastName.SQLToVB(GGDta.Col(rs, "LastName"))
        AdditionalFirstName.SQLToVB(GGDta.Col(rs, "AdditionalFirstName"))
        AdditionalLastName.SQLToVB(GGDta.Col(rs, "AdditionalLastName"))
        Gender = CType(CInt(GGDta.Col(rs, "Gender")), GDeclaration.EGender)
        Nationality.SQLToVB(GGDta.Col(rs, "Nationality"))
        AcceptsMailing.SQLToVB(GGDta.Col(rs, "AcceptsMailing"))
        BirthDate.SQLToVB(GGDta.Col(rs, "BirthDate"))
        Dim p As Object = GGDta.Col(rs, "Photo")
        If TypeOf p Is Byte() Then Photo = CType(p, Byte())
        ClientCode.SQLToVB(GGDta.Col(rs, "ClientCode"))
    End Sub

    ''' <summary>
    ''' The address of the contact with the highest position (the one given last); False when it has none.
    ''' </summary>
    Public Function FindLastAddress(ByRef Address As GAddress) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.MDB, "SELECT TOP 1 Position, FirstAddress, SecondAddress, ThirdAddress, FourthAddress, City, PostalCode, Region, Country FROM ContactAddress " & _
                           "WHERE Contact_CompanyCode=? AND Contact_ContactID=? ORDER BY Position DESC", rs, CompanyCode.Value, ContactID.Value) OrElse rs.EOF Then Return False
        If Address Is Nothing Then Address = New GAddress
        Address.Contact_CompanyCode.Value = CompanyCode.Value
        Address.Contact_ContactID.Value = ContactID.Value
        Address.Position = CInt(GGDta.Col(rs, "Position"))
        Address.FirstAddress.SQLToVB(GGDta.Col(rs, "FirstAddress"))
        Address.SecondAddress.SQLToVB(GGDta.Col(rs, "SecondAddress"))
        Address.ThirdAddress.SQLToVB(GGDta.Col(rs, "ThirdAddress"))
        Address.FourthAddress.SQLToVB(GGDta.Col(rs, "FourthAddress"))
        Address.City.SQLToVB(GGDta.Col(rs, "City"))
        Address.PostalCode.SQLToVB(GGDta.Col(rs, "PostalCode"))
        Address.Region.SQLToVB(GGDta.Col(rs, "Region"))
        Address.Country.SQLToVB(GGDta.Col(rs, "Country"))
        rs.Close()
        Return True
    End Function

End Class

''' <summary>A company; its sales go to the contract customer ContractCustomer_*.</summary>
Public Class GB2BContact
    Inherits GContact

    Public Name As New GBString
    Public Description As New GBString
    Public AdditionalName As New GBString
    Public Iban As New GBString
    Public Unique_Id As New GBString
    Public ContractCustomer_CompanyCode As New GBString
    Public ContractCustomer_Code As New GBString

    Protected Overrides ReadOnly Property ContactType() As Integer
        Get
            Return 2
        End Get
    End Property

    Protected Overrides Function KindColumns() As String()
        Return New String() {"Name", "Description", "AdditionalName", "Iban", "Unique_Id", "ContractCustomer_CompanyCode", "ContractCustomer_Code"}
    End Function

    Protected Overrides Function KindValues() As Object()
        Return New Object() {Name.Value, Description.Value, AdditionalName.Value, Iban.Value, Unique_Id.Value, ContractCustomer_CompanyCode.Value, ContractCustomer_Code.Value}
    End Function

    Protected Overrides Sub ReadKind(ByVal rs As GMDBResultSet)
        Name.SQLToVB(GGDta.Col(rs, "Name"))
        Description.SQLToVB(GGDta.Col(rs, "Description"))
        AdditionalName.SQLToVB(GGDta.Col(rs, "AdditionalName"))
        Iban.SQLToVB(GGDta.Col(rs, "Iban"))
        Unique_Id.SQLToVB(GGDta.Col(rs, "Unique_Id"))
        ContractCustomer_CompanyCode.SQLToVB(GGDta.Col(rs, "ContractCustomer_CompanyCode"))
        ContractCustomer_Code.SQLToVB(GGDta.Col(rs, "ContractCustomer_Code"))
    End Sub

End Class

''' <summary>A group of persons.</summary>
Public Class GGroupContact
    Inherits GContact

    Public Name As New GBString
    Public Description As New GBString

    Protected Overrides ReadOnly Property ContactType() As Integer
        Get
            Return 3
        End Get
    End Property

    Protected Overrides Function KindColumns() As String()
        Return New String() {"Name", "Description"}
    End Function

    Protected Overrides Function KindValues() As Object()
        Return New Object() {Name.Value, Description.Value}
    End Function

    Protected Overrides Sub ReadKind(ByVal rs As GMDBResultSet)
        Name.SQLToVB(GGDta.Col(rs, "Name"))
        Description.SQLToVB(GGDta.Col(rs, "Description"))
    End Sub

End Class

''' <summary>An address of a contact (table ContactAddress).</summary>
Public Class GAddress

    Public Contact_CompanyCode As New GBString
    Public Contact_ContactID As New GBString
    Public Position As Integer
    Public FirstAddress As New GBString
    Public SecondAddress As New GBString
    Public ThirdAddress As New GBString
    Public FourthAddress As New GBString
    Public City As New GBString
    Public PostalCode As New GBString
    Public Region As New GBString
    Public Country As New GBString

    Public Function AddNew(ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(GGDta.Connection(mdb), WithTransaction, New Object() { _
            "INSERT INTO ContactAddress (Contact_CompanyCode, Contact_ContactID, Position, FirstAddress, SecondAddress, ThirdAddress, FourthAddress, City, PostalCode, Region, Country) " & _
            "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", _
            Contact_CompanyCode.Value, Contact_ContactID.Value, Position, FirstAddress.Value, SecondAddress.Value, ThirdAddress.Value, FourthAddress.Value, _
            City.Value, PostalCode.Value, Region.Value, Country.Value})
    End Function

End Class

''' <summary>An attribute of a contact (table ContactAttribute), e.g. G7B2BCODE.</summary>
Public Class GContactAttribute

    Public Contact_CompanyCode As New GBString
    Public Contact_ContactID As New GBString
    Public AKey As New GBString
    Public StringValue As New GBString

    Public Function AddNew(ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(GGDta.Connection(mdb), WithTransaction, New Object() { _
            "INSERT INTO ContactAttribute (Contact_CompanyCode, Contact_ContactID, AKey, StringValue) VALUES (?, ?, ?, ?)", _
            Contact_CompanyCode.Value, Contact_ContactID.Value, AKey.Value, StringValue.Value})
    End Function

    ''' <summary>The attribute AKey of the contact; False when the contact has none.</summary>
    Public Function Find(ByVal Contact As GContact, ByVal AKey As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.MDB, "SELECT StringValue FROM ContactAttribute WHERE Contact_CompanyCode=? AND Contact_ContactID=? AND AKey=?", rs, _
                           Contact.CompanyCode.Value, Contact.ContactID.Value, AKey.Value) OrElse rs.EOF Then Return False
        Contact_CompanyCode.Value = Contact.CompanyCode.Value
        Contact_ContactID.Value = Contact.ContactID.Value
        Me.AKey.Value = AKey.Value
        StringValue.SQLToVB(GGDta.Col(rs, "StringValue"))
        rs.Close()
        Return True
    End Function

End Class
