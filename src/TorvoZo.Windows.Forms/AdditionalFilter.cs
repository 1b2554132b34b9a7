/*
 * Holds one extra filter entry as an id, a display name and an untyped filter value, all assigned
 * once by the constructor and only readable afterwards.
 */
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms {
  public class AdditionalFilter {
    #region Fields
    #endregion

    #region Events
    #endregion

    #region Construction
    /// <summary>
    /// No argument is checked, so a null id, name or value is stored as given.
    /// </summary>
    public AdditionalFilter(string id, string name, object filterValue) {
      Id = id;
      Name = name;
      FilterValue = filterValue;
    }
    #endregion

    #region Properties, Indexers
    public string Id {
      get;
      private set;
    }
    public string Name {
      get;
      private set;
    }
    public object FilterValue {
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
  } // AdditionalFilter
} // TorvoZo.Windows.Forms
