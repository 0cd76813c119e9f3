/*
 * Adds no members to LogBase; only tags it with EntityName("log").
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Log.RequestModels
{
    [EntityName("log")]
    public class LogGraph: LogBase
    {
    }
}
