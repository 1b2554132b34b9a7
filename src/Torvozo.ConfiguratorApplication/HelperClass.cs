/*
 * Holds display metadata for the configurator's object types, together with factory methods for
 * their property sheets. Each TypeDisplay bundles a type, localized singular and plural names, an
 * icon, a 32-pixel image and a glossary text, and the list and object-pad window managers pass
 * these to their base classes. The factory methods set read-only mode from the caller's flag, or
 * else from the service's Write right, before building the sheet. Static fields initialize in
 * textual order on first use, so the icon and image fields must stay above the TypeDisplay fields
 * that read them.
 */
using TorvoZo.Resources;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using Torvozo.Internationalization;
using Torvozo.Services;
using System.Drawing;

namespace Torvozo.ConfiguratorApplication
{
  internal static class HelperClass
  {
    /// <summary>
    /// Domain number passed to every text lookup in this class.
    /// </summary>
    private const int _cLocalizationDomain = 0;
    /// <summary>
    /// Each member's ordinal is its text number in domain 0: B2BCustomerSingularText is 0,
    /// PaymentTypeSingularText is 24 and CatalogSingularText is 27. Inserting a member shifts the
    /// numbers of every member after it.
    /// </summary>
    private enum LocalizationEnum
    {
      B2BCustomerSingularText,
      B2BCustomerPluralText,
      B2BCustomerGlossaryDefinition,
      PriceCategorySingularText,
      PriceCategoryPluralText,
      PriceCategoryGlossaryDefinition,
      ProductSingularText,
      ProductPluralText,
      ProductGlossaryDefinition,
      ProductCategorySingularText,
      ProductCategoryPluralText,
      ProductCategoryGlossaryDefinition,
      ConsumerCategorySingularText,
      ConsumerCategoryPluralText,
      ConsumerCategoryGlossaryDefinition,
      ValidityCategorySingularText,
      ValidityCategoryPluralText,
      ValidityCategoryGlossaryDefinition,

      PreferenceSingularText,
      PreferencePluralText,
      PreferenceGlossaryDefinition,
      PreferenceCashDeskSingularText,
      PreferenceSaleProfileSingularText,
      PreferenceUserSingularText,
      
      PaymentTypeSingularText,
      PaymentTypePluralText,
      PaymentTypeGlossaryDefinition,

      CatalogSingularText,
      CatalogPluralText,
      CatalogGlossaryDefinition,
    }

    /// <summary>
    /// Casts the enum to its int text number and reads that text for domain 0 from
    /// MyLocalization.MdbFileName.
    /// </summary>
    private static string FindMessage(LocalizationEnum localizationNumber)
    {
      return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
    }

    /// <summary>
    /// A null short view yields null. A true forceReadOnly skips the rights query. Otherwise the
    /// sheet is read-only only when the preference service returns a validation whose Value is
    /// false, and a null validation leaves it editable. The short view serves only the rights check
    /// and is not handed to the sheet.
    /// </summary>
    internal static PropertySheetPreference CreatePropertySheetPreference(IWindowManager windowManagerOwner, LoginView login, ShortView preferenceShortView, bool forceReadOnly, bool allowNavigation)
    {
      if (preferenceShortView == null)
      {
        return null;
      }
      bool isReadOnly = forceReadOnly;
      if (!isReadOnly)
      {
        ValidationView validationView = PreferenceServiceManager.MyInstance.GetObjectRight(login, preferenceShortView, ObjectFunctionEnum.Write);
        isReadOnly = (validationView != null && !validationView.Value);
      }
      return new PropertySheetPreference(windowManagerOwner, login, isReadOnly, allowNavigation);
    }

    /// <summary>
    /// Same rule as the preference factory, with B2BCustomerServiceManager giving the Write right;
    /// B2BCustomerObjectPadWindowManager calls it with forceReadOnly false.
    /// </summary>
    internal static PropertySheetB2BCustomer CreatePropertySheetB2BCustomer(IWindowManager windowManagerOwner, LoginView login, ShortView b2bCustomerShortView, bool forceReadOnly, bool allowNavigation)
    {
      if (b2bCustomerShortView == null)
      {
        return null;
      }
      bool isReadOnly = forceReadOnly;
      if (!isReadOnly)
      {
        ValidationView validationView = B2BCustomerServiceManager.MyInstance.GetObjectRight(login, b2bCustomerShortView, ObjectFunctionEnum.Write);
        isReadOnly = (validationView != null && !validationView.Value);
      }
      return new PropertySheetB2BCustomer(windowManagerOwner, login, isReadOnly, allowNavigation);
    }

    /// <summary>
    /// Same rule, with the Write right taken from PaymentTypeServiceManager.
    /// </summary>
    internal static PropertySheetPaymentType CreatePropertySheetPaymentType(IWindowManager windowManagerOwner, LoginView login, ShortView paymentTypeShortView, bool forceReadOnly, bool allowNavigation)
    {
      if (paymentTypeShortView == null)
      {
        return null;
      }
      bool isReadOnly = forceReadOnly;
      if (!isReadOnly)
      {
        ValidationView validationView = PaymentTypeServiceManager.MyInstance.GetObjectRight(login, paymentTypeShortView, ObjectFunctionEnum.Write);
        isReadOnly = (validationView != null && !validationView.Value);
      }
      return new PropertySheetPaymentType(windowManagerOwner, login, isReadOnly, allowNavigation);
    }

