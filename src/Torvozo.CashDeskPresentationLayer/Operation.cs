using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.PresentationLayer;
using TorvoZo.Resources;

namespace Torvozo.CashDeskPresentationLayer
{
  /// <summary>Represents am operation in the Work Area Panel</summary>
  public class Operation : INotifyPropertyChanged
  {
    #region Constructor

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    public Operation()
      : this(Guid.NewGuid().ToString())
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    public Operation(string identifier)
      : this(identifier, OperationTypeEnum.LinkedOperation, PresentationLayerProductTypeEnum.None)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    /// <param name="type">The operation type.</param>
    /// <param name="productType">The product type.</param>
    public Operation(string identifier, OperationTypeEnum type, PresentationLayerProductTypeEnum productType)
      : this(identifier, type, productType, string.Empty)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    /// <param name="type">The operation type.</param>
    /// <param name="productType">The product type.</param>
    /// <param name="transactionIdentifier">The transaction identifier.</param>
    public Operation(string identifier, OperationTypeEnum type, PresentationLayerProductTypeEnum productType, string transactionIdentifier)
      : this(identifier, type, productType, transactionIdentifier, OperationStatusEnum.Indifferent)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    /// <param name="type">The operation type.</param>
    /// <param name="productType">The product type.</param>
    /// <param name="transactionIdentifier">The transaction identifier.</param>
    /// <param name="status">The operation status.</param>
    public Operation(string identifier, OperationTypeEnum type, PresentationLayerProductTypeEnum productType, string transactionIdentifier, OperationStatusEnum status)
      : this(identifier, type, productType, transactionIdentifier, status, null)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    /// <param name="type">The operation type.</param>
    /// <param name="productType">The product type.</param>
    /// <param name="transactionIdentifier">The transaction identifier.</param>
    /// <param name="status">The operation status.</param>
    /// <param name="quantity">The quantity.</param>
    public Operation(string identifier, OperationTypeEnum type, PresentationLayerProductTypeEnum productType, string transactionIdentifier, OperationStatusEnum status, string quantity)
      : this(identifier, type, productType, transactionIdentifier, status, quantity, string.Empty)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    /// <param name="type">The operation type.</param>
    /// <param name="productType">The product type.</param>
    /// <param name="transactionIdentifier">The transaction identifier.</param>
    /// <param name="status">The operation status.</param>
    /// <param name="quantity">The quantity.</param>
    /// <param name="operationData">The operation data.</param>
    public Operation(string identifier, OperationTypeEnum type, PresentationLayerProductTypeEnum productType, string transactionIdentifier, OperationStatusEnum status, string quantity, string operationData)
      : this(identifier, type, productType, transactionIdentifier, status, quantity, operationData, string.Empty)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    /// <param name="type">The operation type.</param>
    /// <param name="productType">The product type.</param>
    /// <param name="transactionIdentifier">The transaction identifier.</param>
    /// <param name="status">The operation status.</param>
    /// <param name="quantity">The quantity.</param>
    /// <param name="operationData">The operation data.</param>
    /// <param name="unitPrice">The unit price.</param>
    public Operation(string identifier, OperationTypeEnum type, PresentationLayerProductTypeEnum productType, string transactionIdentifier, OperationStatusEnum status, string quantity, string operationData, string unitPrice)
      : this(identifier, type, productType, transactionIdentifier, status, quantity, operationData, unitPrice, string.Empty)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    /// <param name="type">The operation type.</param>
    /// <param name="productType">The product type.</param>
    /// <param name="transactionIdentifier">The transaction identifier.</param>
    /// <param name="status">The operation status.</param>
    /// <param name="quantity">The quantity.</param>
    /// <param name="operationData">The operation data.</param>
    /// <param name="unitPrice">The unit price.</param>
    /// <param name="price">The price.</param>
    public Operation(string identifier, OperationTypeEnum type, PresentationLayerProductTypeEnum productType, string transactionIdentifier, OperationStatusEnum status, string quantity, string operationData, string unitPrice, string price)
      : this(identifier, type, productType, transactionIdentifier, status, quantity, operationData, unitPrice, price, false, string.Empty)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    /// <param name="type">The operation type.</param>
    /// <param name="productType">The product type.</param>
    /// <param name="transactionIdentifier">The transaction identifier.</param>
    /// <param name="status">The operation status.</param>
    /// <param name="quantity">The quantity.</param>
    /// <param name="operationData">The operation data.</param>
    /// <param name="unitPrice">The unit price.</param>
    /// <param name="price">The price.</param>
    /// <param name="filtered">The filtered.</param>
    public Operation(string identifier, OperationTypeEnum type, PresentationLayerProductTypeEnum productType, string transactionIdentifier, OperationStatusEnum status, string quantity, string operationData, string unitPrice, string price, bool filtered)
      : this(identifier, type, productType, transactionIdentifier, status, quantity, operationData, unitPrice, price, filtered, string.Empty)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    /// <param name="type">The operation type.</param>
    /// <param name="productType">The product type.</param>
    /// <param name="transactionIdentifier">The transaction identifier.</param>
    /// <param name="status">The operation status.</param>
    /// <param name="quantity">The quantity.</param>
    /// <param name="operationData">The operation data.</param>
    /// <param name="unitPrice">The unit price.</param>
    /// <param name="price">The price.</param>
    /// <param name="tag">The tag.</param>
    public Operation(string identifier, OperationTypeEnum type, PresentationLayerProductTypeEnum productType, string transactionIdentifier, OperationStatusEnum status, string quantity, string operationData, string unitPrice, string price, object tag)
      : this(identifier, type, productType, transactionIdentifier, status, quantity, operationData, unitPrice, price, false, tag)
    {
    }

