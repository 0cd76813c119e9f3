/*
 * Stores units as object_value rows that belong to the object_property named "article_unit", and
 * maps them to Unit objects. Each method looks that property up again. When it is missing, the id
 * falls back to 0, so reads and writes then use property 0.
 */
using System.Linq;
using Melroro.Also.ImportInvoices.Models.Melroro;
using JalraTor.EntityFramework;

namespace Melroro.Also.ImportInvoices.Repositories {
    public class UnitRepository : BaseRepository {
        public UnitRepository(string dsn) : base(dsn) {
        }

        public UnitRepository(Entities entities) : base(entities) {
        }

        /// <summary>
        /// int_no.Value throws when a stored row has no number.
        /// </summary>
        private Unit MapUnit(object_value obj) {
            return new Unit {
                No = obj.int_no.Value,
                Name = obj.str_name
            };
        }

        /// <summary>
        /// Returns null when no row under the unit property has exactly this name.
        /// </summary>
        public Unit GetByName(string unit) {
            var articleUnitPropertyId = db.object_property
                .FirstOrDefault(x => x.str_name == "article_unit")?.id ?? 0;
            var value = db.object_value
                .FirstOrDefault(x => x.int_property == articleUnitPropertyId && x.str_name == unit);
            if (value == null) {
                return null;
            }

            return MapUnit(value);
        }

        public Unit Add(string unit) {
            var articleUnitPropertyId = db.object_property
                .FirstOrDefault(x => x.str_name == "article_unit")?.id ?? 0;
            var axisValues = db.object_value
                .Where(x => x.int_property == articleUnitPropertyId)
                .ToList();

            // New rows take one more than the current highest number and sort order. For example,
            // existing numbers 1, 2 and 5 give 6, and with no rows both start at 1.
            var value = new object_value {
                int_no = (axisValues.Any() ? axisValues.Max(x => x.int_no) : 0) + 1,
                int_property = articleUnitPropertyId,
                str_name = unit,
                time_created = System.DateTime.Now,
                time_modified = System.DateTime.Now,
                int_sort = (axisValues.Any() ? axisValues.Max(x => x.int_sort) : 0) + 1
            };
            // Saving here makes the new number visible to the next Add or GetByName call.
            db.object_value.Add(value);
            db.SaveChanges();

            return MapUnit(value);
        }

        public System.Collections.Generic.IEnumerable<Unit> ListAll() {
            var articleUnitPropertyId = db.object_property
                .FirstOrDefault(x => x.str_name == "article_unit")?.id ?? 0;
            // The first ToList runs the query, so MapUnit is applied in memory rather than inside
            // the database query.
            return db.object_value.Where(x => x.int_property == articleUnitPropertyId).ToList()
                .Select(x => MapUnit(x)).ToList();
        }
    }
}
