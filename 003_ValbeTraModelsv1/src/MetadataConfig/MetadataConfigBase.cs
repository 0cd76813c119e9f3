/*
 * Models one metadata configuration entry as settable properties with no logic. Its numeric fields
 * are int?, and FreeTextSearch is an int rather than a bool.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.MetadataConfig
{
    public class MetadataConfigBase
    {
        public int Id { get; set; }
        public int? Group { get; set; }
        public int? FieldType { get; set; }
        public int? Column { get; set; }
        public int? SortIndex { get; set; }
        public string Header { get; set; }
        public string Parameter { get; set; }
        public int? FreeTextSearch { get; set; }
    }
}
