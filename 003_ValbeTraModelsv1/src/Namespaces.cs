// Namespaces that files import without using anything from them. Each holds one internal marker
// type, because a namespace only exists in a compiled assembly when a type is declared in it.
namespace ValbeTra.Models.v1.Company { internal static class NamespaceMarker { } }
namespace ValbeTra.Models.v1.MatterCategory { internal static class NamespaceMarker { } }
namespace ValbeTra.Models.v1.RecordType { internal static class NamespaceMarker { } }
namespace ValbeTra.Models.v1.Resource { internal static class NamespaceMarker { } }
namespace ValbeTra.Models.v1.Db.RequestModels.Query { internal static class NamespaceMarker { } }
