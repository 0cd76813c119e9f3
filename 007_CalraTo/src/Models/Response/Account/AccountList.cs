/*
 * Response envelope for a list of accounts: data, an error block and paging metadata.
 */
using System.Collections.Generic;

namespace CalraTo.Models.Response.Account
{
    public class AccountList : IResponse<List<CalraTo.Models.Account>>
    {
        public List<CalraTo.Models.Account> data { get; set; }
        public Error error { get; set; }
        public Metadata metadata { get; set; }
    }
}
