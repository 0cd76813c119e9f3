/*
 * Adds manual pre-invoice line rows through the Entities context, saving each one at once, and
 * lists all of them.
 */
using System.Collections.Generic;
using System.Linq;
using JalraTor.EntityFramework;

namespace Melroro.Also.ImportInvoices.Repositories {
    public class PreInvoiceManualLineRepository : BaseRepository {
        public PreInvoiceManualLineRepository(string dsn) : base(dsn) {
        }

        public PreInvoiceManualLineRepository(Entities entities) : base(entities) {
        }

        public preinvoice_line_manual Add(preinvoice_line_manual obj) {
            db.preinvoice_line_manual.Add(obj);
            db.SaveChanges();

            return obj;
        }

        public IEnumerable<preinvoice_line_manual> ListAll() {
            // Loads every row into memory in a single query.
            return db.preinvoice_line_manual.ToList();
        }
    }
}
