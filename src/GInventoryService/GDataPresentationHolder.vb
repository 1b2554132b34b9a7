' Adapts a GDataPresentation record to the StorableObject contract so a property sheet can edit
' its data type, representation and sort order. Each setter converts the configurator enum to the
' GData enum through its integer value and raises OnSaveRequired only when the value actually
' changes. The composite key, built with FormatId from the company code and the integer data type,
' is kept in _previousDataPresentationCode. Save compares that key with the current one, deletes
' the record stored under the old key when they differ, then writes the record and stores the new
' key. Retrieve reloads the record by its current key, and ToString gives a localized name for the
' data type.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.Windows.Forms
Imports System.Drawing

Imports GData
Imports GBasic
Imports TorvoZo.Resources
Imports TorvoZo.Resources.CashDeskServices
Imports TorvoZo.Windows.Forms
Imports TorvoZo.Windows.Forms.GridControls

''' <summary>
''' Wraps one data presentation record, keyed by company code and data type, so it can be edited
''' in a property sheet. The key it was loaded or last saved with is kept so Save can move the record when the
''' data type changes.
''' </summary>
Public Class GDataPresentationHolder
	Inherits StorableObject

#Region "Members"

	''' <summary>
	''' Starts as an empty record so a holder built with Nothing still has an object to read and
	''' write; the constructor replaces it when a record is given.
	''' </summary>
	Private _dataPresentation As GData.GDataPresentation = New GData.GDataPresentation
	''' <summary>
	''' Stays Nothing until the first save when the constructor is given Nothing. Otherwise it
	''' holds the key as loaded or last saved, in the same format as UniqueId.
	''' </summary>
	Private _previousDataPresentationCode As String = Nothing

#End Region

#Region "Localization"

	''' <summary>
	''' Message domain passed with each LocalizationEnum value to GGlobal.MyGMessage.FindMessage;
	''' the enum values are message numbers within this domain, not data type values.
	''' </summary>
	Private Const _cLocalizationDomain As Integer = 16

	Private Enum LocalizationEnum
		Singular = 0
		Plural = 1
		GlossaryDefinition = 2
		ProductCategoriesDataPresentation = 3
		ConsumerCategoriesDataPresentation = 4
		ValidityCategoriesDataPresentation = 5
		PriceCategoriesDataPresentation = 6
		ProductsDataPresentation = 7
		B2BCustomersDataPresentation = 8
		PaymentTypesDataPresentation = 9
		SaleProfilesDataPresentation = 10
	End Enum
	Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
		Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
	End Function

	Friend Shared ReadOnly Property TypeDisplay() As TypeDisplay
		Get
			Return _typeDisplay
		End Get
	End Property
	''' <summary>
	''' Shared descriptor built once for the type, holding the localized singular and plural names,
	''' the icon, a 32 by 32 bitmap and the glossary text; the pad manager returns it from
	''' HandledTypes and MyTypeDisplay.
	''' </summary>
	Private Shared _typeDisplay As TypeDisplay = New TypeDisplay(GetType(GDataPresentationHolder), FindMessage(LocalizationEnum.Singular), FindMessage(LocalizationEnum.Plural), _
		ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Objects.DataPresentation"), ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.DataPresentation", 32, 32), _
		FindMessage(LocalizationEnum.GlossaryDefinition))

#End Region

	''' <summary>
	''' A given record's key is recorded at once, so a later Save can detect a changed data type;
	''' with Nothing the blank record is kept and no previous key is set.
	''' </summary>
	Public Sub New(ByVal DataPresentation As GData.GDataPresentation)
		If Not (DataPresentation Is Nothing) Then
			Me._dataPresentation = DataPresentation
			Me._previousDataPresentationCode = GGBasic.FormatId(Me._dataPresentation.CompanyCode, New GBString(CInt(Me._dataPresentation.DataType).ToString))
		End If
	End Sub

	Public ReadOnly Property CompanyCode() As String
		Get
			Return Me._dataPresentation.CompanyCode.Value
		End Get
	End Property

	''' <summary>
	''' The configurator enum and the GData enum are linked only by their integer values, so values
	''' with the same number are treated as the same type.
	''' </summary>
	Public Property DataType() As Torvozo.ConfiguratorServices.DataPresentationTypeEnum
		Get
			Return CType(CType(Me._dataPresentation.DataType, Integer), Torvozo.ConfiguratorServices.DataPresentationTypeEnum)
		End Get
		Set(ByVal Value As Torvozo.ConfiguratorServices.DataPresentationTypeEnum)
			' Comparing first keeps assignment of an unchanged value from marking the object as
			' needing a save.
			If Me.DataType <> Value Then
				Me._dataPresentation.DataType = CType(CType(Value, Integer), GData.GDeclaration.EDataType)
				Me.OnSaveRequired(EventArgs.Empty)
			End If
		End Set
	End Property

	Public Property Representation() As Torvozo.ConfiguratorServices.DataPresentationRepresentationEnum
		Get
			Return CType(CType(Me._dataPresentation.Representation, Integer), Torvozo.ConfiguratorServices.DataPresentationRepresentationEnum)
		End Get
		Set(ByVal Value As Torvozo.ConfiguratorServices.DataPresentationRepresentationEnum)
			If Me.Representation <> Value Then
				Me._dataPresentation.Representation = CType(CType(Value, Integer), GData.GDeclaration.ERepresentation)
				Me.OnSaveRequired(EventArgs.Empty)
			End If
		End Set
	End Property

	Public Property SortOrder() As Torvozo.ConfiguratorServices.DataPresentationSortOrderEnum
		Get
			Return CType(CType(Me._dataPresentation.SortOrder, Integer), Torvozo.ConfiguratorServices.DataPresentationSortOrderEnum)
		End Get
		Set(ByVal Value As Torvozo.ConfiguratorServices.DataPresentationSortOrderEnum)
			If Me.SortOrder <> Value Then
				Me._dataPresentation.SortOrder = CType(CType(Value, Integer), GData.GDeclaration.ESortOrder)
				Me.OnSaveRequired(EventArgs.Empty)
			End If
		End Set
	End Property

