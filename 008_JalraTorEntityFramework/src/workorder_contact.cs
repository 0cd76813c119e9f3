/*
 * Entity class mapped to ext.workorder_contact that holds a contact's name, phone, email and
 * position, along with creation and modification times.
 */
namespace JalraTor.EntityFramework
{
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity;
    using System.Data.Entity.Infrastructure;

    [Table("ext.workorder_contact")]
    public class workorder_contact
    {
        public int id { get; set; }

        /// <summary>
        /// A plain nullable int; no navigation property or foreign-key attribute links it to
        /// workorder here.
        /// </summary>
        public int? int_workorder { get; set; }

        public int? int_creator { get; set; }

        public string str_name { get; set; }

        public string str_phone { get; set; }

        public string str_email { get; set; }

        public string str_position { get; set; }

        public DateTime? time_created { get; set; }

        public DateTime? time_modified { get; set; }

        public int? int_sessionid { get; set; }
    }
}
