/*
 * Adds no members to MenuBase and only carries the EntityName attribute set to menu.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.Menu;

namespace ValbeTra.Models.v1.Menu.RequestModels
{
    [EntityName("menu")]
    public class MenuGraph : MenuBase
    {
    }
}