#Region "IStorableObject implementation"

	''' <summary>
	''' Looks up by the current company code and data type, so after an unsaved data type change it
	''' searches under the new key, not the one the record was loaded with.
	''' </summary>
	Public Overrides Sub Retrieve()
		Me._dataPresentation.Find(Me._dataPresentation.CompanyCode.Value, Me._dataPresentation.DataType)
	End Sub

	Public Overrides Sub Save()
		' A different key means the data type was edited since load or the last save. The old key
		' is split back into company code and integer type, that record is found and deleted
		' through a temporary holder, and only then is the current record written. For example,
		' loaded with type 2 and changed to 4, the keys differ and the row for type 2 is removed.
		' With no previous key nothing is deleted.
		If (Me._previousDataPresentationCode IsNot Nothing AndAlso GGBasic.FormatId(Me._dataPresentation.CompanyCode, New GBString(CInt(Me._dataPresentation.DataType).ToString)) <> Me._previousDataPresentationCode) Then
			Dim temDataPresentation As New GDataPresentation
			If temDataPresentation.Find(GGBasic.GetCompanyCodeFromId(Me._previousDataPresentationCode).Value, CType(Integer.Parse(GGBasic.GetCodeFromId(Me._previousDataPresentationCode).Value), GData.GDeclaration.EDataType)) Then
				Dim temDataPresentationHolder As New GDataPresentationHolder(temDataPresentation)
				temDataPresentationHolder.Delete()
			End If
		End If
		Me._dataPresentation.Update(True)
		' Storing the key just written makes the next Save compare against it, so saving twice
		' without edits deletes nothing.
		Me._previousDataPresentationCode = GGBasic.FormatId(Me._dataPresentation.CompanyCode, New GBString(CInt(Me._dataPresentation.DataType).ToString))
	End Sub

	Public Overrides ReadOnly Property UniqueId() As Object
		Get
			' Built with the same FormatId layout that the pad manager's SQL produces for its
			' UniqueId column, so ids from the grid and from this property match.
			Return GBasic.GGBasic.FormatId(Me._dataPresentation.CompanyCode, New GBasic.GBString(CInt(Me._dataPresentation.DataType).ToString()))
		End Get
	End Property


	Public Overrides Function ToString() As String
		' A data type not listed in the cases yields an empty string.
		Dim strName As String = String.Empty
		Select Case CType(CType(Me._dataPresentation.DataType, Integer), Torvozo.ConfiguratorServices.DataPresentationTypeEnum)
			Case Torvozo.ConfiguratorServices.DataPresentationTypeEnum.ProductCategories
				strName = FindMessage(LocalizationEnum.ProductCategoriesDataPresentation)
			Case Torvozo.ConfiguratorServices.DataPresentationTypeEnum.ConsumerCategories
				strName = FindMessage(LocalizationEnum.ConsumerCategoriesDataPresentation)
			Case Torvozo.ConfiguratorServices.DataPresentationTypeEnum.ValidityCategories
				strName = FindMessage(LocalizationEnum.ValidityCategoriesDataPresentation)
			Case Torvozo.ConfiguratorServices.DataPresentationTypeEnum.PriceCategories
				strName = FindMessage(LocalizationEnum.PriceCategoriesDataPresentation)
			Case Torvozo.ConfiguratorServices.DataPresentationTypeEnum.Products
				strName = FindMessage(LocalizationEnum.ProductsDataPresentation)
			Case Torvozo.ConfiguratorServices.DataPresentationTypeEnum.SaleProfiles
				strName = FindMessage(LocalizationEnum.SaleProfilesDataPresentation)
			Case Torvozo.ConfiguratorServices.DataPresentationTypeEnum.B2BCustomers
				strName = FindMessage(LocalizationEnum.B2BCustomersDataPresentation)
			Case Torvozo.ConfiguratorServices.DataPresentationTypeEnum.PaymentTypes
				strName = FindMessage(LocalizationEnum.PaymentTypesDataPresentation)
		End Select
		Return strName
	End Function

#End Region

End Class
