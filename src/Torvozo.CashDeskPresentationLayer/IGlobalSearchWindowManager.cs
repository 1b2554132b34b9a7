using System.Data;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the global search window manager</summary>
    public interface IGlobalSearchWindowManager : ISecondaryWindowManager
    {
        /// <summary>gets or sets a filter list</summary>
        OneToOneRelationStruct[] FilterList { get; set; }

        /// <summary>gets or sets a search result data table</summary>
        DataTable SearchResultDataTable { get; set; }

        /// <summary>do the search with the search Text in an second thread</summary>
        /// <param name="searchText">a search text</param> 
        void DoSearchAsynchronously(string searchText);

        /// <summary>gets the filter string for a filter (selected row) </summary>
        /// <param name="filter">a specific filter for which we want to get the filter string</param>
        /// <return>a filter string</return> 
        string GetFilterStringFor(OneToOneRelationStruct filter);

        /// <summary>displays the result for an operation</summary>
        /// <param name="dataRow">an data row with the informations for the selected operation</param>
        void DisplayResultFor(DataRow dataRow);
    }
}
