// Callers name these namespaces in using directives but call nothing of them; the markers let
// the namespaces exist.
namespace Torvozo.ConfiguratorPresentationLayer.PreferenceManagement { internal static class NamespaceMarker { } }
namespace Torvozo.ConfiguratorPresentationLayer.SharedPropertyPads { internal static class NamespaceMarker { } }
namespace Torvozo.ConfiguratorPresentationLayer.CashDeskManagement { internal static class NamespaceMarker { } }
