/*
 * Empty subclass of SignatureBase, tagged with the entity name signature.
 */
using MelroroEnums.Signature.v1;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Signature.RequestModels
{
    [EntityName("signature")]
    public class SignatureGraph : SignatureBase
    {
    }
}
