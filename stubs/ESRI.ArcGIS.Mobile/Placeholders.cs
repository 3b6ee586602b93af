// Stand-in for the ArcGIS Mobile library: namespaces that NORMENIA imports but from which it
// uses no type. Each holds an internal placeholder so that the Imports resolve. Written from the
// callers in NORMENIA.
namespace ESRI.ArcGIS { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.Geodatabase { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.Geometries.Utility { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.Geometries.Projection { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.Features { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.FeatureSets { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.FeatureServer { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.Error { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.Editing { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.Client { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.Rendering { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.Schema { internal static class NamespacePlaceholder { } }
namespace ESRI.ArcGIS.Mobile.DataProducts.Info { internal static class NamespacePlaceholder { } }
