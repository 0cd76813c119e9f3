/*
 * Resource types that SyncHandler casts from a config row's int_resourcetype.
 */
namespace Melroro.EmailSender
{
    public enum ResourceType
    {
        EmailSender = 246
    }
}
