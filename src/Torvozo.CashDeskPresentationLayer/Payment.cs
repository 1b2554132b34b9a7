using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.PresentationLayer;
using TorvoZo.Resources;

namespace Torvozo.CashDeskPresentationLayer
{
  /// <summary>Represents a payment in the Work Area Panel</summary>
  public class Payment : INotifyPropertyChanged
  {
    #region Constructor
    /// <summary>Initializes a new instance of the <see cref="Payment"/> class.</summary>
    public Payment()
      : this(Guid.NewGuid().ToString())
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Payment"/> class.</summary>
    /// <param name="identifier">The payment identifier.</param>
    public Payment(string identifier)
      : this(identifier, string.Empty)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Payment"/> class.</summary>
    /// <param name="identifier">The payment identifier.</param>
    /// <param name="paymentType">The paymentType.</param>
    public Payment(string identifier, string paymentType)
      : this(identifier, paymentType, string.Empty)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Payment"/> class.</summary>
    /// <param name="identifier">The payment identifier.</param>
    /// <param name="paymentType">The paymentType.</param>
    /// <param name="price">The price.</param>
    public Payment(string identifier, string paymentType, string price)
      : this(identifier, paymentType, price, false, string.Empty)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Payment"/> class.</summary>
    /// <param name="identifier">The payment identifier.</param>
    /// <param name="paymentType">The paymentType.</param>
    /// <param name="price">The price.</param>
    /// <param name="mandatory">The mandatory payment info.</param>
    public Payment(string identifier, string paymentType, string price, bool mandatory)
      : this(identifier, paymentType, price, mandatory, string.Empty)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Payment"/> class.</summary>
    /// <param name="identifier">The payment identifier.</param>
    /// <param name="paymentType">The paymentType.</param>
    /// <param name="price">The price.</param>
    /// <param name="mandatory">The mandatory payment info.</param>
    /// <param name="filtered">if set to <c>true</c> the <see cref="Operation"/> row will be filtered.</param>
    public Payment(string identifier, string paymentType, string price, bool mandatory, bool filtered)
      : this(identifier, paymentType, price, mandatory, filtered, string.Empty)
    {
    }

    /// <summary>Initializes a new instance of the <see cref="Payment"/> class.</summary>
    /// <param name="identifier">The payment identifier.</param>
    /// <param name="paymentType">The paymentType.</param>
    /// <param name="price">The price.</param>
    /// <param name="mandatory">The mandatory payment info.</param>
    /// <param name="tag">The tag.</param>
    public Payment(string identifier, string paymentType, string price, bool mandatory, object tag)
      : this(identifier, paymentType, price, mandatory, false, tag)
    {
    }

    /// <summary>
    /// These initializers run only in the two non-chaining constructors. The string-based
    /// constructor then sets Text on these instances, while the CustomText-based constructor
    /// discards them in favour of the caller's.
    /// </summary>
    CustomText _paymentType = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
    CustomText _price = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);


    /// <summary>Initializes a new instance of the <see cref="Payment"/> class.</summary>
    /// <param name="identifier">The payment identifier.</param>
    /// <param name="paymentType">The paymentType.</param>
    /// <param name="price">The price.</param>
    /// <param name="mandatory">The mandatory payment info.</param>
    /// <param name="filtered">if set to <c>true</c> the <see cref="Operation"/> row will be filtered.</param>
    /// <param name="tag">The tag.</param>
    public Payment(string identifier, string paymentType, string price, bool mandatory, bool filtered, object tag)
    {
      // The three- and four-argument overloads pass string.Empty as their fifth argument. That
      // string can bind only to the object tag parameter, not to the bool filtered one. Rows built
      // that way are unfiltered and carry an empty-string Tag, not null.
      _identifier = identifier;
      _paymentType.Text = paymentType;
      _price.Text = price;
      _mandatory = mandatory;
      _filtered = filtered;
      Tag = tag;
    }

    /// <summary>Initializes a new instance of the <see cref="Payment"/> class.</summary>
    /// <param name="identifier">The payment identifier.</param>
    /// <param name="paymentType">The paymentType.</param>
    /// <param name="price">The price.</param>
    /// <param name="mandatory">The mandatory payment info.</param>
    /// <param name="filtered">if set to <c>true</c> the <see cref="Operation"/> row will be filtered.</param>
    /// <param name="tag">The tag.</param>
    public Payment(string identifier, CustomText paymentType, CustomText price, bool mandatory, bool filtered, object tag)
    {
      _identifier = identifier;
      // The caller's CustomText instances are shared, not copied. Changes made through the
      // caller's references appear in this row, and a null argument leaves PaymentType or Price
      // null.
      _paymentType = paymentType;
      _price = price;
      _mandatory = mandatory;
      _filtered = filtered;
      Tag = tag;
    }
    #endregion // Constructor

    #region Properties

    string _identifier;
    /// <summary>Gets the identifier.</summary>
    public string Identifier
    {
      get
      {
        return _identifier;
      }
    }

    /// <summary>Gets the payment type.</summary>
    public CustomText PaymentType
    {
      get
      {
        return _paymentType;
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
    /// Mandatory has no setter and raises no event. It can only be fixed at construction.
    /// </summary>
    bool _mandatory;
    /// <summary>Gets a value indicating whether the payment is mandatory.</summary>
    public bool Mandatory
    {
      get
      {
        return _mandatory;
      }
    }

    /// <summary>
    /// Filtered is the only value here, besides Tag, that a bound grid is told about after
    /// construction. The constructor writes the field directly and raises nothing.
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
        // Tag is typed object, so != compares references. A different instance holding an equal
        // value, such as another boxed 5 or another equal string, still raises "Tag".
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
      // With no handler attached, the change is stored silently and nothing else happens.
      if (PropertyChanged != null)
      {
        PropertyChanged(this, e);
      }
    }
    #endregion // Events. OnPropertyChanged
  }
}
