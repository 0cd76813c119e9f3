/*
 * Only tags NotificationBase with the EntityName value notification.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Notification.RequestModels
{
    [EntityName("notification")]
    public class NotificationGraph : NotificationBase
    {
    }
}
