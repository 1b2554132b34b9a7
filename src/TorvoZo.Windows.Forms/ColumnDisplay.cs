/*
 * Describes how one column is shown: its source column name, caption, format string and width, and
 * whether it gets focus or allows sorting and filtering. The constructors chain down to the
 * eight-argument one, filling in defaults on the way. The values cannot be changed after
 * construction.
 */
using System;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms {
  public class ColumnDisplay {
    #region Fields
    #endregion

    #region Events
    #endregion

    #region Construction
    /// <summary>
    /// Uses the column name as the caption. Through the chain, the format is empty, the width is
    /// 50, the column is not focused, and sorting and both filter flags are on.
    /// </summary>
    public ColumnDisplay(string columnName)
      : this(columnName, columnName) {
    }
    public ColumnDisplay(string columnName, int width)
      : this(columnName, columnName, string.Empty, width) {
    }
    /// <summary>
    /// The string here is the format, not the caption: ColumnDisplay("Price", "N2", 80) keeps the
    /// caption "Price" and the width 80.
    /// </summary>
    public ColumnDisplay(string columnName, string format, int width)
      : this(columnName, columnName, format, width) {
    }
    /// <summary>
    /// The width defaults to 50 when only a caption is given.
    /// </summary>
    public ColumnDisplay(string columnName, string caption)
      : this(columnName, caption, string.Empty, 50) {
    }
    public ColumnDisplay(string columnName, string caption, string format)
      : this(columnName, caption, format, 50) {
    }
    public ColumnDisplay(string columnName, string caption, string format, int width)
      : this(columnName, caption, format, width, false) {
    }
    public ColumnDisplay(string columnName, string caption, string format, int width, bool focusedOnDisplay)
      : this(columnName, caption, format, width, focusedOnDisplay, true, true, true) {
    }

    public ColumnDisplay(string columnName, string caption, string format, int width, bool focusedOnDisplay, bool allowSort, bool allowFilter, bool allowFilterString) {
      ColumnName = columnName;
      Caption = caption;
      Format = format;
      Width = width;
      FocusedOnDisplay = focusedOnDisplay;
      AllowSort = allowSort;
      AllowFilter = allowFilter;
      AllowFilterString = allowFilterString;
    }
    #endregion

    #region Properties, Indexers
    public string ColumnName {
      get;
      private set;
    }
    public string Caption {
      get;
      private set;
    }
    public string Format {
      get;
      private set;
    }
    public int Width {
      get;
      private set;
    }
    public bool FocusedOnDisplay {
      get;
      private set;
    }

    public bool AllowSort {
      get;
      private set;
    }

    public bool AllowFilter {
      get;
      private set;
    }

    public bool AllowFilterString {
      get;
      private set;
    }

    /// <summary>
    /// Read-only alias that returns FocusedOnDisplay.
    /// </summary>
    [Obsolete("From V02.03.03: Use FocusedOnDisplay property instead!")]
    public bool Focused {
      get {
        return FocusedOnDisplay;
      }
    }

    #endregion

    #region Methods
    #endregion

    #region Eventhandling
    #endregion

    #region Delegates

    #endregion
  } // ColumnDisplay
} // TorvoZo.Windows.Forms
