/*
 * A comment on a remote activity, filled by LoadComments, with MapTo attributes naming where three
 * of its properties are stored.
 */
using System;
using NorbeMex.Enums;
using JalraTor.EntityFramework.Mapping;

namespace NorbeMex.Models
{
    public class CommentRecord
    {
        public int CommentId { get; set; }

        /// <summary>
        /// Mapped to int_reference; LoadComments puts the local work order id here as text.
        /// </summary>
        [MapTo("int_reference", true)]
		public string ActivityId { get; set; }

        public CommentActivityType ActivityType { get; set; }

        public int AuthorSid { get; set; }

        public string AuthorName { get; set; }

		[MapTo("time_date", true)]
		public DateTime DateCreated { get; set; }

        public DateTime LastModified { get; set; }

        public int LastModifiedBySid { get; set; }

        public string LastModifiedByName { get; set; }

		/// <summary>
		/// Comment text mapped to str_comment.
		/// </summary>
		[MapTo("str_comment", false, "", "", -1, 2000)]
		public string Comments { get; set; }
	}
}