    /// <summary>
    /// Field initializers run only in the two constructors that do not chain to another overload,
    /// so they run once per instance, before either constructor body. Type starts as
    /// LinkedOperation, so a constructor that passes LinkedOperation raises no Type change.
    /// </summary>
    OperationTypeEnum _type = OperationTypeEnum.LinkedOperation;
    string _transactionIdentifier = string.Empty;
    /// <summary>
    /// All four cells start in the 10-point normal font with the default control fore color. The
    /// string-based constructor only replaces Text, so it keeps this formatting. The
    /// CustomText-based constructor replaces the instances themselves, so their formatting comes
    /// from the caller.
    /// </summary>
    CustomText _quantity = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
    CustomText _operationData = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
    CustomText _unitPrice = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
    CustomText _price = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    /// <param name="type">The operation type.</param>
    /// <param name="productType">The product type.</param>
    /// <param name="transactionIdentifier">The transaction identifier.</param>
    /// <param name="status">The operation status.</param>
    /// <param name="quantity">The quantity.</param>
    /// <param name="operationData">The operation data.</param>
    /// <param name="unitPrice">The unit price.</param>
    /// <param name="price">The price.</param>
    /// <param name="filtered">The filtered.</param>
    /// <param name="tag">The tag.</param>
    public Operation(string identifier, OperationTypeEnum type, PresentationLayerProductTypeEnum productType, string transactionIdentifier, OperationStatusEnum status, string quantity, string operationData, string unitPrice, string price, bool filtered, object tag)
    {
      // Identifier and TransactionIdentifier have no setters, so the constructor is the only place
      // they are set. Type, ProductType and Status go through their setters, but no handler can be
      // attached while the constructor runs, so those events reach nobody.
      _identifier = identifier;
      Type = type;
      ProductType = productType;
      _transactionIdentifier = transactionIdentifier;
      // Status, ProductType, PreferredIssuingMediaType and ForceManualFeed start at their default
      // values. A status or product type equal to that default therefore leaves the field
      // unchanged and raises nothing.
      Status = status;
      // Only the overload that ends at status passes quantity on as null. That null reaches
      // CustomText.Text here, while the other text cells receive string.Empty.
      _quantity.Text = quantity;
      _operationData.Text = operationData;
      _unitPrice.Text = unitPrice;
      _price.Text = price;
      // The field is written directly, so the constructor raises no Filtered change.
      _filtered = filtered;
      // Every shorter overload passes string.Empty as the tag. A row built through them therefore
      // has an empty-string Tag, not null, so a test for a null Tag does not detect "no tag
      // supplied".
      Tag = tag;
    }

    /// <summary>Initializes a new instance of the <see cref="Operation"/> class.</summary>
    /// <param name="identifier">The operation identifier.</param>
    /// <param name="type">The operation type.</param>
    /// <param name="productType">The product type.</param>
    /// <param name="transactionIdentifier">The transaction identifier.</param>
    /// <param name="status">The operation status.</param>
    /// <param name="quantity">The quantity.</param>
    /// <param name="operationData">The operation data.</param>
    /// <param name="unitPrice">The unit price.</param>
    /// <param name="price">The price.</param>
    /// <param name="filtered">The filtered.</param>
    /// <param name="tag">The tag.</param>
    public Operation(string identifier, OperationTypeEnum type, PresentationLayerProductTypeEnum productType, string transactionIdentifier, OperationStatusEnum status, CustomText quantity, CustomText operationData, CustomText unitPrice, CustomText price, bool filtered, object tag)
    {
      _identifier = identifier;
      Type = type;
      ProductType = productType;
      _transactionIdentifier = transactionIdentifier;
      Status = status;
      // The caller's CustomText instances are stored as they are, not copied. The row and the
      // caller share them, so text or formatting changed through the caller's reference shows up
      // in this row. A null argument leaves the matching property null.
      _quantity = quantity;
      _operationData = operationData;
      _unitPrice = unitPrice;
      _price = price;
      _filtered = filtered;
      Tag = tag;
    }
    #endregion // Constructor

    #region Properties

    /// <summary>
    /// The parameterless constructor sets this to a new GUID string. Other overloads take the
    /// identifier as given, without any check for null, empty or duplicate values across rows.
    /// </summary>
    string _identifier;
    /// <summary>Gets the identifier.</summary>
    public string Identifier
    {
      get
      {
        return _identifier;
      }
    }

