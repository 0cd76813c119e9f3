/*
 * Holds three nullable int columns plus an id as settable properties, with no relation enforced
 * between them.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class article_vehicle
    {
        public int id { get; set; }
        public Nullable<int> int_article { get; set; }
        public Nullable<int> int_vehicle { get; set; }
        public Nullable<int> int_sessionid { get; set; }
    }
}
