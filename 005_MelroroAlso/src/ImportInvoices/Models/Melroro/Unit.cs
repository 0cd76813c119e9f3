/*
 * Pairs a unit number with its name, as mapped from stored unit rows.
 */
namespace Melroro.Also.ImportInvoices.Models.Melroro {
    public class Unit {
        public int No { get; set; }
        public string Name { get; set; }
    }
}
