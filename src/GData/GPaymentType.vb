' Models a payment type that belongs to a company and sends its storage through GGlobal.MPayment.
' The public AddNew, Update, UpdateWithoutControl and Delete methods first run a private
' validation chain. That chain reports the first problem through GGlobal.GDI.Error and returns
' False, and the manager is called only when it passes. The shared MakeItemList overloads build
' pick lists from the PaymentType table. The LinkMoreInfo methods attach extra-information
' records, which a first/next pair then walks.
Option Strict Off
Option Explicit On

Imports GDevice.GDeclaration
Imports System.Windows.Forms

Public Class GPaymentType
	Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPaymentType

	'local variable(s) to hold property value(s)
	Private mvarCompanyCode As GBasic.GBString 'local copy
	Private mvarCode As GBasic.GBString 'local copy
	Private mvarLabel As GBasic.GBString 'local copy
	Private mvarPrincipalCurrency As GBasic.GBBoolean 'local copy
	Private mvarDefaultCurrency_CompanyCode As GBasic.GBString
	Private mvarDefaultCurrency As GBasic.GBString 'local copy
	Private mvarSelectCurrency As GBasic.GBBoolean 'local copy
	Private mvarSale As GBasic.GBBoolean 'local copy
	Private mvarCash As GBasic.GBBoolean 'local copy
	Private mvarTape As Short 'local copy
	Private mvarDisplayOrder As Byte
	Private mvarStatus As Byte 'local copy
	
	''' <summary>
	''' Sentinel values: a Tape of 0 turns off the tape uniqueness check, and a DisplayOrder of 0
	''' makes ValidateNumber allocate an order when the row is inserted.
	''' </summary>
	Private Const NOTAPE As Short = 0
	Private Const NOORDER As Short = 0
	
	'UPGRADE_NOTE: Error_Renamed étant une instruction, le membre a été renommé. Cliquez ici pour en savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	Private Enum Error_Renamed
		EMandatoryCode
		EMandatoryLabel
		EValidateDelete
		EValidateUniqueTape
	End Enum
	Private mvarExternalRef As GBasic.GBString
    Private mvarSortOrder As Long
	Private mvarUseCashDrawer As GBasic.GBBoolean

    ''' <summary>
    ''' Hands the work to GGData.MakeDefaultItemList using the table name; use the three-argument
    ''' overload to restrict the list on PrincipalCurrency.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemList("PaymentType", Company, WithSuppliers)
    End Function

    ''' <summary>
    ''' Builds the SQL by hand so rows can be filtered on PrincipalCurrency. The Boolean is wrapped
    ''' in a GBBoolean so that VBtoSQL renders it in the literal form that GGlobal.MDB.BaseType
    ''' expects.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal mainCurrency As Boolean) As GBasic.GItemList
		Dim WText As String
		WText = "SELECT Code,Label,CompanyCode"
        WText = WText & " FROM PaymentType "
        WText = WText & " WHERE CompanyCode " & Company.ConfigCodeToSQLEgal(True)
        WText = WText & " AND PrincipalCurrency=" & (New GBasic.GBBoolean(mainCurrency)).VBtoSQL(GGlobal.MDB.BaseType)
		' Sorting by Code and then CompanyCode keeps rows that share a code but come from
		' different companies next to each other.
		WText = WText & " ORDER BY Code,CompanyCode"
        MakeItemList = GGData.MakeItemList(True, WithSuppliers, WText, "Code", "CompanyCode", "Label")
	End Function


    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemListWithoutCode("PaymentType", Company, WithSuppliers)
    End Function

    ''' <summary>
    ''' Runs the mandatory fields check, then the tape uniqueness check, before MPayment writes the
    ''' row. On failure nothing is written and the error stays in GGlobal.GDI.Error.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = ValidateUpdate()
        If Update Then
            Update = GGlobal.MPayment.UpdatePaymentType(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Checks only the mandatory fields and skips the tape uniqueness test, so it can store a Tape
    ''' value that Update would reject.
    ''' </summary>
    Public Function UpdateWithoutControl(ByRef GCommit As Boolean) As Boolean
        UpdateWithoutControl = Mandatory()
        If UpdateWithoutControl Then
            UpdateWithoutControl = GGlobal.MPayment.UpdatePaymentType(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Insertion also runs ValidateNumber, which may assign DisplayOrder, so the object handed to
    ''' MPayment can differ from what the caller set.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = ValidateAddNew()
        If AddNew Then
            AddNew = GGlobal.MPayment.AddNewPaymentType(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Refused when this row is the cash or term payment configured in GDConfig; see
    ''' ValidateDelete.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = ValidateDelete()
        If Delete Then
            Delete = GGlobal.MPayment.DeletePaymentType(Me, GCommit)
        End If
    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPaymentType)
        Return GGlobal.MPayment.FindPaymentTypeByExternalRef(ExternalRef)
    End Function

    Public Function LinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Obligatory As GBasic.GBBoolean, ByRef MIOrder As GBasic.GBInteger, ByRef GCommit As Boolean) As Boolean
        LinkMoreInfo = GGlobal.MPayment.LinkMoreInfo(Me, MoreInfo, Obligatory, MIOrder, GCommit)
    End Function

    Public Function DeleteAllLinkMoreInfo(ByRef GCommit As Boolean) As Boolean
        DeleteAllLinkMoreInfo = GGlobal.MPayment.DeleteAllLinkMoreInfo(Me, GCommit)
    End Function

    Public Function FindLinkMoreInfo(ByVal MoreInfoCompanyCode As GBasic.GBString, ByVal MoreInfoCode As GBasic.GBString, ByRef MoreInfo As GMoreInfo, ByRef Obligatory As Boolean, ByRef MIOrder As Short) As Boolean
        FindLinkMoreInfo = GGlobal.MMoreInfo.FindPaymentLinkMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, MoreInfo, Obligatory, MIOrder)
    End Function

    Public Function FindFirstLinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Obligatory As Boolean, ByRef MIOrder As Short) As Boolean
        FindFirstLinkMoreInfo = GGlobal.MMoreInfo.FindFirstPaymentLinkMoreInfo(Me, MoreInfo, Obligatory, MIOrder)
    End Function

    ''' <summary>
    ''' Passes no payment type, so it continues the enumeration that MMoreInfo began in
    ''' FindFirstLinkMoreInfo; call that method first.
    ''' </summary>
    Public Function FindNextLinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Obligatory As Boolean, ByRef MIOrder As Short) As Boolean
        FindNextLinkMoreInfo = GGlobal.MMoreInfo.FindNextPaymentLinkMoreInfo(MoreInfo, Obligatory, MIOrder)
    End Function

    ''' <summary>
    ''' Formats the value according to the company's payment data presentation. With code CB and
    ''' label Card, ERName gives "Card", ERCodeName gives "CB Card" and ERNameCode gives "Card
    ''' (CB)". With no presentation, or any other representation, it falls back to Object.ToString,
    ''' which returns the type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim DP As GDataPresentation = GDataProxy.GetDataPresentation(CompanyCode.Value, EDataType.EDTPayment)
        If DP IsNot Nothing Then
            Select Case DP.Representation
                Case ERepresentation.ERName
                    Return mvarLabel.Value
                Case ERepresentation.ERCodeName
                    Return mvarCode.Value & " " & mvarLabel.Value
                Case ERepresentation.ERNameCode
                    Return mvarLabel.Value & " (" & mvarCode.Value & ")"
            End Select
        End If
        Return MyBase.ToString
    End Function

#Region "Property"
    Public Property SortOrder() As Long
        Get
            SortOrder = mvarSortOrder
        End Get
        Set(ByVal value As Long)
            mvarSortOrder = value
        End Set
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarExternalRef = value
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


    Public Property Tape() As Short
		Get
			Tape = mvarTape
		End Get
		Set(ByVal Value As Short)
			mvarTape = Value
		End Set
	End Property


    Public Property DisplayOrder() As Byte
        Get
            Return mvarDisplayOrder
        End Get
        Set(ByVal value As Byte)
            mvarDisplayOrder = value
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


    Public Property DefaultCurrency() As GBasic.GBString
        Get
            Return mvarDefaultCurrency
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarDefaultCurrency = value
        End Set
    End Property

    Public Property DefaultCurrency_CompanyCode() As GBasic.GBString
        Get
            DefaultCurrency_CompanyCode = mvarDefaultCurrency_CompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarDefaultCurrency_CompanyCode = value
        End Set
    End Property

    Public Property PrincipalCurrency() As GBasic.GBBoolean
        Get
            PrincipalCurrency = mvarPrincipalCurrency
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarPrincipalCurrency = Value
        End Set
    End Property

    Public Property UseCashDrawer() As GBasic.GBBoolean
        Get
            Return mvarUseCashDrawer
        End Get
        Set(ByVal value As GBasic.GBBoolean)
            mvarUseCashDrawer = value
        End Set
    End Property

    Public Property Sale() As GBasic.GBBoolean
        Get
            Sale = mvarSale
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSale = Value
        End Set
    End Property

    Public Property SelectCurrency() As GBasic.GBBoolean
        Get
            SelectCurrency = mvarSelectCurrency
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSelectCurrency = Value
        End Set
    End Property

    Public Property Cash() As GBasic.GBBoolean
        Get
            Cash = mvarCash
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCash = Value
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

#End Region

#Region "Validate"
    ''' <summary>
    ''' Checks company code, code and label in that order and stops at the first empty one, so each
    ''' call initialises at most one error. An empty company code is reported with the same
    ''' EMandatoryCode number as an empty code.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim ok As Boolean
        ok = True
        If (mvarCompanyCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPaymentType, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPaymentType", "Mandatory", "", "", 0, "")
            ok = False
        End If
        If (ok And mvarCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPaymentType, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPaymentType", "Mandatory", "", "", 0, "")
            ok = False
        End If
        If (ok And mvarLabel.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPaymentType, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GPaymentType", "Mandatory", "", "", 0, "")
            ok = False
        End If
        Mandatory = ok
    End Function
    Private Function ValidateDelete() As Boolean
        Dim ok As Boolean

        ok = True
        ' And binds tighter than Or, so the test means (code and company match the cash payment)
        ' or (code and company match the term payment). For example, Code ESP in company 01 is
        ' refused when CashPayment_Code is ESP and CashPayment_CompanyCode is 01, whatever the
        ' term payment is.
        If GGlobal.GDI.GDConfig.CashPayment_Code.Value = mvarCode.Value And GGlobal.GDI.GDConfig.CashPayment_CompanyCode.Value = mvarCompanyCode.Value Or GGlobal.GDI.GDConfig.TermPayment_Code.Value = mvarCode.Value And GGlobal.GDI.GDConfig.TermPayment_CompanyCode.Value = mvarCompanyCode.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPaymentType, Error_Renamed.EValidateDelete, GBasic.GDeclaration.EErrorLevel.ELError, "GPaymentType", "ValidateDelete", "", "", 0, "")
            ok = False
        End If
        ValidateDelete = ok
    End Function
    ''' <summary>
    ''' Mandatory must pass before the uniqueness lookup, so no database query runs for an
    ''' incomplete object.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
        If ValidateUpdate = True Then
            ValidateUpdate = ValidateUniqueKey()
        End If
    End Function
    ''' <summary>
    ''' Each step runs only when the one before it succeeded. ValidateNumber comes last, so a
    ''' DisplayOrder is allocated only for an object that passed the other checks.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
        If ValidateAddNew = True Then
            ValidateAddNew = ValidateUniqueKey()
        End If
        If ValidateAddNew = True Then
            ValidateAddNew = ValidateNumber()
        End If
    End Function
    Private Function ValidateUniqueKey() As Boolean
        Dim ok As Boolean

        ok = True
        ' Skipped entirely for NOTAPE. Otherwise a True answer from FindPaymentTypeTape for this
        ' company, code and tape raises EValidateUniqueTape, with the code as extra text.
        If mvarTape <> NOTAPE Then
            If GGlobal.MPayment.FindPaymentTypeTape(mvarCompanyCode, mvarCode, mvarTape) Then
                'When the tape has already been pointed, signals, no update
                GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPaymentType, Error_Renamed.EValidateUniqueTape, GBasic.GDeclaration.EErrorLevel.ELError, "GPaymentType", "ValidateDelete", mvarCode.Value, "", 0, "")
                ok = False
            End If
        End If

        ValidateUniqueKey = ok
    End Function
    Private Function ValidateNumber() As Boolean
        Dim ok As Boolean
        Dim MaxOrder As Byte

        ok = True
        ' Acts only while DisplayOrder is still NOORDER. It reads the current maximum order from
        ' MPayment and takes the next number, so a maximum of 4 gives 5. A failed lookup makes
        ' AddNew fail. The result is stored in a Byte, so it must stay within 0 to 255.
        If mvarDisplayOrder = NOORDER Then
            ok = GGlobal.MPayment.FindPaymentTypeOrder(MaxOrder)
            If ok Then
                mvarDisplayOrder = MaxOrder + 1
            End If
        End If
        ValidateNumber = ok
    End Function

#End Region

    ''' <summary>
    ''' Defaults: status 1, principal currency and sale on, currency selection and cash drawer off,
    ''' no tape and no order. Cash and the default-currency fields keep whatever state their new
    ''' wrappers start with.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
		mvarCompanyCode.Value = ""
		mvarCode.Value = ""
		mvarLabel.Value = ""
		mvarStatus = 1
		mvarPrincipalCurrency.Value = True
		mvarSelectCurrency.Value = False
		mvarDisplayOrder = NOORDER
		mvarTape = NOTAPE
		mvarSale.Value = True
		mvarUseCashDrawer.Value = False
	End Sub
    ''' <summary>
    ''' Every GBString and GBBoolean must exist before Class_Initialize_Renamed runs, because that
    ''' method assigns their Value members; reversing the order would fail on a null reference.
    ''' </summary>
    Public Sub New()
        mvarCompanyCode = New GBasic.GBString
        mvarCode = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        mvarPrincipalCurrency = New GBasic.GBBoolean
        mvarDefaultCurrency_CompanyCode = New GBasic.GBString
        mvarDefaultCurrency = New GBasic.GBString
        mvarSelectCurrency = New GBasic.GBBoolean
        mvarSale = New GBasic.GBBoolean
        mvarCash = New GBasic.GBBoolean
        mvarExternalRef = New GBasic.GBString
        mvarUseCashDrawer = New GBasic.GBBoolean

        Class_Initialize_Renamed()
    End Sub
End Class
