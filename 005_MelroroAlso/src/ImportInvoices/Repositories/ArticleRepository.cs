/*
 * Stores and finds articles through the Entities context. Add saves at once, and GetByArticleNo
 * returns the first article with that number, or null.
 */
using System.Linq;
using JalraTor.EntityFramework;

namespace Melroro.Also.ImportInvoices.Repositories {
    public class ArticleRepository : BaseRepository {
        public ArticleRepository(string dsn) : base(dsn) {
        }

        public ArticleRepository(Entities entities) : base(entities) {
        }

        public article Add(article obj) {
            db.article.Add(obj);
            db.SaveChanges();

            return obj;
        }

        public article GetByArticleNo(string articleNo) {
            return db.article.FirstOrDefault(x => x.str_no == articleNo);
        }
    }
}
