/*
 * Holds DescScore entries to import plus a nullable DeleteExisting flag.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Codes
{
    public class ImportDescScore
    {
        public bool? DeleteExisting { get; set; }
        public List<DescScore> DescScores { get; set; }
    }
}
