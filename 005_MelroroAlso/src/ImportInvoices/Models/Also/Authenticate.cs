/*
 * Carries a username and password pair, both set by the constructor and still writable afterwards.
 */
namespace Melroro.Also.ImportInvoices.Models.Also {
    public class Authenticate {
        public Authenticate(string username, string password) {
            this.username = username;
            this.password = password;
        }

        public string username { get; set; }
        public string password { get; set; }
    }
}
