/*
 * Imports articles from an external view into the article table. The XML rows are deserialized
 * into Article models and compared with the stored articles, using the article number as the key.
 * New articles are inserted, changed ones updated, and missing unit values are created on demand.
 * Each article is then linked to the sync config's company in article_imported_link, and time_sync
 * is stamped only when something was written. On any exception the message is stored in
 * str_syncerror, and changes already saved stay in place.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GalleVik.Import.Models;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Mapping;
using JalraTor.EntityFramework.Common;
using MelroroLibrary;
using MelroroLibrary.Logging;
using JalraTor.EntityFramework.Comparing;
using MelroroLibrary.Serialization;
namespace GalleVik.Import
{
    public class MelroroArticle
    {
        /// <summary>
        /// Substring that a category object_value's str_parameter must contain to be included in
        /// the article category list.
        /// </summary>
        private const string CATEGORY_IDENTIFIER = "agresso=";
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            using (var db = Entities.ConnectToSqlServer(dsn))
            {
                try
                {
                    // Settings are loaded into memory once, so each GetSetting call searches this
                    // list instead of querying the database; 0 is passed as the fallback value.
                    var metaSetting = db.meta_setting.ToList();
                    var defaultArticleCategory = MetaSetting.GetSetting(metaSetting,"default_article_category", 0);
                    var defaultArticleType = MetaSetting.GetSetting(metaSetting, "default_article_type", 0);
                    // str_parameter5 names the view to read, and each AgressoQE element becomes
                    // one Article model.
                    var articleList = IntegrationHelper.Instance(syncConfig).GetViewDataAsXML(syncConfig.str_parameter5).Root.Elements("AgressoQE").ToList().Deserialize<Models.Article>();

                    var dbArticleList = db.article.ToList();
                    // Each stored article is wrapped so it can carry a unit code as text
                    // (str_unit), because the comparer matches it against Unit_code while the
                    // database keeps only the numeric int_unit.
                    var extDbArticleList = dbArticleList.ConvertAll<ExtendedArticle>((x) => new ExtendedArticle(x));

                    #region Fetch article category
                    //Fetch article category
                    var categoryPropertyId = db.object_property.FirstOrDefault((x) => x.str_name == "article_category")?.id ?? 0;
                    var articleCategoryList = db.object_value.Where((x) => x.int_property == categoryPropertyId && x.str_parameter.Contains(CATEGORY_IDENTIFIER)).ToList();
                    #endregion

                    #region Fetch article unit
                    //Fetch article unit
                    var articleUnitPropertyId = db.object_property.FirstOrDefault((x) => x.str_name == "article_unit")?.id ?? 0;
                    // Unit values belong to the article_unit property: int_no is the number stored
                    // in article.int_unit and str_name is the unit code.
                    var articleUnitList = db.object_value.Where((x) => x.int_property == articleUnitPropertyId).ToList();
                    extDbArticleList.ForEach((x) =>
                    {
                        // Resolves each article's unit number to its code; str_unit stays null
                        // when no unit has that number.
                        x.str_unit = articleUnitList.FirstOrDefault(y=> y.int_no == x.int_unit)?.str_name;
                    });
                    #endregion


                    // ArticleName is the identity, so a model whose number matches no str_no is
                    // Added. The other three pairs decide whether a matched article counts as
                    // changed; Purch_amt is not compared and is written only on insert.
                    var changeResult = Comparer.CompareList(extDbArticleList, articleList, new List<PropertyMap>() {
                        new PropertyMap(){
                            DbObjectProperty="str_no",
                            ExternalObjectPropery="ArticleName",
                            IsIdentity=true
                        },
                        new PropertyMap(){
                            DbObjectProperty="str_name",
                            ExternalObjectPropery="Art_descr"
                        }
                        ,new PropertyMap(){
                            DbObjectProperty="str_unit",
                            ExternalObjectPropery="Unit_code"
                        }
                        ,new PropertyMap(){
                            DbObjectProperty="dec_pricebuy",
                            ExternalObjectPropery="Unit_price"
                        }
                    });

                    foreach (var model in changeResult.Added)
                    {
                        // Matching on the unit code is case-sensitive; an unknown code creates a
                        // new unit, which later models in this run then reuse.
                        var unit = articleUnitList.FirstOrDefault(x => x.str_name.Equals(model.Unit_code)) ?? CreateUnit(db, articleUnitList, articleUnitPropertyId, model.Unit_code);

                        var item = new article()
                        {
                            str_no = model.ArticleName,
                            str_name = model.Art_descr,
                            dec_pricebuy = model.Unit_price,
                            dec_price = model.Purch_amt,
                            int_no = 0,
                            int_category = defaultArticleCategory,
                            int_producttype = 2,
                            time_created = DateTime.Now,
                            time_modified = DateTime.Now,
                            int_unit = unit.int_no,
                            int_deleted = 0,
                            int_type = defaultArticleType,
                            int_flags = 0

                        };
                        // Each insert is saved at once so the article gets its database id before
                        // it is added to dbArticleList, which the link step below compares by id.
                        db.Entry(item).State = System.Data.Entity.EntityState.Added;
                        db.SaveChanges();
                        dbArticleList.Add(item);
                    }
                    foreach (var change in changeResult.Changes)
                    {
                        var unit = articleUnitList.FirstOrDefault(x => x.str_name.Equals(change.Model.Unit_code)) ?? CreateUnit(db, articleUnitList, articleUnitPropertyId, change.Model.Unit_code);
                        // change.DbObject is the ExtendedArticle wrapper, so the tracked article
                        // entity is found by id in dbArticleList and updated there.
                        var item = dbArticleList.FirstOrDefault(x => x.id == change.DbObject.id);
                        item.str_name = change.Model.Art_descr;
                        item.int_unit = unit.int_no;
                        item.dec_pricebuy = change.Model.Unit_price;
                        item.time_modified = DateTime.Now;
                        db.Entry(item).State = System.Data.Entity.EntityState.Modified;
                        db.SaveChanges();
                    }

                    // Only this company's links are compared, so the same article can be linked
                    // once per company.
                    var importLink = db.article_imported_link.Where(x => x.int_company == syncConfig.int_company).ToList();
                    // Both the number and the id are identity fields, so an article is linked
                    // unless a link with that exact number and id already exists; existing links
                    // are never changed or removed here.
                    var importedChangeResult = Comparer.CompareList(importLink, dbArticleList, new List<PropertyMap>() {
                        new PropertyMap(){
                            DbObjectProperty="str_imported_articleno",
                            ExternalObjectPropery="str_no",
                            IsIdentity=true
                        },
                        new PropertyMap(){
                            DbObjectProperty="int_article",
                            ExternalObjectPropery="id",
                            IsIdentity=true
                        },
                    });

                    foreach (var model in importedChangeResult.Added)
                    {
                        var item = new article_imported_link()
                        {
                            int_company = syncConfig.int_company,
                            str_imported_articleno = model.str_no,
                            int_article = model.id
                        };
                        db.Entry(item).State = System.Data.Entity.EntityState.Added;
                        db.SaveChanges();
                    }

                    // time_sync moves only when an article or link was written in this run.
                    if (changeResult.Added.Any() || changeResult.Changes.Any() || importedChangeResult.Added.Any())
                    {
                        db.external_sync_config.FirstOrDefault((x) => x.id == syncConfig.id).time_sync = DateTime.Now;
                        db.SaveChanges();
                    }
                }
                catch (Exception ex)
                {
                    // A new context is used because db may still hold pending changes from the
                    // failed step, and saving through it would try to write them again.
                    using (var errorDb = Entities.ConnectToSqlServer(dsn))
                    {
                        errorDb.external_sync_config.FirstOrDefault((x) => x.id == syncConfig.id).str_syncerror = ex.Message;
                        errorDb.SaveChanges();
                    }
                }
            }
        }

        /// <summary>
        /// Creates and saves a new article unit value and appends it to articleUnitList, so later
        /// lookups in the same run find it and the next new unit gets a higher number. int_no is
        /// one more than the highest existing number: units numbered 1, 2 and 5 give 6, and an
        /// empty list gives 1.
        /// </summary>
        private static object_value CreateUnit(Entities db, List<object_value> articleUnitList, int articleUnitPropertyId, string unitCode)
        {
            var unit = new object_value()
            {
                int_property = articleUnitPropertyId,
                int_no = !articleUnitList.Any() ? 1 : articleUnitList.Max((y) => y.int_no) + 1,
                str_name = unitCode,
                str_cssclass = string.Empty,
                int_sort = 0,
                str_parameter = "0,1",
                str_access = string.Empty,
                time_created = DateTime.Now,
                time_modified = DateTime.Now,
                str_icon = string.Empty

            };
            db.Entry(unit).State = System.Data.Entity.EntityState.Added;
            db.SaveChanges();
            articleUnitList.Add(unit);
            return unit;
        }
    }
}
