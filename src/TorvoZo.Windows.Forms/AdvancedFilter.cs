/*
 * Provides a default IAdvancedFilter whose where clause is always empty.
 */
namespace TorvoZo.Windows.Forms {
  public class AdvancedFilter : IAdvancedFilter {
    #region Fields
    #endregion

    #region Events
    #endregion

    public AdvancedFilter() { 
    }

    #region Properties, Indexers
    #endregion

    #region Methods

    #region IAdvancedFilter Members

    /// <summary>
    /// Ignores objectTableName and returns string.Empty; a derived class can override this virtual
    /// method to supply a clause.
    /// </summary>
    public virtual string GetWhereClause(string objectTableName) {
      return string.Empty;
    }

    #endregion

    #endregion

    #region Eventhandling
    #endregion

    #region Delegates
    #endregion
  } // class
}
