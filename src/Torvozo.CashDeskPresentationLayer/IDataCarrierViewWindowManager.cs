using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the data carrier view window manager</summary>
    public interface IDataCarrierViewWindowManager : ISecondaryWindowManager
    {
        /// <summary>gets root node</summary>
        TreeNode RootNode { get; }

        /// <summary>gets or sets a selected node</summary>
        TreeNode SelectedNode { get; set; }
        
        /// <summary>gets node image list</summary>
        ImageList NodeImageList { get; }

        /// <summary>gets available Reports</summary>
        OneToOneRelationStruct[] Reports { get; }

        /// <summary>gets the report document</summary>
        /// <param name="report">a report</param>
        /// <return>a report document</return>
        ReportDocument GetReportDocument(OneToOneRelationStruct report);

        /// <summary>gets the linked report document</summary>
        /// <param name="e">an hyperlink click event arguments</param>
        /// <return>a report document</return>
        ReportDocument GetLinkedReportDocument(HyperLinkClickEventArgs e);

        /// <summary>loads a data carrier information from the last used medium</summary>
        /// <param name="availableMediaWindowManager">an available medium window manager</param>
        /// <param name="medium">a data carrier loading medium</param>
        /// <return>true if data carrier information has been loaded</return>
        bool LoadDataCarrierInformation(IWindowManager availableMediaWindowManager, DataCarrierLoadingMediumEnum medium);

        /// <summary>gets a data carrier view window action pad</summary>
        /// <return>a data carrier view window action pad</return>
        ActionPad DataCarrierViewPad { get; }
    }
}
