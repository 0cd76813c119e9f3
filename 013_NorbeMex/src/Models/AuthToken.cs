/*
 * Authentication token record holding its login name, token text, and creation, expiry and
 * last-use times.
 */
using System;

namespace NorbeMex.Models
{
    public class AuthToken
    {
        public int TokenId { get; set; }

        public string LoginName { get; set; }

        public DateTime Created { get; set; }

        public DateTime Expires { get; set; }

        public string Token { get; set; }

        public DateTime LastUsed { get; set; }
    }
}
