// Stand-in for DevExpress namespaces that callers import without using a type of them
// (DevExpress.XtraGrid.Views.Layout, DevExpress.XtraGrid.Views.Grid.Handler, DevExpress.XtraPrinting):
// each holds one internal marker so the namespace exists.
namespace DevExpress.XtraGrid.Views.Layout { internal static class NamespaceMarker { } }
namespace DevExpress.XtraGrid.Views.Grid.Handler { internal static class NamespaceMarker { } }
namespace DevExpress.XtraPrinting { internal static class NamespaceMarker { } }
