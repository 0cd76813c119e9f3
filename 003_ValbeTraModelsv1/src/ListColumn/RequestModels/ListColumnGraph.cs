/*
 * Adds no members to ListColumnBase; only tags it with EntityName("listcolumn").
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ListColumn.RequestModels
{
    [EntityName("listcolumn")]
    public class ListColumnGraph : ListColumnBase
    {
    }
}
