/*
 * JSON shape of an account record. Its MapTo attributes link id, name, phone, fax and notes to
 * named columns.
 */
using System;
using System.Collections.Generic;

namespace CalraTo.Models
{
    public class Account
    {
        [JalraTor.EntityFramework.Mapping.MapTo("str_no", true)]
        public Int32 id { get; set; }
         
        [JalraTor.EntityFramework.Mapping.MapTo("str_assigner", false, "", "", -1, 50)]
        public String name { get; set; }
         
        [JalraTor.EntityFramework.Mapping.MapTo("str_invoice_phone", false, "", "", -1, 50)]
        public String phone { get; set; }
         
        [JalraTor.EntityFramework.Mapping.MapTo("str_invoice_fax", false, "", "", -1, 50)]
        public String fax { get; set; }
         
        [JalraTor.EntityFramework.Mapping.MapTo("str_customer_notes")]
        public String notes { get; set; }
        /// <summary>
        /// The last three properties have no MapTo attribute; custom and addresses hold nested
        /// lists from the JSON.
        /// </summary>
        public Boolean active { get; set; }

        public List<Custom> custom { get; set; }
        public List<Address> addresses { get; set; }
    }
}
