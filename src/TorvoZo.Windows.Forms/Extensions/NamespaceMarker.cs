// Callers name the namespace TorvoZo.Windows.Forms.Extensions in a using directive but call
// nothing of it; the marker lets the namespace exist.
namespace TorvoZo.Windows.Forms.Extensions { internal static class NamespaceMarker { } }
