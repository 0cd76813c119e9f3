/*
 * Holds one logged request: ip, url and time, execution time as double?, session and salesman ids,
 * and the form data as text.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class requestlog
	{
		public int id { get; set; }
		public string ip { get; set; }
		public DateTime? requesttime { get; set; }
		public string url { get; set; }
		public double? executiontime { get; set; }
		public int? sessionid { get; set; }
		public int? salesman { get; set; }
		public string formdata { get; set; }
	}
}
