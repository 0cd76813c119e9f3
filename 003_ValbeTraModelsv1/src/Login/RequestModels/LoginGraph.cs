/*
 * Adds nothing to LoginBase except the EntityName attribute with the value login.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.Login;

namespace ValbeTra.Models.v1.Login.RequestModels
{
    [EntityName("login")]
    public class LoginGraph : LoginBase
    {
    }
}
