// Callers name the namespace TorvoZo.Windows.Forms.GridControls in using directives; the grid
// itself (Grid) is in TorvoZo.Windows.Forms. The marker lets the namespace exist.
namespace TorvoZo.Windows.Forms.GridControls { internal static class NamespaceMarker { } }
