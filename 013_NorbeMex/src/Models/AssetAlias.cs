/*
 * Pairs an asset name with a list of alternative names.
 */
using System.Collections.Generic;

namespace NorbeMex.Models
{
    public class AssetAlias
    {
        public string AssetName { get; set; }

        public List<string> AliasNames { get; set; }
    }
}
