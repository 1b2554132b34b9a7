/*
 * Supplies the pieces of the additional-data dialog (title, header text, definition image,
 * definition text and the content control), each chosen from the current control context and the
 * operation, payment, customer or attribute-type fields that the rest of the class sets. Title,
 * image and definition text are worked out on the first read for a context and stored in
 * per-context dictionaries, so later reads return the stored value. The header is rebuilt on every
 * read because it shows position counters and looks the product up through
 * ProductOperationServiceManager each time. Reading any of these reflects whatever context and
 * fields are set when the getter runs.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.Services;

using GResources = TorvoZo.Resources;
using GHelpers = TorvoZo.Windows.Forms;


namespace Torvozo.CashDeskApplication
{
  /// <summary>
  /// This class represent the manager of all the dialog boxes which belong to
  /// the adtional data. 
  /// </summary>
  partial class AdditionalDataWindowManager : Torvozo.PresentationLayer.AdditionalDataWindowManager
  {
    #region public methods
    /// <summary>
    /// This method returns the title text for the window or null, if no title text is needed.
    /// </summary>
    /// <returns>the title text for the window or null, if no title text is needed.</returns>
    public override string TitleText
    {
      // Builds the title lazily: the dictionary is created on first use and filled once per
      // context, so the switch runs only when the current context has no entry yet.
      get
      {
        // An entry holding null still counts as present, so contexts that need no title skip the
        // switch on later reads as well.
        if (_titleTexts == null || !_titleTexts.ContainsKey(_currentControlContext))
        {
          if (_titleTexts == null)
          {
            _titleTexts = new Dictionary<CurrentControlContext, string>();
          }

          // The entry is keyed by context alone, so once it is stored, later changes to
          // _productOperation, _paymentOperation or _isDiscountOperation do not change the title
          // returned for that context while the entry remains.
          switch (_currentControlContext)
          {
            case CurrentControlContext.TransactionAttribute:
              _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleAttributeTransaction);
              break;

            case CurrentControlContext.MainManualCancellation:
            case CurrentControlContext.AdditionalManualCancellation:
              _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleManualCancellationAttribute);
              break;

            // A variable numeric value belongs either to a product, where it is a unit price, or
            // to a payment, where it is an amount; the product check comes first.
            case CurrentControlContext.VariableNumeric:
              if (_productOperation != null)
              {
                // A discount operation gets the miles-discount variant of the unit-price title.
                if (!_isDiscountOperation)
                {
                  _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleVariableUnitPrice);
                }
                else
                {
                  _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleVariableUnitPriceMilesDiscount);
                }
              }
              else if (_paymentOperation != null)
              {
                _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleVariableAmount);
              }
              break;

            case CurrentControlContext.MainMedium:
            case CurrentControlContext.AdditionalMedium:
              // Medium titles come from the medium type display rather than the localization
              // table, using its singular text.
              _titleTexts[_currentControlContext] = MediumTypeDisplay.MyInstanceForWriting.SingularText;
              break;

            case CurrentControlContext.PackageProducts:
              _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitlePackageProduct);
              break;

            case CurrentControlContext.AdditionalProducts:
              _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleAdditionalProduct);
              break;

            case CurrentControlContext.SaleAttributes:
              _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleSaleAttribute);
              break;

            case CurrentControlContext.Attributes:
              // The branches are checked in a fixed order and the first non-null source wins:
              // attribute type views, then product operation, payment operation, business
              // customer, product operation array and finally the transaction-attribute flag.
              if (_attributeTypeViews != null)
              {
                _titleTexts[_currentControlContext] = _captionAttributeTypeViews;
              }
              else if (_productOperation != null)
              {
                _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleAttributeProduct);
              }
              else if (_paymentOperation != null)
              {
                _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleAttributePayment);
              }
              else if (_b2bCustomer != null)
              {
                _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleAttributeB2BCustomer);
              }
              else if (_productOperationArray != null)
              {
                _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleAttributeCancellation);
              }
              else if (_transactionAttributesModification)
              {
                _titleTexts[_currentControlContext] = FindMessage(LocalizationEnum.WindowTitleAttributeTransaction);
              }
              break;

            // Contexts without a title store null, which the doc comment describes as no title
            // being needed.
            default:
              _titleTexts[_currentControlContext] = null;
              break;
          }
        }
        // Reads the entry that the switch stored for the current context, or the one stored by an
        // earlier read.
        return _titleTexts[_currentControlContext];
      }
    }

    /// <summary>
    /// This method returns the text for the header area of the window or null, if no header text is needed.
    /// </summary>
    /// <returns>the text for the header area of the window or null, if no header text is needed.</returns>
    public override string ControlHeader
    {
      get
      {
        // Starts from an empty string, so a context with no matching branch returns empty text
        // rather than null.
        string controlHeader = string.Empty;

        switch (_currentControlContext)
        {
          case CurrentControlContext.TransactionAttribute:
            controlHeader = this.FindMessage(LocalizationEnum.HeaderTransactionAttribute);
            // The space is added only when the localized header is non-empty, so an empty message
            // gives just the transaction text with no leading blank.
            controlHeader += controlHeader != string.Empty ? " " : string.Empty;
            controlHeader += _context.Transaction.StringRepresentation;
            break;

          case CurrentControlContext.MainManualCancellation:
          case CurrentControlContext.AdditionalManualCancellation:
            if (_currentAttribute != null && _currentAttribute.ProductOperationView != null)
            {
              // The product is fetched through the service manager by the id on the attribute's
              // product operation, using the current login; when no product is found the header
              // stays empty.
              ProductView product = ProductOperationServiceManager.MyInstance.GetProduct(_context.Login, _currentAttribute.ProductOperationView.ProductId);
              if (product != null)
              {
                controlHeader = product.StringRepresentation;
              }
            }
            break;

          case CurrentControlContext.VariableNumeric:
          case CurrentControlContext.PackageProducts:
          case CurrentControlContext.AdditionalProducts:
            if (_productOperation != null)
            {
              // The quantity is shown as its absolute value, so a negative quantity such as -2
              // appears as 2 in the cross-concatenated text next to the short product text.
              controlHeader = string.Format(
                                            LocalizedText.StringConcatenationCross,
                                            System.Math.Abs(_productOperation.Quantity).ToString(),
                                            _productOperation.PrimaryShortStringRepresentation);
            }
            else if (_paymentOperation != null && _paymentTypeView != null)
            {
              // Payment headers need both the payment operation and its type view; with only one
              // of them the header stays empty.
              controlHeader = _paymentTypeView.StringRepresentation;
            }
            break;

          case CurrentControlContext.MainMedium:
          case CurrentControlContext.AdditionalMedium:
            // Medium headers show the product followed by a position counter, with the product
            // part left empty when the lookup finds nothing, giving text like " : 1/2".
            if (_currentAttribute != null && _currentAttribute.ProductOperationView != null)
            {
              ProductView product = ProductOperationServiceManager.MyInstance.GetProduct(_context.Login, _currentAttribute.ProductOperationView.ProductId);

              if (product != null)
              {
                controlHeader = product.StringRepresentation;
              }

              // The additional-product counter is used when more than one additional product is
              // involved, otherwise the counter of the operation's own quantity is used.
              if (System.Math.Abs(_currentAttribute.AdditionalProductQuantity) > 1)
              {
                // The zero-based index is shown one-based and, here, as an absolute value: with
                // IndexAdditionalProductQuantity 1 and AdditionalProductQuantity -3 the suffix is
                // " : 2/3".
                controlHeader = controlHeader + " : " + (System.Math.Abs(_currentAttribute.IndexAdditionalProductQuantity) + 1) + "/" + System.Math.Abs(_currentAttribute.AdditionalProductQuantity).ToString();
              }
              else
              {
                // With IndexQuantity 0 and Quantity 2 the suffix is " : 1/2"; the index gets 1
                // added and the quantity is shown without its sign.
                controlHeader = controlHeader + " : " + (_currentAttribute.IndexQuantity + 1) + "/" + System.Math.Abs(_currentAttribute.Quantity).ToString();
              }
            }
            break;

          case CurrentControlContext.SaleAttributes:
            if (_productOperation != null)
            {
              // Sale attributes take the product id straight from _productOperation rather than
              // from the current attribute.
              ProductView product = ProductOperationServiceManager.MyInstance.GetProduct(_context.Login, _productOperation.ProductId);

              if (product != null)
              {
                controlHeader = product.StringRepresentation;
              }
            }
            break;

          case CurrentControlContext.Attributes:
            // The attribute-type-view header wins over every other source, matching the order used
            // for the title and definition text.
            if (_attributeTypeViews != null)
            {
              controlHeader = _headerAttributeTypeViews;
            }
            else if (_currentAttribute != null && _currentAttribute.ProductOperationView != null)
            {
              ProductView product = ProductOperationServiceManager.MyInstance.GetProduct(_context.Login, _currentAttribute.ProductOperationView.ProductId);

              if (product != null)
              {
                controlHeader = product.StringRepresentation;
              }

              // Same counter choice as for media, but the additional-product index is added to 1
              // without taking its absolute value first.
              if (System.Math.Abs(_currentAttribute.AdditionalProductQuantity) > 1)
              {
                controlHeader = controlHeader + " : " + (_currentAttribute.IndexAdditionalProductQuantity + 1) + "/" + System.Math.Abs(_currentAttribute.AdditionalProductQuantity).ToString();
              }
              else
              {
                controlHeader = controlHeader + " : " + (_currentAttribute.IndexQuantity + 1) + "/" + System.Math.Abs(_currentAttribute.Quantity).ToString();
              }
            }
            else if (_currentAttribute != null && _currentAttribute.PaymentOperationView != null && _paymentTypeView != null)
            {
              // A payment or business customer holds one attribute set, so the counter is always
              // shown as 1/1.
              controlHeader = _paymentTypeView.StringRepresentation + " : 1/1";
            }
            else if (_currentAttribute != null && _currentAttribute.B2BCustomerView != null)
            {
              controlHeader = _currentAttribute.B2BCustomerView.StringRepresentation + " : 1/1";
            }
            else if (_transactionAttributesModification)
            {
              // Repeats the transaction-attribute header built for the TransactionAttribute
              // context, used when attributes are edited at transaction level.
              controlHeader = this.FindMessage(LocalizationEnum.HeaderTransactionAttribute);
              controlHeader += controlHeader != string.Empty ? " " : string.Empty;
              controlHeader += _context.Transaction.StringRepresentation;
            }
            break;
        }

        return controlHeader;
      }
    }

    /// <summary>
    /// This method returns the control for the additional data dialog.
    /// </summary>
    /// <returns>The control for the additional data dialog.</returns>
    public override Control AdditionalDataControl
    {
      get
      {
        // Returns the control set elsewhere in the class for the current step; no switch or
        // caching happens here.
        return _currentControl;
      }
    }

    /// <summary>
    /// This method returns the image for the definition area or null, if no image text is needed.
    /// </summary>
    /// <returns>The image for the definition area or null, if no image text is needed.</returns>
    public override Image DefinitionImage
    {
      get
      {
        // Uses the same lazy per-context caching as the title, so each image is loaded or combined
        // once per context while its entry stays in the dictionary.
        if (_definitionImages == null || !_definitionImages.ContainsKey(_currentControlContext))
        {
          if (_definitionImages == null)
          {
            _definitionImages = new Dictionary<CurrentControlContext, Image>();
          }

          switch (_currentControlContext)
          {
            case CurrentControlContext.MainManualCancellation:
            case CurrentControlContext.AdditionalManualCancellation:
              // Manual cancellations load their 32x32 icon from the cash desk resource accessor,
              // while most other contexts use ResourceAccessorNew.
              _definitionImages[_currentControlContext] = (Image)GResources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.Add-Delete", 32, 32);
              break;

            // Mirrors the title choice: unit-price or loyalty icon for products depending on the
            // discount flag, payment icon for payments.
            case CurrentControlContext.VariableNumeric:
              if (_productOperation != null)
              {
                if (!_isDiscountOperation)
                {
                  _definitionImages[_currentControlContext] = (Image)GResources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.UnitPrice", 32, 32);
                }
                else
                {
                  _definitionImages[_currentControlContext] = (Image)GResources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.Loyalty", 32, 32);
                }
              }
              else if (_paymentOperation != null)
              {
                _definitionImages[_currentControlContext] = (Image)GResources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Payment", 32, 32);
              }
              break;

            case CurrentControlContext.MainMedium:
            case CurrentControlContext.AdditionalMedium:
              _definitionImages[_currentControlContext] = (Image)GResources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Medium", 32, 32);
              break;

            case CurrentControlContext.PackageProducts:
              // A cancelled package operation gets the package icon combined with the cancel icon,
              // both named from the ResourceAccessorNew assembly; any other case gets the plain
              // package icon.
              if (_productOperation != null && _productOperation.Type == ProductOperationTypeEnum.Cancelled)
              {
                _definitionImages[_currentControlContext] = HelperClass.CombineIconsToBitmap(typeof(GResources.ResourceAccessorNew).Assembly.FullName,
                                                                                                       "TorvoZo.Resources.Objects.Package",
                                                                                                       typeof(GResources.ResourceAccessorNew).Assembly.FullName,
                                                                                                       "TorvoZo.Resources.Actions.Cancel",
                                                                                                       GResources.CombinationRule.DifferentBitmaps);
              }
              else
              {
                _definitionImages[_currentControlContext] = (Image)GResources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Package", 32, 32);
              }
              break;

            case CurrentControlContext.AdditionalProducts:
              // A cancelled additional product shows the product-delete action icon instead of the
              // product icon.
              if (_productOperation != null && _productOperation.Type == ProductOperationTypeEnum.Cancelled)
              {
                _definitionImages[_currentControlContext] = (Image)GResources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Product-Delete", 32, 32);
              }
              else
              {
                _definitionImages[_currentControlContext] = (Image)GResources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Product", 32, 32);
              }
              break;

            case CurrentControlContext.TransactionAttribute:
            case CurrentControlContext.SaleAttributes:
            case CurrentControlContext.Attributes:
              // Only the Attributes context can use the attribute-type-view icon; transaction and
              // sale attributes always get the generic attribute icon.
              if (_currentControlContext == CurrentControlContext.Attributes && _attributeTypeViews != null)
              {
                if (_iconAttributeTypeViews != null)
                {
                  // The icon is converted to a bitmap once and cached; with no icon the entry is
                  // null, so no image is shown.
                  _definitionImages[_currentControlContext] = _iconAttributeTypeViews.ToBitmap();
                }
                else
                {
                  _definitionImages[_currentControlContext] = null;
                }
              }
              else
              {
                _definitionImages[_currentControlContext] = (Image)GResources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Attribute", 32, 32);
              }
              break;

            // Any context not listed stores null, meaning no definition image.
            default:
              _definitionImages[_currentControlContext] = null;
              break;
          }
        }

        return _definitionImages[_currentControlContext];
      }
    }

    /// <summary>
    /// This method returns the text for the definition area of the window or null, if 
    /// no definition text is needed.
    /// </summary>
    /// <returns>The text for the definition area of the window or null, if 
    /// no definition text is needed.</returns>
    public override string DefinitionText
    {
      get
      {
        // Follows the same lazy per-context caching and the same branch order as TitleText,
        // picking the matching definition message for each case.
        if (_definitionTexts == null || !_definitionTexts.ContainsKey(_currentControlContext))
        {
          if (_definitionTexts == null)
          {
            _definitionTexts = new Dictionary<CurrentControlContext, string>();
          }

          switch (_currentControlContext)
          {
            case CurrentControlContext.TransactionAttribute:
              _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextAttributeTransaction);
              break;

            case CurrentControlContext.MainManualCancellation:
            case CurrentControlContext.AdditionalManualCancellation:
              _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextManualCancellationAttribute);
              break;

            // As for the title, a product gives the unit-price or miles-discount text depending on
            // the discount flag, and a payment gives the amount text.
            case CurrentControlContext.VariableNumeric:
              if (_productOperation != null)
              {
                if (!_isDiscountOperation)
                {
                  _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextVariableUnitPrice);
                }
                else
                {
                  _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextVariableUnitPriceMilesDiscount);
                }
              }
              else if (_paymentOperation != null)
              {
                _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextVariableAmount);
              }
              break;

            case CurrentControlContext.MainMedium:
            case CurrentControlContext.AdditionalMedium:
              // Media use the glossary definition of the medium type display instead of a
              // localized message.
              _definitionTexts[_currentControlContext] = MediumTypeDisplay.MyInstanceForWriting.GlossaryDefinition;
              break;

            case CurrentControlContext.PackageProducts:
              _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextPackageProduct);
              break;

            case CurrentControlContext.AdditionalProducts:
              _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextAdditionalProduct);
              break;

            case CurrentControlContext.SaleAttributes:
              _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextSaleAttribute);
              break;

            case CurrentControlContext.Attributes:
              // The first non-null source wins, in the same order as for the title and header, so
              // the three texts describe the same subject.
              if (_attributeTypeViews != null)
              {
                _definitionTexts[_currentControlContext] = _definitionAttributeTypeViews;
              }
              else if (_productOperation != null)
              {
                _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextAttributeProduct);
              }
              else if (_paymentOperation != null)
              {
                _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextAttributePayment);
              }
              else if (_b2bCustomer != null)
              {
                _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextAttributeB2BCustomer);
              }
              else if (_productOperationArray != null)
              {
                _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextAttributeCancellation);
              }
              else if (_transactionAttributesModification)
              {
                _definitionTexts[_currentControlContext] = FindMessage(LocalizationEnum.DefinitionTextAttributeTransaction);
              }
              break;

            default:
              _definitionTexts[_currentControlContext] = null;
              break;
          }
        }

        // Returns the cached text for the current context, which may be null for contexts without
        // a definition.
        return _definitionTexts[_currentControlContext];
      }
    }
    #endregion
  }
}
