// Callers name the namespace Torvozo.Internationalized in a using directive but call nothing of
// it; the marker lets the namespace exist.
namespace Torvozo.Internationalized { internal static class NamespaceMarker { } }
