/*
 * Tags ImportedKeysBase with the entity name "imported_keys" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedKeys.RequestModels
{
    [EntityName("imported_keys")]
    public class ImportedKeysGraph : ImportedKeysBase
    {
    }
}
