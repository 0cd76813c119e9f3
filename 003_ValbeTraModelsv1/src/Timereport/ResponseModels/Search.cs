/*
 * One timereport result with its ExternalSyncBase record and a list of TimereportLineBase lines
 * attached.
 */
using ValbeTra.Models.v1.ExternalSync;
using System.Collections.Generic;

namespace ValbeTra.Models.v1.Timereport.ResponseModels
{
    public class Search : TimereportBase
    {
        public ExternalSyncBase ExternalSync { get; set; }

        public List<TimereportLineBase> TimereportLines { get; set; }
    }
}
