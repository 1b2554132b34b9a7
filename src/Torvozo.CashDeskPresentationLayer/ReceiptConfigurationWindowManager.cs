/*
 * View model for a receipt configuration window. It holds the automatic and on-demand
 * configuration arrays, a comment, one configuration model, and the choice lists for printers,
 * templates, contexts and the comment and addressee capture modes. Every property setter throws
 * once the manager is disposed, compares the new value with the current one, and raises
 * PropertyChanged with the property's name only when it differs. IsReceiptConfigurationValid here
 * always reports a valid configuration and is virtual for derived managers.
 * ReceiptItemConfiguration is the plain settings object these arrays and the model hold, with a
 * copy constructor.
 */
using System;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    public class ReceiptConfigurationWindowManager : SecondaryWindowManager, IReceiptConfigurationWindowManager
    {
        #region BusinessLogic members

        // configurations
        ReceiptItemConfiguration[] _automaticConfigurations;
        /// <summary>
        /// Null until assigned, like the automatic configurations. The manager does not create
        /// either array itself.
        /// </summary>
        ReceiptItemConfiguration[] _onDemandConfigurations;

        // comment
        string _comment = String.Empty;

        #endregion

        #region Control members

        /// <summary>
        /// Single configuration exposed as ConfigurationModel, separate from both arrays.
        /// </summary>
        ReceiptItemConfiguration _configurationModel;
        /// <summary>
        /// Choice lists for the window, each a OneToOneRelationStruct array that stays null until a
        /// caller assigns it.
        /// </summary>
        OneToOneRelationStruct[] _availablePrinters;
        OneToOneRelationStruct[] _availableTemplates;
        OneToOneRelationStruct[] _availableContexts;
        OneToOneRelationStruct[] _availableCommentCaptureModes;
        OneToOneRelationStruct[] _availableAddresseeCaptureModes;

        #endregion

        /// <summary>
        /// Uses the big secondary window size. Every other property starts unset except Comment.
        /// </summary>
        public ReceiptConfigurationWindowManager()
        {
            // size
            Size = PresentationLayerHelper.cSecondaryWindowBigSize;
        }

        #region IReceiptConfigurationWindowManager Members

        #region BusinessLogic members

        public ReceiptItemConfiguration[] AutomaticConfigurations
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _automaticConfigurations;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                // Arrays are compared by reference. Changing an element inside the current array
                // raises nothing, so a new array must be assigned for listeners to be told.
                if (value != _automaticConfigurations)
                {
                    _automaticConfigurations = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AutomaticConfigurations"));
                }
            }
        }

        public ReceiptItemConfiguration[] OnDemandConfigurations
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _onDemandConfigurations;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                // Reference comparison here too, so only assigning a different array raises
                // PropertyChanged.
                if (value != _onDemandConfigurations)
                {
                    _onDemandConfigurations = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("OnDemandConfigurations"));
                }
            }
        }

        /// <summary>
        /// Starts as String.Empty rather than null, so readers get an empty string until a comment
        /// is set.
        /// </summary>
        public virtual string Comment
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _comment;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                // String comparison is by value, so setting an equal string raises nothing.
                if (Comment != value)
                {
                    _comment = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("Comment"));
                }
            }
        }

        #endregion

        #region Control members

        public virtual ReceiptItemConfiguration ConfigurationModel
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _configurationModel;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                // ReceiptItemConfiguration defines no equality operator, so this compares
                // references. Editing the current model's properties in place raises nothing.
                if (ConfigurationModel != value)
                {
                    _configurationModel = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ConfigurationModel"));
                }
            }
        }

        public virtual OneToOneRelationStruct[] AvailablePrinters
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _availablePrinters;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                // Reference comparison on the array. The same pattern holds for each of the
                // following choice lists.
                if (AvailablePrinters != value)
                {
                    _availablePrinters = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AvailablePrinters"));
                }
            }
        }

        public virtual OneToOneRelationStruct[] AvailableTemplates
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _availableTemplates;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                if (AvailableTemplates != value)
                {
                    _availableTemplates = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AvailableTemplates"));
                }
            }
        }

        public virtual OneToOneRelationStruct[] AvailableContexts
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _availableContexts;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                if (AvailableContexts != value)
                {
                    _availableContexts = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AvailableContexts"));
                }
            }
        }

        public virtual OneToOneRelationStruct[] AvailableCommentCaptureModes
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _availableCommentCaptureModes;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                if (AvailableCommentCaptureModes != value)
                {
                    _availableCommentCaptureModes = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AvailableCommentCaptureModes"));
                }
            }
        }

        public virtual OneToOneRelationStruct[] AvailableAddresseeCaptureModes
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _availableAddresseeCaptureModes;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                if (AvailableAddresseeCaptureModes != value)
                {
                    _availableAddresseeCaptureModes = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AvailableAddresseeCaptureModes"));
                }
            }
        }

        #endregion

        /// <summary>
        /// Always returns ReceiptConfigurationIsValid here. A derived manager can override it with
        /// real checks.
        /// </summary>
        public virtual ReceiptConfigurationValidityEnum IsReceiptConfigurationValid()
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);

            return ReceiptConfigurationValidityEnum.ReceiptConfigurationIsValid;
        }
            

        #endregion
    }

    /// <summary>
    /// Settings for one receipt item: template, printer, addressee and comment capture modes,
    /// context, number of copies and preview flag.
    /// </summary>
    public class ReceiptItemConfiguration
    {
        /// <summary>
        /// A new configuration prints one copy by default. Every other property keeps its default
        /// value.
        /// </summary>
        public ReceiptItemConfiguration()
        {
            NumberOfCopies = 1;
        }

        /// <summary>
        /// Does not chain to the parameterless constructor, so a null model gives NumberOfCopies 0
        /// instead of 1. Each relation is rebuilt from the model's RelatedObject and DisplayedName
        /// rather than reused.
        /// </summary>
        public ReceiptItemConfiguration(ReceiptItemConfiguration model)
        {
            if (model != null)
            {
                Template = new OneToOneRelationStruct(model.Template.RelatedObject,
                                                      model.Template.DisplayedName);
                Printer = new OneToOneRelationStruct(model.Printer.RelatedObject,
                                                     model.Printer.DisplayedName);
                AddresseeCaptureMode = new OneToOneRelationStruct(model.AddresseeCaptureMode.RelatedObject,
                                                                  model.AddresseeCaptureMode.DisplayedName);
                CommentCaptureMode = new OneToOneRelationStruct(model.CommentCaptureMode.RelatedObject,
                                                                model.CommentCaptureMode.DisplayedName);
                Context = new OneToOneRelationStruct(model.Context.RelatedObject,
                                                     model.Context.DisplayedName);
                NumberOfCopies = model.NumberOfCopies;
                ShowPreview = model.ShowPreview;
            }
        }

        public OneToOneRelationStruct Template { get; set; }
        public OneToOneRelationStruct Printer { get; set; }
        public OneToOneRelationStruct AddresseeCaptureMode { get; set; }
        public OneToOneRelationStruct CommentCaptureMode { get; set; }
        public OneToOneRelationStruct Context { get; set; }
        /// <summary>
        /// The setter checks no range, so zero or negative values are stored as given.
        /// </summary>
        public int NumberOfCopies { get; set; }
        public bool ShowPreview { get; set; }
    }
}
