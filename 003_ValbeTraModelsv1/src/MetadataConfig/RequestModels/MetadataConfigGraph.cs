/*
 * Only tags MetadataConfigBase with the EntityName value metadata_config and adds no members.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.MetadataConfig;

namespace ValbeTra.Models.v1.MetadataConfig.RequestModels
{
    [EntityName("metadata_config")]
    public class MetadataConfigGraph : MetadataConfigBase
    {
    }
}
