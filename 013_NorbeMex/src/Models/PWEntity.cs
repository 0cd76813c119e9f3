/*
 * Entity type entry: code, module, description and table type, plus an untyped Tag.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models
{
    public class PWEntity
    {
        public string Code { get; set; }

        public string Module { get; set; }

        public string Description { get; set; }

        public CWEntityType EntityTableType { get; set; }

        public object Tag { get; set; }
    }
}
