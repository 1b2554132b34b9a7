' Holds a tax record whose GBString values sit in private fields behind read/write properties.
' AddNew and Update validate company code, code and label through Mandatory before handing the
' object to GGlobal.MPayment. Delete, AddNewPeriod and DeleteAllPeriod reach the payment layer
' without field checks. MakeItemListTaxRate builds its own SQL, joining tax periods to taxes, so
' that a rate list can be offered per company.
Option Strict Off
Option Explicit On
Imports GDevice

''' <summary>
''' ProgId fixes the COM programmatic identifier under which this class is registered.
''' </summary>
<System.Runtime.InteropServices.ProgId("GTax_NET.GTax")> Public Class GTax
    Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGTax

    Private mvarCompanyCode As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    Private mvarFiscalId As New GBasic.GBString
    ''' <summary>
    ''' Starts at 1 from the constructor; inside this class it is read and written only through the
    ''' Status property.
    ''' </summary>
    Private mvarStatus As Byte
    Private mvarExternalRef As New GBasic.GBString

    Public Property FiscalId() As GBasic.GBString
        Get
            FiscalId = mvarFiscalId
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFiscalId = Value
        End Set
    End Property

    ' GROUP MANAGEMENT.
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemList = GGData.MakeDefaultItemList("Tax", Company, WithSuppliers)
    End Function
    ''' <summary>
    ''' Builds a list keyed by rate rather than by tax code, using the SQL assembled below.
    ''' </summary>
    Public Shared Function MakeItemListTaxRate(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Dim MySQLRequest As String

        ' DISTINCT collapses identical company/rate/label rows; for example, two periods of one
        ' tax both at rate 20 yield a single entry. The label is the trimmed tax code, a space,
        ' then the tax label.
        MySQLRequest = "SELECT DISTINCT TaxPeriod.CompanyCode, TaxPeriod.Rate AS TaxRate, rtrim(TaxPeriod.Tax_Code) + ' ' + Tax.Label AS TaxRateLabel"
        MySQLRequest = MySQLRequest & " FROM TaxPeriod,Tax"
        ' The text from VBtoSQLEgal is appended directly after the column name, so it has to carry
        ' the comparison itself.
        MySQLRequest = MySQLRequest & " WHERE TaxPeriod.CompanyCode" & Company.Code.VBtoSQLEgal()
        MySQLRequest = MySQLRequest & " AND TaxPeriod.CompanyCode=Tax.CompanyCode"
        MySQLRequest = MySQLRequest & " AND TaxPeriod.Tax_Code = Tax.Code"
        MySQLRequest = MySQLRequest & " ORDER BY TaxPeriod.Rate"

        ' The column names passed here must match the aliases in the SELECT (TaxRate, CompanyCode,
        ' TaxRateLabel), or the list cannot find its key and label.
        MakeItemListTaxRate = GGData.MakeItemList(True, Company.IsOtherConfigSuppliers(), MySQLRequest, "TaxRate", "CompanyCode", "TaxRateLabel")
    End Function
    ''' <summary>
    ''' Implicit values 0, 1 and 2 are used as error numbers under this class's domain.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum
    ''' <summary>
    ''' Returns False without calling MPayment when Mandatory fails; otherwise returns what
    ''' AddNewTax returns.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim MyAddNew As Boolean

        MyAddNew = ValidateAddNew()

        If MyAddNew Then
            MyAddNew = GGlobal.MPayment.AddNewTax(Me, GCommit)
        End If

        AddNew = MyAddNew
    End Function
    ''' <summary>
    ''' ValidateDelete always returns True, so DeleteTax is always reached.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim MyDelete = ValidateDelete()

        If MyDelete Then
            MyDelete = GGlobal.MPayment.DeleteTax(Me, GCommit)
        End If

        Delete = MyDelete
    End Function
    Public Function Update(ByRef GCommit As Boolean) As Boolean

        Dim MyUpdate = ValidateUpdate()

        If MyUpdate Then
            MyUpdate = GGlobal.MPayment.UpdateTax(Me, GCommit)
        End If

        Update = MyUpdate
    End Function

    ' Access.
    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarExternalRef = value
        End Set
    End Property
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GTax)
        FindByExternalRef = GGlobal.MPayment.FindTaxByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' ValidateAddNewPeriod always returns True, so a period can be sent even when this tax's own
    ''' fields are empty. StartDate and Rate are passed ByRef to the payment layer.
    ''' </summary>
    Public Function AddNewPeriod(ByRef StartDate As GBasic.GBDate, ByRef Rate As GBasic.GBDouble, ByRef GCommit As Boolean) As Boolean
        Dim MyAddNew As Boolean

        MyAddNew = ValidateAddNewPeriod()

        If MyAddNew Then
            MyAddNew = GGlobal.MPayment.AddNewPeriod(Me, StartDate, Rate, GCommit)
        End If

        AddNewPeriod = MyAddNew
    End Function
    ''' <summary>
    ''' Goes straight to the payment layer with no validation step.
    ''' </summary>
    Public Function DeleteAllPeriod(ByRef GCommit As Boolean) As Boolean
        DeleteAllPeriod = GGlobal.MPayment.DeleteAllPeriod(Me, GCommit)
    End Function

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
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

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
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
    ''' Checks company code, code and label in that order and reports only the first empty one,
    ''' because each later test is guarded by MyMandatory.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim MyMandatory As Boolean

        MyMandatory = True

        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTax", "Mandatory")
            MyMandatory = False
        End If

        If MyMandatory And mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTax", "Mandatory")
            MyMandatory = False
        End If

        If MyMandatory And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GTax", "Mandatory")
            MyMandatory = False
        End If

        Mandatory = MyMandatory
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function


    ''' <summary>
    ''' Unlike GSupport.ValidateUpdate, no update timestamp is set here; only the mandatory check
    ''' runs.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
    End Function

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function
    Private Function ValidateAddNewPeriod() As Boolean
        ValidateAddNewPeriod = True
    End Function

    ''' <summary>
    ''' Empties the code, label and fiscal id values and sets Status to 1. mvarExternalRef keeps its
    ''' newly created instance.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = String.Empty
        mvarCode.Value = String.Empty
        mvarLabel.Value = String.Empty
        mvarStatus = 1

        mvarFiscalId.Value = String.Empty
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
