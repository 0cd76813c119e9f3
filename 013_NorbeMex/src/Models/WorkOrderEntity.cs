/*
 * Holds an untyped Tag, an Attributes dictionary, two field-name strings and a RelatedFeature of
 * the same type, so entities can chain.
 */
using System.Collections.Generic;

namespace NorbeMex.Models
{
    public class WorkOrderEntity
    {
        public object Tag {get;set;}
        public WorkOrderEntity RelatedFeature {get;set;}
        public Dictionary<string,object> Attributes { get; set; }
        public string AttributeOIDFieldName { get; set; }
        public string AttributeUIDFieldName { get; set; }
    }
}
