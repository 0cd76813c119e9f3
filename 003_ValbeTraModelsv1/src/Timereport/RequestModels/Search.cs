/*
 * Timereport search criteria, a Date and a TimereportStatus, with MetaData paging from
 * RequestBase.
 */
using MelroroLibrary.Enums;
using System;

namespace ValbeTra.Models.v1.Timereport.RequestModels
{
    public class Search : RequestBase
    {
        public DateTime Date { get; set; }

        public TimereportStatus TimereportStatus { get; set; }
    }
}
