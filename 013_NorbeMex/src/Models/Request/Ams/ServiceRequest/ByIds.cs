/*
 * Holds a list of integer RequestIds; the list is null until assigned.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.ServiceRequest
{
    public class ByIds
    {
        public List<int> RequestIds { get; set; }
    }
}
