/*
 * Request body holding a login name and a password as plain strings.
 */
namespace NorbeMex.Models.Request.Authentication
{
    public class Authenticate
    {
        public string LoginName { get; set; }
        public string Password { get; set; }
    }
}
