/*
 * Narrows incoming manual preinvoice lines down to the ones not yet stored. It compares them
 * against a snapshot of existing rows and workorders taken at construction. A line whose workorder
 * id matches no known workorder is logged and dropped. Any other line is kept only when no stored
 * row matches it on start, end, article number, name, created time and workorder.
 */
using System.Collections.Generic;
using System.Linq;
using Melroro.Also.ImportInvoices.Models.Melroro;
using JalraTor.EntityFramework;
using MelroroLibrary.Logging;

namespace Melroro.Also.ImportInvoices
{
    public class Comparer
    {
        private List<preinvoice_line_manual> _preinvoiceLineManuals;
        private List<workorder> _workorders;
        public Comparer(List<preinvoice_line_manual> preinvoiceLineManuals, List<workorder> workorders)
        {
            _preinvoiceLineManuals = preinvoiceLineManuals;
            _workorders = workorders;
        }

        public List<PreinvoiceLineManual> Compare(PreinvoiceLineManual[] preinvoiceLineManuals)
        {
            List<PreinvoiceLineManual> diff = new List<PreinvoiceLineManual>();

            foreach (var preinvoiceLineManual in preinvoiceLineManuals)
            {
                if (!_workorders.Any(x => x.id == preinvoiceLineManual.WorkorderId))
                {
                    Log.Write(
                        $"Also: Unmapped workorder. ContractId/WorkorderId {preinvoiceLineManual.WorkorderId}, ServiceName/Name {preinvoiceLineManual.Name}, MaterialNumber/ArticleNo: {preinvoiceLineManual.ArticleNo}",
                        "rekylservice",
                        true,
                        true
                    );
                    continue;
                }
                else
                {
                    // If any workorder has int_splitreference equal to this line's workorder id,
                    // the workorder part of the match is waived. Example: the line is on workorder
                    // 10 and workorder 25 has split reference 10, so a stored row with the same
                    // other five fields counts as a duplicate whatever its workorder.
                    var hasSplitReferenceList = _workorders.Any(x => x.int_splitreference == preinvoiceLineManual.WorkorderId);

                    if (!_preinvoiceLineManuals.Any(x =>
                        x.time_end == preinvoiceLineManual.End &&
                        x.time_start == preinvoiceLineManual.Start &&
                        x.str_article_no == preinvoiceLineManual.ArticleNo &&
                        x.str_name == preinvoiceLineManual.Name &&
                        x.time_created == preinvoiceLineManual.Created &&
                        (x.int_workorder == preinvoiceLineManual.WorkorderId || hasSplitReferenceList)
                    ))
                    {
                        diff.Add(preinvoiceLineManual);
                    }
                }
            }
            // The result keeps the input order. Lines in the same batch are checked only against
            // stored rows and never against each other, so two identical incoming lines are both
            // returned.
            return diff;
        }
    }
}
