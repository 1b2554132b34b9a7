/*
 * Composite control manager holding an optional boolean "unknown" sub-manager and a list of
 * sub-managers. Their ValueChanged events are re-raised as its own once the constructor finishes.
 * Both setters swap event subscriptions and raise a property change only when the reference
 * differs. Validation treats a true unknown value as valid outright; otherwise every sub-manager
 * and then the base check must pass. Disposal clears both properties first, which unhooks every
 * sub-manager, and then marks the object disposed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;


namespace Torvozo.PresentationLayer
{
    public class GenericControlManager:BaseControlManager,IGenericControlManager
    {
        private bool _isInitialized;
        private IBooleanControlManager _unknownValueManager;
        private List<IBaseControlManager> _controlManagers;

        public GenericControlManager()
            : this(null, null, false, false, null, null, null)
        {
        }

        public GenericControlManager(string text, object value, bool allowUpdate, bool useTouchScreenExtension, string sourceId, IBooleanControlManager unknownValueManager, List<IBaseControlManager> controlManagers)
            : base(text, value, allowUpdate, useTouchScreenExtension, sourceId)
        {
            Text = text;
            UnknownValueManager = unknownValueManager;
            ControlManagers = controlManagers;
            // Until this point SubManager_ValueChanged forwards nothing, so sub-manager changes
            // during construction are not re-raised.
            _isInitialized = true;
        }

        #region Public Properties

        public virtual IBooleanControlManager UnknownValueManager
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _unknownValueManager;
            }

            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                if (UnknownValueManager != value)
                {
                    if (UnknownValueManager != null)
                    {
                        UnknownValueManager.ValueChanged -= SubManager_ValueChanged;
                    }
                    _unknownValueManager = value;
                    if (UnknownValueManager != null)
                    {
                        UnknownValueManager.ValueChanged += SubManager_ValueChanged;
                    }
                    OnPropertyChanged(new PropertyChangedEventArgs("UnknownValueManager"));
                }
            }
        }

        public virtual List<IBaseControlManager> ControlManagers
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _controlManagers;
            }

            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                // Compared by reference, so adding to or removing from the same list instance
                // raises nothing and changes no subscriptions.
                if (ControlManagers != value)
                {
                    if (ControlManagers != null && ControlManagers.Count>0)
                    {
                        foreach (var genericControlManager in ControlManagers)
                        {
                            genericControlManager.ValueChanged -= SubManager_ValueChanged;
                        }
                    }
                    _controlManagers = value;
                    if (ControlManagers != null && ControlManagers.Count > 0)
                    {

                        foreach (var genericControlManager in ControlManagers)
                        {
                            genericControlManager.ValueChanged += SubManager_ValueChanged;
                        }
                    }
                    OnPropertyChanged(new PropertyChangedEventArgs("ControlManagers"));
                }
            }
        }

        #endregion
        #region IControlManman

        public override bool ValidateValue()
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);

            // An unknown value of true returns true at once, even if a sub-manager would fail.
            // False, null or a non-bool value falls through: each sub-manager is checked in order,
            // stopping at the first failure, and the base check comes last.
            var unknownManager = UnknownValueManager;
            if (unknownManager != null)
            {
                if (unknownManager.Value is bool)
                {
                    var unknwonvalue = (bool)unknownManager.Value;
                    if (unknwonvalue)
                    {
                        return true;
                    }
                }
            }

            var subManagers = ControlManagers;
            if (subManagers != null && subManagers.Count > 0)
            {
                foreach (var subManager in subManagers)
                {
                    if (!subManager.ValidateValue())
                    {
                        return false;
                    }
                }
            }

            return base.ValidateValue();
        }

        #endregion
        #region Dispose / Destructor

        private bool Disposed { get; set; }

        protected override void Dispose(bool disposing)
        {
            if (!Disposed)
            {
                if (disposing)
                {
                    // Cleared while Disposed is still false, because the setters throw afterwards;
                    // clearing them unhooks every sub-manager handler.
                    UnknownValueManager = null;
                    ControlManagers = null;
                }

                Disposed = true;
            }

            base.Dispose(disposing);
        }
        #endregion

        #region Eventhandling

        private void SubManager_ValueChanged(object sender, ValueChangedEventArgs e)
        {
            if(_isInitialized)
            {
                OnValueChanged(e);
            }
        }

        #endregion
    }
}
