/*
 * One stored Value string, located by ResourceType, Resource, Table and Field; callers must parse
 * Value if it holds a typed value.
 */
namespace ValbeTra.Models.v1.Parameter
{
    public class ParameterBase
    {
        public int Id { get; set; }

        public int? ResourceType { get; set; }

        public int? Resource { get; set; }

        public string Table { get; set; }

        public string Field { get; set; }

        public string Value { get; set; }
    }
}
