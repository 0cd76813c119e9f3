/*
 * Filter triple a, c, v. The nested structs hold string constants for a (entity, entityId) and for
 * c (eq), while v takes any value.
 */
using System;

namespace CalraTo.Models
{
    public class Query
    {
        public struct A_Values
        {
            public const String ENTITY = "entity";
            public const String ENTITY_ID = "entityId";
        }

        public struct C_Values
        {
            public const String EQ = "eq";
        }

        public string a { get; set; }
        public string c { get; set; }
        public object v { get; set; }
    }
}
