/*
 * Table data for TableTemplate: one header row plus rows of cell strings.
 */
using System.Collections.Generic;

namespace Melroro.Tools.Email.Models
{
    public class Table
    {
        public IEnumerable<string> Header { get; set; }

        public IEnumerable<IEnumerable<string>> Rows { get; set; }

    }
}
