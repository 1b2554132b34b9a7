/*
 * Holds one additional-product row for display: two identifiers, a modify flag, a checked state,
 * an opaque tag and seven text pieces (two quantities with their separators, the product data, a
 * unit price and a price). Each text piece is a CustomText that starts with the font
 * PresentationLayerHelper.cFont_Family10Normal, empty text and the default control fore color,
 * unless the caller passes its own instances. Checked and Tag raise PropertyChanged when their
 * value changes, so a bound list or view can refresh. The identifiers and the modify flag are
 * fixed once the object is constructed.
 */
using System.ComponentModel;


using System.Windows.Forms;


using TorvoZo.Resources.CashDeskServices;

using TorvoZo.Windows.Forms;

using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    public class AdditionalProduct : INotifyPropertyChanged
    {
        #region Properties
        private string _identifier;
        private string _mainIdentifier;
        private bool _allowModify;

        /// <summary>
        /// Starts false and is changed only through Checked, so that every change raises a
        /// notification.
        /// </summary>
        private bool _checked;
        private object _tag;

        /// <summary>
        /// Each text piece is its own CustomText instance, so the string constructor can write Text
        /// into it directly. The CustomText constructor replaces these instances outright.
        /// </summary>
        private CustomText _firstQuantity = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
        private CustomText _firstSeparator = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
        private CustomText _secondQuantity = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
        private CustomText _secondSeparator = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
        private CustomText _additionalProductData = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
        private CustomText _unitPrice = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
        private CustomText _price = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
        #endregion

        #region Construction

        /// <summary>
        /// Writes into the Text of the default pieces and keeps their shared font and color.
        /// Checked and Tag go through their setters, so an isChecked of false or a null tag equals
        /// the default and raises no event.
        /// </summary>
        public AdditionalProduct(string mainIdentifier, string identifier, bool allowModify, bool isChecked,
                                 string firstQuantity, string firstSeparator,
                                 string secondQuantity, string secondSeparator,
                                 string additionalProductData, string unitPrice, string price, object tag)
        {
            _mainIdentifier = mainIdentifier;
            _identifier = identifier;
            _allowModify = allowModify;
            Checked = isChecked;
            FirstQuantity.Text = firstQuantity;
            FirstSeparator.Text = firstSeparator;
            SecondQuantity.Text = secondQuantity;
            SecondSeparator.Text = secondSeparator;
            AdditionalProductData.Text = additionalProductData;
            UnitPrice.Text = unitPrice;
            Price.Text = price;
            Tag = tag;
        }

        /// <summary>
        /// Keeps the caller's CustomText references as they are, so Text edits made through either
        /// side show up in both. A null argument leaves the matching property returning null.
        /// </summary>
        public AdditionalProduct(string mainIdentifier, string identifier, bool allowModify, bool isChecked,
                                 CustomText firstQuantity, CustomText firstSeparator,
                                 CustomText secondQuantity, CustomText secondSeparator,
                                 CustomText additionalProductData, CustomText unitPrice, CustomText price, object tag)
        {
            _mainIdentifier = mainIdentifier;
            _identifier = identifier;
            _allowModify = allowModify;
            Checked = isChecked;
            _firstQuantity = firstQuantity;
            _firstSeparator = firstSeparator;
            _secondQuantity = secondQuantity;
            _secondSeparator = secondSeparator;
            _additionalProductData = additionalProductData;
            _unitPrice = unitPrice;
            _price = price;
            Tag = tag;
        }
        #endregion

        #region Public Properties

        public string Identifier
        {
            get { return _identifier; }
        }

        public string MainIdentifier
        {
            get { return _mainIdentifier; }
        }

        public bool AllowModify
        {
            get { return _allowModify; }
        }

        /// <summary>
        /// Raises PropertyChanged named Checked only when the value really differs, so setting true
        /// twice notifies once.
        /// </summary>
        public bool Checked
        {
            get { return _checked; }
            set
            {
                if (Checked != value)
                {
                    _checked = value;

                    OnPropertyChanged(new PropertyChangedEventArgs("Checked"));
                }
            }
        }

        /// <summary>
        /// The text pieces are get-only references, and changing their Text raises no
        /// PropertyChanged on this object.
        /// </summary>
        public CustomText FirstQuantity
        {
            get { return _firstQuantity; }
        }

        public CustomText FirstSeparator
        {
            get { return _firstSeparator; }
        }

        public CustomText SecondQuantity
        {
            get { return _secondQuantity; }
        }

        public CustomText SecondSeparator
        {
            get { return _secondSeparator; }
        }

        public CustomText AdditionalProductData
        {
            get { return _additionalProductData; }
        }

        public CustomText UnitPrice
        {
            get { return _unitPrice; }
        }

        public CustomText Price
        {
            get { return _price; }
        }

        /// <summary>
        /// Both sides are typed object, so the comparison is by reference. A boxed value equal to
        /// the current one still counts as a change and raises the event.
        /// </summary>
        public object Tag
        {
            get { return _tag; }
            set
            {
                if (Tag != value)
                {
                    _tag = value;

                    OnPropertyChanged(new PropertyChangedEventArgs("Tag"));
                }
            }
        }
        #endregion
        #region Public Events

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Copies the delegate to a local before the null check, so a handler removed on another
        /// thread between the check and the call cannot cause a null dereference.
        /// </summary>
        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler(this, e);
            }
        }
        #endregion
    }
}
