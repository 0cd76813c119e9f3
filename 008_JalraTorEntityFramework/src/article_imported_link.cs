/*
 * Pairs imported number strings with nullable int columns in one row. The class holds these values
 * and does nothing to match or look them up.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class article_imported_link
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_imported_articleno { get; set; }
        public Nullable<int> int_article { get; set; }
        public string str_imported_salaryarticleno { get; set; }
        public Nullable<int> int_salarytype { get; set; }
    }
}
