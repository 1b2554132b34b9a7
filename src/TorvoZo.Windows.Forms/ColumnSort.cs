/*
 * Pairs a column name with a ListSortDirection, kept in readonly fields set by the constructor and
 * exposed through getter-only properties.
 */
namespace TorvoZo.Windows.Forms {
  public class ColumnSort {
    private readonly string columnName;
    private readonly System.ComponentModel.ListSortDirection sortDirection;

    public ColumnSort(string pColumnName, System.ComponentModel.ListSortDirection pSortDirection) {
      columnName = pColumnName;
      sortDirection = pSortDirection;
    }

    public string ColumnName {
      get { return columnName; }
    }

    public System.ComponentModel.ListSortDirection SortDirection {
      get { return sortDirection; }
    }

  }
}
