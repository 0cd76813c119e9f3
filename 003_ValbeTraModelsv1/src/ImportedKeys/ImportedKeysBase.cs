/*
 * Holds a KeyId and RfId string pair with an optional GuidId, keyed by Id.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedKeys
{
    public class ImportedKeysBase
    {
        public int Id { get; set; }
        public string KeyId { get; set; }
        public string RfId { get; set; }
        public Guid? GuidId { get; set; }
    }

}
