/*
 * Plain row holding a set of nullable matching values (company, office, project1, manager,
 * salesman category, custom1 and a project string) together with profit centre text of up to 64
 * characters. It has no logic; any matching against these values happens outside this class.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class profitcentre_condition
    {
        public int id { get; set; } // id (Primary key)
        public int? int_company { get; set; } // int_company
        public int? int_office { get; set; } // int_office
        public int? int_project1 { get; set; } // int_project1
        public int? int_manager { get; set; } // int_manager
        public int? int_salesman_category { get; set; } // int_salesman_category
        public int? int_custom1 { get; set; } // int_custom1
        public string str_project { get; set; } // str_project (length: 45)
        public string str_profitcentre { get; set; } // str_profitcentre (length: 64)
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
    }
}
