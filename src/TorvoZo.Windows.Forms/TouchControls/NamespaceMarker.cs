// 'using TorvoZo.Windows.Forms.TouchControls' appears in the cash desk (050, 049) without any of its types being used.
namespace TorvoZo.Windows.Forms.TouchControls { internal static class NamespaceMarker { } }
