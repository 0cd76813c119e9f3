/*
 * Imports active products from an external service into the article table, then gives each article
 * an import link for the sync config's company. Run opens its own database connection and compares
 * the fetched products with the stored articles. It inserts new articles, renames changed ones and
 * saves after every entity. Articles added in this run are appended to the in-memory list, so the
 * link pass also sees them. Any exception discards pending changes and records the message on the
 * sync config.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Common;
using JalraTor.EntityFramework.Comparing;
using JalraTor.EntityFramework.Mapping;
using CalraTo.Models;
using CalraTo.Models.Response.Product;
namespace CalraTo.Import
{
    public class MelroroArticle
    {
        /// <summary>
        /// Marker inside an object_value's str_parameter. A value maps a product category when one
        /// '&amp;'-separated piece equals this marker followed by the category id.
        /// </summary>
        const string CATEGORY_IDENTIFIER = "upsales=";

        public static void Run(string dsn, external_sync_config syncConfig)
        {
            using (Entities db = Entities.ConnectToSqlServer(dsn))
            {
                try
                {
                    var settings = db.meta_setting.ToList();
                    // Fallback values: the category applies when no mapped category matches, and
                    // the type goes on every new article.
                    int articleCategory = MetaSetting.GetSetting(settings, "default_article_category", 0);
                    int articleType = MetaSetting.GetSetting(settings, "default_article_type", 0);

                    NameValueCollection qs = new NameValueCollection();
                    qs.Add("active", "1");

                    // Only active products are requested, through the query string passed with the
                    // products/ call.
                    var products = IntegrationHelper.Instance(syncConfig).GetJson<ProductList>("products/",qs).data;

                    var dbProducts = db.article.ToList();

                    // Resolves to 0 when no article_category property exists. The next query loads
                    // only values that contain the marker, which narrows the search done for each
                    // product.
                    int categoryPropertyId = db.object_property.FirstOrDefault(x => x.str_name == "article_category")?.id ?? 0;

                    var objectValues =
                        db.object_value.Where(x => x.int_property == categoryPropertyId && x.str_parameter.Contains(CATEGORY_IDENTIFIER)).ToList();

                    // Products match articles on str_no against id, and only the name is compared.
                    // Price and category of existing articles are therefore never updated here.
                    var products_diff = Comparer.CompareList(dbProducts, products, new List<PropertyMap>
                    {
                        new PropertyMap {DbObjectProperty = "str_no", ExternalObjectPropery = "id", IsIdentity = true},
                        new PropertyMap {DbObjectProperty = "str_name", ExternalObjectPropery = "name"},                       
                    });

                    foreach (var model in products_diff.Added)
                    {
                        // Example: for category id 7, "a=1&upsales=7" matches because one piece
                        // equals "upsales=7". "upsales=70" would not match, since pieces are
                        // compared whole.
                        int category = objectValues.FirstOrDefault(x => x.str_parameter.Split('&').Any(s => s == CATEGORY_IDENTIFIER + model.category.id))?.id ?? articleCategory;
                        var dbObject = new article
                        {
                            str_no = model.id.ToString(),
                            str_name = model.name,
                            dec_price = Convert.ToDecimal(model.listPrice),
                            int_no = 0,
                            int_category = category,
                            int_producttype = 2,
                            time_created = DateTime.Now,
                            time_modified = DateTime.Now,
                            int_deleted = 0,
                            int_type = articleType,
                            int_flags = 0
                        };
                        db.Entry(dbObject).State = System.Data.Entity.EntityState.Added;
                        // int_article for the link pass is read from this article's id after the
                        // save. Adding it to dbProducts lets that pass link it in the same run.
                        db.SaveChanges();
                        dbProducts.Add(dbObject);
                    }

                    foreach (var difference in products_diff.Changes)
                    {
                        difference.DbObject.str_name = difference.Model.name;
                        difference.DbObject.time_modified = DateTime.Now;
                        
                        db.Entry(difference.DbObject).State = System.Data.Entity.EntityState.Modified;
                        db.SaveChanges();
                    }

                    // Existing links are filtered by the config's company, so each company keeps
                    // its own links.
                    var link = db.article_imported_link.Where(x => x.int_company == syncConfig.int_company).ToList();

                    // Both fields are identity keys, so an article with no link matching both
                    // number and id gets a new link. Stale links are never removed.
                    var products_link_diff = Comparer.CompareList(link, dbProducts, new List<PropertyMap>
                    {
                        new PropertyMap {DbObjectProperty = "str_imported_articleno", ExternalObjectPropery = "str_no", IsIdentity = true},
                        new PropertyMap {DbObjectProperty = "int_article", ExternalObjectPropery = "id", IsIdentity = true},
                    });

                    foreach (var dbObject in products_link_diff.Added)
                    {
                        var model = new article_imported_link {int_company = syncConfig.int_company, str_imported_articleno = dbObject.str_no, int_article = dbObject.id};

                        db.Entry(model).State = System.Data.Entity.EntityState.Added;
                        db.SaveChanges();
                    }

                    // time_sync moves only when this run wrote something.
                    if (products_diff.Added.Any() || products_diff.Changes.Any() || products_link_diff.Added.Any())
                    {
                        var sync = db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id);
                        sync.time_sync = DateTime.Now;
                        db.SaveChanges();
                    }

                }
                catch (Exception e)
                {
                    // Discarding first keeps unsaved entities out of the error save. Earlier
                    // SaveChanges calls remain committed, so a failure can leave a partial import.
                    db.DiscardPendingChanges();
                    var sync = db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id);
                    sync.str_syncerror = e.Message;
                    db.SaveChanges();
                }

            }
        }
    }
}
