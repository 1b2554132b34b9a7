// Namespaces that callers name in a using directive but from which they use no type; the
// marker makes the namespace exist.
namespace Torvozo.Application.Configurator { internal static class NamespaceMarker { } }
