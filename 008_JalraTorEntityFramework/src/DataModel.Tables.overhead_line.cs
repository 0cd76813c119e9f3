/*
 * Plain row linking a time report line to an overhead row through nullable ids, with its own
 * nullable price next to the overhead's.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class overhead_line
    {
        public int id { get; set; } // id (Primary key)
        public int? int_timereport_line { get; set; } // int_timereport_line
        public int? int_overhead { get; set; } // int_overhead
        public decimal? dec_price { get; set; } // dec_price
    }
}
