/*
 * Imports projects from an external view, inserting only those whose Dim_value is not already a
 * project's str_project; existing projects are never updated. The project number is built from the
 * current two-digit year and the two parts of Dim_value. Customer and invoice details are copied
 * from the company's imported customer record when one matches. time_sync is stamped only when a
 * project was added, and any exception message is saved to str_syncerror.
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
using System.Globalization;

namespace GalleVik.Import
{
    public class MelroroProject
    {
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            using (var db = Entities.ConnectToSqlServer(dsn))
            {
                try
                {
                    var metaSetting = db.meta_setting.ToList();
                    // All projects are loaded without a company filter, so a Dim_value already
                    // used under any company counts as existing.
                    var dbProjectList = db.project.ToList();
                    var metaSettings = db.meta_setting.ToList();
                    var projectList = IntegrationHelper.Instance(syncConfig).GetViewDataAsXML(syncConfig.str_parameter5).Root.Elements("AgressoQE").ToList().Deserialize<Models.Project>();
                    // With only the identity mapped, nothing can count as changed; only the Added
                    // list is used.
                    var changeResult = Comparer.CompareList(dbProjectList, projectList, new List<PropertyMap>() {
                        new PropertyMap(){
                            DbObjectProperty="str_project",
                            ExternalObjectPropery="Dim_value",
                            IsIdentity=true
                        }
                    });

                    foreach (var model in changeResult.Added)
                    {
                        // int_project0 is the current year without century, so a year ending in 07
                        // gives 7. Dim_value "12345" gives int_project1 12 and int_project2 345; a
                        // Dim_value that is shorter or not numeric throws, which ends the run
                        // through the catch below. time_start is set only when Period_from has
                        // exactly six characters in yyyyMM form, parsed as the first day of that
                        // month. str_parameter9 and str_parameter6 supply optional manager and
                        // office ids, and str_parameter10 supplies the customer number when the
                        // model has none.
                        var item = new project(){
                            int_company = syncConfig.int_company,
                            int_project0 = Convert.ToInt32(DateTime.Now.ToString("yy")),
                            int_project1 = Convert.ToInt32(model.Dim_value.Substring(0, 2)),
                            int_project2 = Convert.ToInt32(model.Dim_value.Substring(2)),
                            int_status = 1,
                            time_created = DateTime.Now,
                            time_modified = DateTime.Now,
                            time_start = model.Period_from.Length == 6 ? DateTime.ParseExact(model.Period_from, "yyyyMM", CultureInfo.InvariantCulture) : (DateTime?)null,
                            str_workingsite = model.Description,
                            str_project = model.Dim_value,
                            int_manager = !string.IsNullOrEmpty(syncConfig.str_parameter9) ? Convert.ToInt32(syncConfig.str_parameter9) : (int?)null,
                            int_office = !string.IsNullOrEmpty(syncConfig.str_parameter6) ? Convert.ToInt32(syncConfig.str_parameter6) : (int?)null,
                            str_no = string.IsNullOrEmpty(model.Customer) ? syncConfig.str_parameter10 : model.Customer,
                            str_pricelist =  MetaSetting.GetSetting(metaSettings, "customer_default_pricelist" , string.Empty)
                        };

                        // The customer is looked up by number within the sync config's company;
                        // with no match the corporate and invoice fields stay unset.
                        if (!string.IsNullOrEmpty(item.str_no))
                        {
                            var customer = db.imported_customer.Where(x => x.str_no == item.str_no && x.int_company == syncConfig.int_company).FirstOrDefault();
                            if (customer != null)
                            {
                                item.str_corporateno = customer.str_corporateno;
                                item.str_assigner = customer.str_assigner;
                                item.str_invoice_address1 = customer.str_invoice_address1;
                                item.str_invoice_address2 = customer.str_invoice_address2;
                                item.str_invoice_city = customer.str_invoice_city;
                                item.str_invoice_email = customer.str_invoice_email;
                                item.str_invoice_fax = customer.str_invoice_fax;
                                item.str_invoice_mobile = customer.str_invoice_mobile;
                                item.str_invoice_name = customer.str_invoice_name;
                                item.str_invoice_phone = customer.str_invoice_phone;
                                item.str_invoice_postcode = customer.str_invoice_postcode;
                            }

                        }
                        db.Entry(item).State = System.Data.Entity.EntityState.Added;
                        // Saved per project, so projects inserted before a later failure remain in
                        // the database.
                        db.SaveChanges();
                    }


                    if (changeResult.Added.Any())
                    {
                        db.external_sync_config.FirstOrDefault((x) => x.id == syncConfig.id).time_sync = DateTime.Now;
                        db.SaveChanges();
                    }
                }
                catch (Exception ex)
                {
                    // A fresh context keeps the failed project's pending insert from being saved
                    // together with the error message.
                    using (var errorDb = Entities.ConnectToSqlServer(dsn))
                    {
                        errorDb.external_sync_config.FirstOrDefault((x) => x.id == syncConfig.id).str_syncerror = ex.Message;
                        errorDb.SaveChanges();
                    }
                }
            }
        }
    }
}
