/*
 * Holds a Fund amount per salesman and category as nullable values keyed by Id.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSFund
{
    public class GPSFundBase
    {
        public int Id { get; set; }
        public int? Salesman { get; set; }
        public int? Category { get; set; }
        public decimal? Fund { get; set; }
    }
}
