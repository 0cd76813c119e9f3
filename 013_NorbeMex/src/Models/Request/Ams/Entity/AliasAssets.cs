/*
 * Holds one list of alias strings, null until a caller assigns one.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Entity
{
    public class AliasAssets
    {
        public List<string> Aliases { get; set; }
    }
}
