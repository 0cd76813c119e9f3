/*
 * Request paging where Page reads as at least 1, PageSize as at most 1000, and Skip follows from
 * both.
 */
using System;
using System.Linq;
using System.Web;

namespace ValbeTra.Models.v1.Paging.RequestModels
{
    public class Paging
    {
        private int m_page;

        public int Page { get { return Math.Max(1, m_page); } set { m_page = value; } }

        private int m_pageSize;

        public int PageSize { get { return Math.Min(m_pageSize, 1000); } set { m_pageSize = value; } }

        public int Skip
        {
            get
            {
                // Page 3 of size 50 skips 100 rows; a zero or negative Page reads as 1, so nothing
                // is skipped.
                return (this.Page - 1) * this.PageSize;
            }
        }

        public Paging()
        {
            this.Page = 1;
            this.PageSize = 1000;
        }

    }
}
