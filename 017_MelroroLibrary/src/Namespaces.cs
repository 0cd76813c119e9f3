// Namespaces of the shared library that the parts import without using anything from them. Each
// holds one internal marker type, because a namespace only exists in a compiled assembly when a
// type is declared in it.
namespace MelroroLibrary.MailHandling { internal static class NamespaceMarker { } }
namespace MelroroLibrary.Tools { internal static class NamespaceMarker { } }
namespace MelroroLibrary.Utilities { internal static class NamespaceMarker { } }
namespace MelroroLibrary.Exceptions { internal static class NamespaceMarker { } }
namespace Melroro.Utilities { internal static class NamespaceMarker { } }
namespace MelroroEnums.Syncing { internal static class NamespaceMarker { } }
namespace MelroroEnums.Schedule.v1 { internal static class NamespaceMarker { } }
namespace MelroroEnums.Scheme.v1 { internal static class NamespaceMarker { } }
namespace MelroroEnums.Signature.v1 { internal static class NamespaceMarker { } }
namespace MelroroEnums.Supervisor.v1 { internal static class NamespaceMarker { } }
namespace MelroroEnums.Document.v1 { internal static class NamespaceMarker { } }
namespace MelroroEnums.Document.v1.TimeReportLines { internal static class NamespaceMarker { } }
