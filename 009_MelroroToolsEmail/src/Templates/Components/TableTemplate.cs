/*
 * Renders a Table: the whole Table is the Razor model for the HTML, while the plain text is the
 * header followed by each row as tab-separated lines.
 */
using System.Linq;
using System.Text;
using Melroro.Tools.Email.Interfaces;
using Melroro.Tools.Email.Models;

namespace Melroro.Tools.Email.Templates.Components
{
    public class TableTemplate : BaseTemplate<TableTemplate>
    {
        private readonly Table _table;

        public TableTemplate(Table table) : base(table)
        {
            _table = table;
        }

        public override string GetCleanText()
        {
            var sb = new StringBuilder();
            // Header and Rows must be non-null here.
            sb.AppendLine(string.Join("\t", _table.Header.ToArray()));

            foreach (var row in _table.Rows)
            {
                sb.AppendLine(string.Join("\t", row.ToArray()));
            }

            return sb.ToString();
        }
    }
}
