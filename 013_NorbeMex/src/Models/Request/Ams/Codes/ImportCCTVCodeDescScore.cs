/*
 * Holds CodeDescScore entries to import plus a nullable DeleteExisting flag.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Codes
{
    public class ImportCCTVCodeDescScore
    {
        public List<CodeDescScore> CodeDescScores { get; set; }
        public bool? DeleteExisting { get; set; }
    }
}
