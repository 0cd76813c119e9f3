/*
 * Declares no members; it is MetadataBase with the EntityName attribute set to metadata.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.Metadata;

namespace ValbeTra.Models.v1.Metadata.RequestModels
{
    [EntityName("metadata")]
    public class MetadataGraph : MetadataBase
    {
    }
}