    /// <summary>
    /// Same rule with CatalogServiceManager; CatalogObjectPadWindowManager is a caller, and the
    /// sheet binds itself to CatalogTypeDisplay.
    /// </summary>
    internal static PropertySheetCatalog CreatePropertySheetCatalog(IWindowManager windowManagerOwner, LoginView login, ShortView catalogShortView, bool forceReadOnly, bool allowNavigation)
    {
      if (catalogShortView == null)
      {
        return null;
      }
      bool isReadOnly = forceReadOnly;
      if (!isReadOnly)
      {
        ValidationView validationView = CatalogServiceManager.MyInstance.GetObjectRight(login, catalogShortView, ObjectFunctionEnum.Write);
        isReadOnly = (validationView != null && !validationView.Value);
      }
      return new PropertySheetCatalog(windowManagerOwner, login, isReadOnly, allowNavigation);
    }

    /// <summary>
    /// Same rule, with PriceCategoryServiceManager deciding read-only mode.
    /// </summary>
    internal static PropertySheetPriceCategory CreatePropertySheetPriceCategory(IWindowManager windowManagerOwner, LoginView login, ShortView priceCategoryShortView, bool forceReadOnly, bool allowNavigation)
    {
      if (priceCategoryShortView == null)
      {
        return null;
      }
      bool isReadOnly = forceReadOnly;
      if (!isReadOnly)
      {
        ValidationView validationView = PriceCategoryServiceManager.MyInstance.GetObjectRight(login, priceCategoryShortView, ObjectFunctionEnum.Write);
        isReadOnly = (validationView != null && !validationView.Value);
      }
      return new PropertySheetPriceCategory(windowManagerOwner, login, isReadOnly, allowNavigation);
    }

    /// <summary>
    /// Same rule, with ProductServiceManager deciding read-only mode.
    /// </summary>
    internal static PropertySheetProduct CreatePropertySheetProduct(IWindowManager windowManagerOwner, LoginView login, ShortView productShortView, bool forceReadOnly, bool allowNavigation)
    {
      if (productShortView == null)
      {
        return null;
      }
      bool isReadOnly = forceReadOnly;
      if (!isReadOnly)
      {
        ValidationView validationView = ProductServiceManager.MyInstance.GetObjectRight(login, productShortView, ObjectFunctionEnum.Write);
        isReadOnly = (validationView != null && !validationView.Value);
      }
      return new PropertySheetProduct(windowManagerOwner, login, isReadOnly, allowNavigation);
    }

    /// <summary>
    /// Icons and 32 by 32 bitmaps are fetched once, when the class is first used, and shared by the
    /// TypeDisplay fields below.
    /// </summary>
    static Icon _iconB2BCustomer = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.B2BCustomer");
    static Image _imgB2BCustomer32 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.B2BCustomer", 32, 32);
    static Icon _iconCatalog = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Catalog");
    static Image _imgCatalog32 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Catalog", 32, 32);
    static Icon _iconPriceCategory = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.PriceCategory");
    static Image _imgPriceCategory32 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.PriceCategory", 32, 32);
    static Icon _iconProduct = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Product");
    static Image _imgProduct32 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Product", 32, 32);

    static Icon _iconProductCategory = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ProductCategory");
    static Image _imgProductCategory32 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.ProductCategory", 32, 32);
    static Icon _iconConsumerCategory = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ConsumerCategory");
    static Image _imgConsumerCategory32 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.ConsumerCategory", 32, 32);
    static Icon _iconValidityCategory = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ValidityCategory");
    static Image _imgValidityCategory32 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.ValidityCategory", 32, 32);

    /// <summary>
    /// Preference images come from ResourceAccessor rather than ResourceAccessorNew, and every
    /// preference display and the secondary window share this pair.
    /// </summary>
    static Icon _iconPreferences = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.CashDeskPreferences");
    static Image _imgPreferences32 = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDeskPreferences", 32, 32);

    /// <summary>
    /// Payment types use the resource named Payment rather than one named after the type.
    /// </summary>
    static Icon _iconPaymentType = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Payment");
    static Image _imgPaymentType32 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Payment", 32, 32);

