// The files name these namespaces in using directives but call nothing of them; the markers let
// the namespaces exist.
namespace Torvozo.Resources.Order { internal static class NamespaceMarker { } }
namespace Torvozo.Resources.Family { internal static class NamespaceMarker { } }
namespace Torvozo.Resources.Contract { internal static class NamespaceMarker { } }
namespace Torvozo.Resources.Address { internal static class NamespaceMarker { } }
namespace Torvozo.Resources.GroupMembership { internal static class NamespaceMarker { } }
namespace Torvozo.Resources.ProductOrderGroup { internal static class NamespaceMarker { } }
namespace TorvoZo.Resources.CRMServices { internal static class NamespaceMarker { } }
namespace TorvoZo.ResourcesServices { internal static class NamespaceMarker { } }
namespace TorvoZo.Internationalization { internal static class NamespaceMarker { } }
namespace TorvoZo.Helpers { internal static class NamespaceMarker { } }
namespace TorvoZo.Application { internal static class NamespaceMarker { } }
namespace TorvoZo.Windows.CrystalReports { internal static class NamespaceMarker { } }
namespace TorvoZo.Windows.Forms.TouchControls.ViewControl { internal static class NamespaceMarker { } }
namespace Torvozo.Services.Dialog { internal static class NamespaceMarker { } }
namespace Torvozo.Services.LetterReceiptService.Data { internal static class NamespaceMarker { } }
namespace Torvozo.Services.PlantProductTypeService { internal static class NamespaceMarker { } }
namespace Torvozo.SystemServices { internal static class NamespaceMarker { } }
namespace Torvozo.InternationalizationService { internal static class NamespaceMarker { } }
namespace Torvozo.Helpers.PropertySheetState { internal static class NamespaceMarker { } }
namespace Torvozo.Helpers.Collections { internal static class NamespaceMarker { } }
namespace Torvozo.CRMServices.Exceptions { internal static class NamespaceMarker { } }
namespace Torvozo.CRMApplication.Dialog { internal static class NamespaceMarker { } }
namespace Torvozo.CRMApplication.Authorization { internal static class NamespaceMarker { } }
namespace Torvozo.AddOnCGL.CRMApplication { internal static class NamespaceMarker { } }
namespace Torvozo.PresentationLayer.GridControl { internal static class NamespaceMarker { } }
