// Stand-in for CSLA .NET 3.x written for this project: namespaces the code imports but uses nothing from.
namespace Csla.Serialization { internal static class NamespacePlaceholder { } }
namespace Csla.Web { internal static class NamespacePlaceholder { } }
namespace Csla.Rules { internal static class NamespacePlaceholder { } }
