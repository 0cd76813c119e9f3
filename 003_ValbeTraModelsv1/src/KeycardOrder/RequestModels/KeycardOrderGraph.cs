/*
 * Only attaches the EntityName attribute, set to keycardorder, to KeycardOrderbase and adds no
 * members.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.KeycardOrder;

namespace ValbeTra.Models.v1.KeycardOrder.RequestModels
{
    [EntityName("keycardorder")]
    public class KeycardOrderGraph : KeycardOrderbase
    {
    }
}
