/*
 * Holds a single EntityType string alongside an EntityTypes list; neither is initialized.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Entity
{
    public class Configuration
    {
        public string EntityType { get; set; }
        public List<string> EntityTypes { get; set; }
    }
}
