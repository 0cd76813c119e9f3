/*
 * Holds one lookup row keyed by a non-nullable decimal temperature, with an optional saturation
 * value stored beside it.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class moistmeasure_steamsaturation
    {
        public decimal dec_temperature { get; set; } // dec_temperature (Primary key)
        public decimal? dec_saturation { get; set; } // dec_saturation
    }
}