    /// <summary>Gets the type.</summary>
    public OperationTypeEnum Type
    {
      get
      {
        return _type;
      }
      set
      {
        // Comparing before assigning means a bound grid is notified only on a real change. The
        // string passed to PropertyChangedEventArgs must match the property name exactly, because
        // binding matches on that name.
        if (Type != value)
        {
          _type = value;
          OnPropertyChanged(new PropertyChangedEventArgs("Type"));
        }
      }
    }

    PresentationLayerProductTypeEnum _productType;
    /// <summary>Gets the product type.</summary>
    public PresentationLayerProductTypeEnum ProductType
    {
      get
      {
        return _productType;
      }
      set
      {
        if (ProductType != value)
        {
          _productType = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ProductType"));
        }
      }
    }

    /// <summary>Gets the transaction identifier.</summary>
    public string TransactionIdentifier
    {
      get
      {
        return _transactionIdentifier;
      }
    }

    OperationStatusEnum _status;
    /// <summary>Gets the status.</summary>
    public OperationStatusEnum Status
    {
      get
      {
        return _status;
      }
      set
      {
        if (Status != value)
        {
          _status = value;
          OnPropertyChanged(new PropertyChangedEventArgs("Status"));
        }
      }
    }

    /// <summary>Gets the quantity.</summary>
    public CustomText Quantity
    {
      // This returns the stored CustomText instance. Editing its Text raises no PropertyChanged
      // from this Operation, so a bound grid is not told through this row's event. The same
      // applies to OperationData, UnitPrice and Price.
      get
      {
        return _quantity;
      }
    }

    /// <summary>Gets the operation data.</summary>
    public CustomText OperationData
    {
      get
      {
        return _operationData;
      }
    }

    /// <summary>Gets the unit price.</summary>
    public CustomText UnitPrice
    {
      get
      {
        return _unitPrice;
      }
    }

    /// <summary>Gets the price.</summary>
    public CustomText Price
    {
      get
      {
        return _price;
      }
    }

    /// <summary>
    /// The setter raises "Filtered" so a bound grid can re-evaluate the row's visibility. The
    /// constructor bypasses the setter and raises nothing.
    /// </summary>
    bool _filtered;
    /// <summary>Gets or sets a value indicating whether the <see cref="Operation"/> row will be filtered.</summary>
    public bool Filtered
    {
      get
      {
        return _filtered;
      }
      set
      {
        if (Filtered != value)
        {
          _filtered = value;
          OnPropertyChanged(new PropertyChangedEventArgs("Filtered"));
        }
      }
    }

    /// <summary>
    /// No constructor sets this value. It stays at the enum's zero value until someone assigns it
    /// after construction.
    /// </summary>
    PreferredIssuingMediaTypeEnum _preferredIssuingMediaType;
    /// <summary>Gets or sets the preferred media type to issue.</summary>
    public PreferredIssuingMediaTypeEnum PreferredIssuingMediaType
    {
      get
      {
        return _preferredIssuingMediaType;
      }
      
      set
      {
        if (PreferredIssuingMediaType != value)
        {
          _preferredIssuingMediaType = value;
          OnPropertyChanged(new PropertyChangedEventArgs("PreferredIssuingMediaType"));
        }
      }
    }

    /// <summary>
    /// No constructor sets this value either. It is false until assigned, and only a change through
    /// the setter raises the event.
    /// </summary>
    bool _forceManualFeed;
    /// <summary>Gets or sets a value indicating whether a specific card manufactory board will be feed manually.</summary>
    public bool ForceManualFeed
    {
      get
      {
        return _forceManualFeed;
      }

      set
      {
        if (ForceManualFeed != value)
        {
          _forceManualFeed = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ForceManualFeed"));
        }
      }
    }

    object _tag;
    /// <summary>Gets or sets the tag.</summary>
    public object Tag
    {
      get
      {
        return _tag;
      }
      set
      {
        // Tag is typed object, so != compares references here. For example, setting a new boxed 5
        // over an existing boxed 5 counts as a change and raises "Tag". Two equal strings held in
        // different instances do the same.
        if (Tag != value)
        {
          _tag = value;
          OnPropertyChanged(new PropertyChangedEventArgs("Tag"));
        }
      }
    }
    #endregion // Properties

    #region Events
    /// <summary>Occurs when a property value changes.</summary>
    public event PropertyChangedEventHandler PropertyChanged;
    /// <summary>Raises the <see cref="PropertyChanged"/> event.</summary>
    /// <param name="e">An <see cref="System.ComponentModel.PropertyChangedEventArgs"/> enum value which contains the event args with the information about the updated property.</param>
    protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
    {
      // When no handler is attached the call does nothing, so changing a property before binding
      // has no effect beyond storing the value.
      if (PropertyChanged != null)
      {
        PropertyChanged(this, e);
      }
    }
    #endregion // Events. OnPropertyChanged
  }
}
