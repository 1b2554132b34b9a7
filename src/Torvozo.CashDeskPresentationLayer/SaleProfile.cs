/*
 * Holds a sale profile's identifier and display name, and notifies listeners when the name
 * changes. The constructors chain: with no arguments the name is empty, and with only a name a new
 * GUID string becomes the identifier. The identifier cannot change afterwards.
 */
using System;
using System.ComponentModel;

namespace Torvozo.CashDeskPresentationLayer
{
    public class SaleProfile : INotifyPropertyChanged
    {
        public SaleProfile()
            : this(String.Empty)
        {
        }
        public SaleProfile(string name)
            : this(Guid.NewGuid().ToString(), name)
        {
        }

        #region Attributes

        private string _identifier;
        private string _name = String.Empty;

        #endregion

        #region Constructors

        public SaleProfile(string identifier, string name)
        {
            _identifier = identifier;
            // The name is assigned through the property, so a name other than the empty default
            // raises PropertyChanged. No handler can be attached yet during construction.
            Name = name;
        }

        #endregion

        #region Properties

        public string Identifier
        {
            get
            {
                return _identifier;
            }
        }
        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                if (Name != value)
                {
                    _name = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Name"));
                }
            }
        }
        #endregion

        #region INotifyPropertyChanged Members

        public event PropertyChangedEventHandler PropertyChanged;
        protected virtual void OnPropertyChanged(System.ComponentModel.PropertyChangedEventArgs e)
        {
            // The null test skips raising the event when nobody has subscribed.
            if (PropertyChanged != null)
                PropertyChanged(this, e);
        }
        #endregion
    }
}
