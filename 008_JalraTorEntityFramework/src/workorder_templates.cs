/*
 * Entity class with no Table attribute, so its table name follows Entity Framework convention;
 * time_created and time_modified are held as strings.
 */
namespace JalraTor.EntityFramework
{
    using System.ComponentModel.DataAnnotations;

    public class workorder_templates
    {
        public int id { get; set; }

        public int? int_ordertype { get; set; }

        public int? int_salesman { get; set; }

        public string str_content { get; set; }

        public string str_name { get; set; }

        public string time_created { get; set; }

        public string time_modified { get; set; }
    }
}
