/*
 * Adds no members and only sets the EntityName value object_link.
 */
using ValbeTra.Models.Attributes;
using System.ComponentModel.DataAnnotations;

namespace ValbeTra.Models.v1.ObjectLink.RequestModels
{
    [EntityName("object_link")]
    public class ObjectLinkGraph : ObjectLinkBase
    {
    }
}
