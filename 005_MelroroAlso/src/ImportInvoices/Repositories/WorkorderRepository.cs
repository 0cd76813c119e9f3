/*
 * Reads workorders through the base repository's context, either one opened from a connection
 * string or one passed in. ListAll loads every workorder into memory in one query.
 */
using System.Collections.Generic;
using System.Linq;
using JalraTor.EntityFramework;

namespace Melroro.Also.ImportInvoices.Repositories
{
    public class WorkorderRepository : BaseRepository
    {
        public WorkorderRepository(string dsn) : base(dsn)
        {
        }

        public WorkorderRepository(Entities entities) : base(entities)
        {
        }

        public IEnumerable<workorder> ListAll()
        {
            return db.workorder.ToList();
        }
    }
}
