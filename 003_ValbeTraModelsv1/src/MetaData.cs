/*
 * Query defaults are Take 1000, Skip 0 and an empty Filter, and RequestBase builds one on first
 * read.
 */
using System;
using System.Linq;
using System.Web;

namespace ValbeTra.Models.v1
{
    public class MetaData
    {
        private int _take;
        /// <summary>
        /// Set 5000 and Take reads back 1000; smaller values, even 0, pass through unchanged.
        /// </summary>
        public int Take { get { return Math.Min(_take, 1000); } set { _take = value; } }
        public int Skip { get; set; }
        public string Filter { get; set; }

        //Defaults
        public MetaData()
        {
            Take = 1000;
            Skip = 0;
            Filter = string.Empty;
        }
    }
}
