/*
 * Pairs a column name with an untyped filter object; both are set once by the constructor and are
 * only readable afterwards.
 */
namespace TorvoZo.Windows.Forms {
  public class ColumnFilter {
    #region Fields
    #endregion

    #region Events
    #endregion

    #region Construction
    /// <summary>
    /// Arguments are stored as given, without null checks.
    /// </summary>
    public ColumnFilter(string columnName, object filterObject) {
      ColumnName = columnName;
      FilterObject = filterObject;
    }
    #endregion

    #region Properties, Indexers
    public string ColumnName {
      get;
      private set;
    }
    public object FilterObject {
      get;
      private set;
    }
    #endregion

    #region Methods
    #endregion

    #region Eventhandling
    #endregion

    #region Delegates
    #endregion
  } // ColumnFilter
} // TorvoZo.Windows.Forms
