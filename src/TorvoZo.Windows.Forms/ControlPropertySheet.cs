/*
 * Adds no behavior of its own, and each constructor passes its argument unchanged to the matching
 * PropertySheetControl constructor.
 */
using System;

namespace TorvoZo.Windows.Forms {
  [Obsolete("From V02.02.00: Use PropertySheetControl instead")]
  public class ControlPropertySheet : PropertySheetControl {
    /// <summary>
    /// The base parameterless constructor runs implicitly here.
    /// </summary>
    public ControlPropertySheet() {
    }

    public ControlPropertySheet(IVisualObject pVisualObject)
      : base(pVisualObject) {
    }

    public ControlPropertySheet(TypeDisplay pTypeDisplay)
      : base(pTypeDisplay) {
    }

  }
}
