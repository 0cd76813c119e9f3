/*
 * Holds signature bytes tied to a resource by type and id and to a salesman, with a name, an email
 * and the bytes' content type in str_signature_contenttype.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class signature
	{
		public int id { get; set; }
		public int? int_resourcetype { get; set; }
		public int? int_resource { get; set; }
		public int? int_salesman { get; set; }
		public byte[] bin_signature { get; set; }
		public string str_name { get; set; }
		public string str_email { get; set; }
		public DateTime? time_created { get; set; }
		public string str_signature_contenttype { get; set; }
	}
}
