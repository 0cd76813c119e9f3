/*
 * Holds one metadata value as settable properties; MetadataConfig, ResourceType and Resource are
 * int? numbers, not references.
 */
using ValbeTra.Models.v1.MetadataConfig;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.Metadata
{
    public class MetadataBase
    {
        public int Id { get; set; }
        public int? MetadataConfig { get; set; }
        public int? ResourceType { get; set; }
        public int? Resource { get; set; }
        public string Value { get; set; }
    }
}
