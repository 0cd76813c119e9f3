/*
 * Holds CodeDesc entries to import plus a nullable DeleteExisting flag.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Codes
{
    public class Import
    {
        public List<CodeDesc> Codes { get; set; }
        public bool? DeleteExisting { get; set; }
    }
}
