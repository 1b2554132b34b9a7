// Callers name the namespace TorvoZo.Windows.Forms.CrystalReportControls in using directives; the
// report controls themselves are in TorvoZo.Windows.Forms. The marker lets the namespace exist.
namespace TorvoZo.Windows.Forms.CrystalReportControls { internal static class NamespaceMarker { } }
