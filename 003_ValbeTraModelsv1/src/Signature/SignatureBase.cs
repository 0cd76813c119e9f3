/*
 * Holds one captured signature as raw bytes with its content type, the signer's name and email,
 * and the resource and salesman it belongs to.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Signature
{
    public class SignatureBase
    {
        public int Id { get; set; }
        public int? ResourceType { get; set; }
        public int? Resource { get; set; }
        public int? Salesman { get; set; }
        public byte[] Signature { get; set; }
        public string Name { get; set; }
        public string Email { get; set; }
        public DateTime? Created { get; set; }
        public string SignatureContenttype { get; set; }
    }
}
