/*
 * Module code paired with its display name.
 */
namespace NorbeMex.Models
{
    public class PWModule
    {
        public string Module { get; set; }

        public string ModuleName { get; set; }
    }
}
