/*
 * Holds a text message with status, body, number and notes; unlike the other classes its key is
 * int_sms_id and its times use the tim_ prefix.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class sms
	{
		public int int_sms_id { get; set; }
		public string str_sms_status { get; set; }
		public string str_sms_message { get; set; }
		public string str_sms_number { get; set; }
		public string str_sms_notes { get; set; }
		public DateTime? tim_sms_created { get; set; }
		public DateTime? tim_sms_executed { get; set; }
	}
}
