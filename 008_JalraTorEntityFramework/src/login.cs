/*
 * Holds one login record with session, activity, expiry and security fields; it performs no
 * checks, so expiry and status mean something only to code that reads them.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// login
	/// </summary>
	public partial class login
	{
		#region Model
        public int id { get; set; }
        public int? int_salesman { get; set; }
        public string str_ip { get; set; }
        public DateTime? time_login { get; set; }
        public int? int_status { get; set; }
        public DateTime? time_lastactivity { get; set; }
        public int? int_sessionid { get; set; }
        /// <summary>
        /// Stored apart from time_login and time_lastactivity; this class does not compute it from
        /// them.
        /// </summary>
        public int? int_activeseconds { get; set; }
        public string str_useragent { get; set; }
        public string str_purpose { get; set; }
        public int? int_mobile { get; set; }
        public int? int_setup_salesman { get; set; }
        public int? int_security { get; set; }
        public string str_verified_user { get; set; }
        public DateTime? time_expire { get; set; }
        public string str_secret { get; set; }

		#endregion Model

	}
}
