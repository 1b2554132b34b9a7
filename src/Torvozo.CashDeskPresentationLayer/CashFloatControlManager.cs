/*
 * Merges the ValueChanged events of a list of money-capture control managers into one
 * OneValueChanged event. Assigning ControlManagers detaches the handler from every item of the old
 * list, attaches it to every item of the new one, then raises PropertyChanged. A change on any
 * item is passed on with its original event arguments, but with this manager as sender, and only
 * once the constructor has assigned the initial list. Dispose clears the list, which detaches the
 * handlers, before setting the disposed flag. After that, every guarded member throws
 * ObjectDisposedException.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Torvozo.PresentationLayer;
using System.Reflection;

namespace Torvozo.CashDeskPresentationLayer
{
    public class CashFloatControlManager : ICashFloatControlManager
    {
        /// <summary>
        /// Stays false until the constructor has assigned the initial list. While it is false,
        /// ControlManager_ValueChanged forwards nothing.
        /// </summary>
        bool _isInitialized;
        List<IMoneyCaptureControlManager> _controlManagers;

        /// <summary>
        /// Starts with no child managers, so the list stays null and nothing is subscribed.
        /// </summary>
        public CashFloatControlManager() : this(null)
        {
            // empty
        }

        /// <summary>
        /// Passing null raises no PropertyChanged, because the setter sees null equal to the
        /// current null field and does nothing.
        /// </summary>
        public CashFloatControlManager(List<IMoneyCaptureControlManager> controlManagers)
        {
            ControlManagers = controlManagers;
            _isInitialized = true;
        }

        public virtual List<IMoneyCaptureControlManager> ControlManagers
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _controlManagers;
            }
            protected set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                // Reference comparison. Assigning the same list instance again does nothing, so
                // items added to that list later get a handler only when a different list is
                // assigned.
                if (ControlManagers != value)
                {
                    // remove old eventhandler registrations
                    if (ControlManagers != null)
                    {
                        // Detaching before the field is replaced stops a discarded list from still
                        // raising OneValueChanged.
                        foreach (var controlManager in ControlManagers)
                        {
                            controlManager.ValueChanged -= ControlManager_ValueChanged;
                        }
                    }

                    _controlManagers = value;

                    // register new eventhandlers
                    if (ControlManagers != null)
                    {
                        foreach (var controlManager in ControlManagers)
                        {
                            controlManager.ValueChanged += ControlManager_ValueChanged;
                        }
                    }

                    // The property name is a literal string, so renaming the property needs this
                    // string changed too.
                    OnPropertyChanged(new PropertyChangedEventArgs("ControlManagers"));
                }
            }
        }

        public event ValueChangedEventHandler OneValueChanged;
        /// <summary>
        /// Raises synchronously and only when someone has subscribed. Raising after disposal
        /// throws.
        /// </summary>
        protected virtual void OnOneValueChanged(ValueChangedEventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);

            if (OneValueChanged != null)
            {
                OneValueChanged(this, e);
            }
        }
        #region INotifyPropertyChanged Members

        public virtual event PropertyChangedEventHandler PropertyChanged;
        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);

            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }
        }

        /// <summary>
        /// Takes the property name by dropping the first four characters of an accessor name, e.g.
        /// "set_ControlManagers" becomes "ControlManagers". A null method is ignored.
        /// </summary>
        protected virtual void OnPropertyChanged(MethodBase propertyMethodBase)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);

            if (propertyMethodBase == null) return;
            var propertyName = propertyMethodBase.Name.Substring(4);
            OnPropertyChanged(new PropertyChangedEventArgs(propertyName));
        }

        #endregion
        #region IDisposable Members

        /// <summary>
        /// Private flag. Once it is true, every member that checks it throws.
        /// </summary>
        bool Disposed { get; set;}

        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// ControlManagers must be cleared before Disposed is set, because the setter and
        /// OnPropertyChanged throw once the flag is true. With disposing false, handlers stay
        /// attached but the object is still marked disposed.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!Disposed)
            {
                if (disposing)
                {
                    ControlManagers = null;
                }

                Disposed = true;
            }
        }

        #endregion

        /// <summary>
        /// Attached to each child manager. It hands the child's event arguments on unchanged
        /// through OnOneValueChanged.
        /// </summary>
        private void ControlManager_ValueChanged(object sender, ValueChangedEventArgs e)
        {
            if (_isInitialized)
            {
                OnOneValueChanged(e);
            }
        }
    }
}
