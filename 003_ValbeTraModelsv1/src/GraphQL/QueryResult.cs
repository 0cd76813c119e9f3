/*
 * Wraps a query's result rows, paging data and a list of distinct error messages; the generic form
 * types the rows as List<T> and the non-generic form holds any object.
 */
using ValbeTra.Models.v1.Paging.ResponseModels;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;

namespace ValbeTra.Models.v1.GraphQL
{
    public class QueryResult<T>
    {
        public List<T> Data { get; set; }

        public Paging.ResponseModels.Paging Paging { get; set; }

        public List<string> ErrorList { get; set; }

        /// <summary>
        /// Creates ErrorList on first use and skips duplicates by default string equality, so
        /// adding "a" twice leaves one entry while "A" adds a second.
        /// </summary>
        public void AddError(string error)
        {
            if (ErrorList == null)
            {
                ErrorList = new List<string>();
            }
            if(!ErrorList.Contains(error))
            {
                ErrorList.Add(error);
            }
        }
    }


    public class QueryResult
    {
        public object Data { get; set; }

        public Paging.ResponseModels.Paging Paging { get; set; }

        public List<string> ErrorList { get; set; }

        /// <summary>
        /// Same lazy, duplicate-skipping logic as the generic AddError; ErrorList stays null until
        /// an error is added.
        /// </summary>
        public void AddError(string error)
        {
            if(ErrorList == null)
            {
                ErrorList = new List<string>();
            }
            if (!ErrorList.Contains(error))
            {
                ErrorList.Add(error);
            }
        }
    }
}
