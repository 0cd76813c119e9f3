/*
 * Empty subclass of TabBase, tagged with the entity name tab.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Tab.RequestModels
{
    [EntityName("tab")]
    public class TabGraph : TabBase
    {
    }
}
