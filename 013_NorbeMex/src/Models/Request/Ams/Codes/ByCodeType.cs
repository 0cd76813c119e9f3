/*
 * Holds a list of code type strings to select codes by.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Codes
{
    public class ByCodeType
    {
        public List<string> CodeTypes { get; set; }
    }
}