    /// <summary>
    /// Argument order is type, singular name, plural name, icon, 32-pixel image and glossary text;
    /// these static instances are what list managers and HandledTypes hand out.
    /// </summary>
    static internal TypeDisplay B2BCustomerTypeDisplay = new TypeDisplay(typeof(B2BCustomer), FindMessage(LocalizationEnum.B2BCustomerSingularText), FindMessage(LocalizationEnum.B2BCustomerPluralText), _iconB2BCustomer, _imgB2BCustomer32, FindMessage(LocalizationEnum.B2BCustomerGlossaryDefinition));
    static internal TypeDisplay CatalogTypeDisplay = new TypeDisplay(typeof(Catalog), FindMessage(LocalizationEnum.CatalogSingularText), FindMessage(LocalizationEnum.CatalogPluralText), _iconCatalog, _imgCatalog32, FindMessage(LocalizationEnum.CatalogGlossaryDefinition));
    static internal TypeDisplay PriceCategoryTypeDisplay = new TypeDisplay(typeof(PriceCategory), FindMessage(LocalizationEnum.PriceCategorySingularText), FindMessage(LocalizationEnum.PriceCategoryPluralText), _iconPriceCategory, _imgPriceCategory32, FindMessage(LocalizationEnum.PriceCategoryGlossaryDefinition));
    static internal TypeDisplay ProductTypeDisplay = new TypeDisplay(typeof(Product), FindMessage(LocalizationEnum.ProductSingularText), FindMessage(LocalizationEnum.ProductPluralText), _iconProduct, _imgProduct32, FindMessage(LocalizationEnum.ProductGlossaryDefinition));

    /// <summary>
    /// All three category displays register typeof(StorableObject), so they share one type and
    /// differ only in texts and images.
    /// </summary>
    static internal TypeDisplay ProductCategoryTypeDisplay = new TypeDisplay(typeof(StorableObject), FindMessage(LocalizationEnum.ProductCategorySingularText), FindMessage(LocalizationEnum.ProductCategoryPluralText), _iconProductCategory, _imgProductCategory32, FindMessage(LocalizationEnum.ProductCategoryGlossaryDefinition));
    static internal TypeDisplay ConsumerCategoryTypeDisplay = new TypeDisplay(typeof(StorableObject), FindMessage(LocalizationEnum.ConsumerCategorySingularText), FindMessage(LocalizationEnum.ConsumerCategoryPluralText), _iconConsumerCategory, _imgConsumerCategory32, FindMessage(LocalizationEnum.ConsumerCategoryGlossaryDefinition));
    static internal TypeDisplay ValidityCategoryTypeDisplay = new TypeDisplay(typeof(StorableObject), FindMessage(LocalizationEnum.ValidityCategorySingularText), FindMessage(LocalizationEnum.ValidityCategoryPluralText), _iconValidityCategory, _imgValidityCategory32, FindMessage(LocalizationEnum.ValidityCategoryGlossaryDefinition));

    /// <summary>
    /// This pad display registers the window manager type itself rather than a stored object type.
    /// </summary>
    static internal TypeDisplay PreferencePadTypeDisplay = new TypeDisplay(typeof(PreferenceObjectPadWindowManager), FindMessage(LocalizationEnum.PreferenceSingularText), FindMessage(LocalizationEnum.PreferencePluralText), _iconPreferences, _imgPreferences32, FindMessage(LocalizationEnum.PreferenceGlossaryDefinition));
    /// <summary>
    /// The preference singular text fills both text arguments.
    /// </summary>
    static internal SecondaryWindowManager PreferenceSecondaryWindowManager = new SecondaryWindowManager(_iconPreferences, FindMessage(LocalizationEnum.PreferenceSingularText), FindMessage(LocalizationEnum.PreferenceSingularText), _imgPreferences32, FindMessage(LocalizationEnum.PreferenceGlossaryDefinition));
    /// <summary>
    /// Each preference scope has its own singular text but reuses the general preference plural and
    /// glossary texts.
    /// </summary>
    static internal TypeDisplay PreferenceCashDeskTypeDisplay = new TypeDisplay(typeof(PreferenceCashDesk), FindMessage(LocalizationEnum.PreferenceCashDeskSingularText), FindMessage(LocalizationEnum.PreferencePluralText), _iconPreferences, _imgPreferences32, FindMessage(LocalizationEnum.PreferenceGlossaryDefinition));
    static internal TypeDisplay PreferenceSaleProfileTypeDisplay = new TypeDisplay(typeof(PreferenceSaleProfile), FindMessage(LocalizationEnum.PreferenceSaleProfileSingularText), FindMessage(LocalizationEnum.PreferencePluralText), _iconPreferences, _imgPreferences32, FindMessage(LocalizationEnum.PreferenceGlossaryDefinition));
    static internal TypeDisplay PreferenceUserTypeDisplay = new TypeDisplay(typeof(PreferenceUser), FindMessage(LocalizationEnum.PreferenceUserSingularText), FindMessage(LocalizationEnum.PreferencePluralText), _iconPreferences, _imgPreferences32, FindMessage(LocalizationEnum.PreferenceGlossaryDefinition));

    static internal TypeDisplay PaymentTypeTypeDisplay = new TypeDisplay(typeof(PaymentType), FindMessage(LocalizationEnum.PaymentTypeSingularText), FindMessage(LocalizationEnum.PaymentTypePluralText), _iconPaymentType, _imgPaymentType32, FindMessage(LocalizationEnum.PaymentTypeGlossaryDefinition));
  }
}
