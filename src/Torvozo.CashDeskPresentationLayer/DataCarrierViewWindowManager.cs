/*
 * Describes a window manager for viewing a data carrier as a tree of nodes with report documents,
 * plus the event data passed when such a view is requested. The event args bundle the view
 * manager, the manager of the window listing available media, and the loading medium, all fixed at
 * construction. The manager itself keeps only the selected node. Its other members are virtual and
 * here return null or false, so a derived class can supply the tree, images, reports and loading.
 * Every member throws ObjectDisposedException, named after the runtime type, once the base reports
 * Disposed.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using TorvoZo.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace Torvozo.CashDeskPresentationLayer
{
    public class DataCarrierViewWindowEventArgs : EventArgs
    {
        /// <summary>
        /// Stores the three arguments unchanged and checks none of them for null, so handlers must
        /// expect whatever the caller passed.
        /// </summary>
        public DataCarrierViewWindowEventArgs(IDataCarrierViewWindowManager dataCarrierViewWindowManager, IWindowManager availableMediaWindowManager, DataCarrierLoadingMediumEnum dataCarrierLoadingMedium)
        {
            this.DataCarrierViewWindowManager = dataCarrierViewWindowManager;
            DataCarrierLoadingMedium = dataCarrierLoadingMedium;
            AvailableMediaWindowManager = availableMediaWindowManager;
        }

        #region Properties

        /// <summary>
        /// Private setters make these values read-only for event handlers once the constructor has
        /// run.
        /// </summary>
        public IDataCarrierViewWindowManager DataCarrierViewWindowManager { get; private set; }
        public IWindowManager AvailableMediaWindowManager { get; private set; }
        public DataCarrierLoadingMediumEnum DataCarrierLoadingMedium { get; private set; }

        #endregion
    }

    public class DataCarrierViewWindowManager : SecondaryWindowManager, IDataCarrierViewWindowManager
    {
        #region Attributes

        private TreeNode _selectedNode;

        #endregion

        #region Constructors

        public DataCarrierViewWindowManager()
            : base()
        {
            // Chooses the vle1Button3Boxes validation layout for every instance, right after the
            // base constructor has run.
            base.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.vle1Button3Boxes;
        }

        #endregion

        #region Properties

        public virtual TreeNode RootNode
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return null;
            }
        }
        public virtual TreeNode SelectedNode
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _selectedNode;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // TreeNode is compared by reference, so reassigning the same node raises nothing.
                // A different node object with the same text still raises PropertyChanged for
                // SelectedNode.
                if (SelectedNode != value)
                {
                    _selectedNode = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("SelectedNode"));
                }
            }
        }
        public virtual ImageList NodeImageList
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return null;
            }
        }
        public virtual OneToOneRelationStruct[] Reports
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return null;
            }
        }
        public virtual ActionPad DataCarrierViewPad
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return null;
            }
        }
        #endregion

        #region Public Methodes

        /// <summary>
        /// Returns false here without loading anything. A derived class can override it to fill the
        /// tree from the given medium and report success.
        /// </summary>
        public virtual bool LoadDataCarrierInformation(IWindowManager availableMediaWindowManager, DataCarrierLoadingMediumEnum medium)
        {
            if (this.Disposed)
                throw new ObjectDisposedException(this.GetType().Name);
            return false;
        }
        public virtual ReportDocument GetReportDocument(OneToOneRelationStruct report)
        {
            if (this.Disposed)
                throw new ObjectDisposedException(this.GetType().Name);
            return null;
        }
        public virtual ReportDocument GetLinkedReportDocument(HyperLinkClickEventArgs e)
        {
            if (this.Disposed)
                throw new ObjectDisposedException(this.GetType().Name);
            return null;
        }

        #endregion
    }
}
