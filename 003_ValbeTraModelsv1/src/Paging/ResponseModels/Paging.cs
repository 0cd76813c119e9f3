/*
 * Response paging with a page count derived from TotalCount and PageSize.
 */
using System;
using System.Web;

namespace ValbeTra.Models.v1.Paging.ResponseModels
{
    public class Paging
    {
        public int Page { get; set; }
        public int PageSize { get; set; }
        public int NumberOfPages
        {
            get
            {
                // 101 items at 50 per page gives 2.02, which rounds up to 3; a PageSize of 0
                // throws DivideByZeroException.
                return (int)Math.Ceiling((decimal)this.TotalCount / (decimal)this.PageSize);
            }
        }
        public int TotalCount { get; set; }
    }
}
