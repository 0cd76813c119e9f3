namespace ValbeTra.Models.Authentication.ResponseModels
{
    /// <summary>
    /// The answer of Authentication/token: a bearer token and its lifetime in seconds. Names are
    /// lowercase as the JSON fields are.
    /// </summary>
    public class Token
    {
        public string access_token { get; set; }
        public string token_type { get; set; }
        public int expires_in { get; set; }
    }
}
