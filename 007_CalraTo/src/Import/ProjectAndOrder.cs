/*
 * Imports new orders from a remote order API into the local database. For each one it creates a
 * project, a workorder, preinvoice lines for the order rows, a queued external_sync record and
 * copies of the attached files. Run reads its connection and mapping settings from the sync
 * config, fetches orders modified since the day before the last sync, and compares them with the
 * company's workorders; only the Added ones are imported. Each order is saved in several
 * SaveChanges steps because later steps need the generated ids. On an exception, pending changes
 * are dropped and the message is stored on the sync config, while orders already saved in the run
 * stay saved.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Comparing;
using JalraTor.EntityFramework.Mapping;
using JalraTor.EntityFramework.Common;
using MelroroLibrary.Logging;
using CalraTo.Enums;
using CalraTo.Models;
using Newtonsoft.Json;
using Custom = CalraTo.Models.Custom;
using Client = CalraTo.Models.Client;
using File = CalraTo.Models.File;
using MelroroLibrary.Extensions;
using ValbeTra.Models.v1.FileManager.RequestModels;
using ValbeTra.IntegrationHelper.Extensions.Webclient;
using System.Text.RegularExpressions;
using JalraTor.EntityFramework.Extensions;
using Order = CalraTo.Models.Order;
using JalraTor.EntityFramework.Value;
using MelroroLibrary.Serialization;
using System.IO;
using System.Text;
using System.Globalization;

namespace CalraTo.Import
{
    public class ProjectAndOrder
    {
        private static List<string> fileExistsList = new List<string>();

        /// <summary>
        /// Names of the object properties that the custom value map loads: nine numeric and nine
        /// text slots each for the workorder and the project, matching the int_customN and
        /// str_customtextN assignments in Run.
        /// </summary>
        private static List<string> customfields = new List<string>()
        {
            "workorder_custom1",
            "workorder_custom2",
            "workorder_custom3",
            "workorder_custom4",
            "workorder_custom5",
            "workorder_custom6",
            "workorder_custom7",
            "workorder_custom8",
            "workorder_custom9",

            "workorder_customtext1",
            "workorder_customtext2",
            "workorder_customtext3",
            "workorder_customtext4",
            "workorder_customtext5",
            "workorder_customtext6",
            "workorder_customtext7",
            "workorder_customtext8",
            "workorder_customtext9",

            "project_custom1",
            "project_custom2",
            "project_custom3",
            "project_custom4",
            "project_custom5",
            "project_custom6",
            "project_custom7",
            "project_custom8",
            "project_custom9",

            "project_customtext1",
            "project_customtext2",
            "project_customtext3",
            "project_customtext4",
            "project_customtext5",
            "project_customtext6",
            "project_customtext7",
            "project_customtext8",
            "project_customtext9"
        
        };

        /// <summary>
        /// Sentinel for a project type that could not be parsed into a number; an order whose
        /// project1 ends up equal to it is logged and skipped.
        /// </summary>
        private const int DEFAULT_PROJECT1 = -666;

        /// <summary>
        /// Imports every order the comparer reports as added, then moves the sync time forward; all
        /// database work runs through one context, so the error handler can record the failure with
        /// it.
        /// </summary>
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            // The string parameters of the sync config carry the settings: 5, 6 and 9 are the file
            // manager host and credentials, 7 holds the office alias text, 10 the workorder order
            // type and 11 the fallback salesman id.
            string hostAddress = syncConfig.str_parameter5;
            string username = syncConfig.str_parameter6;
            string password = syncConfig.str_parameter9;
            string apiKey = syncConfig.str_parameter7;
            // ToInt is given 0 as its fallback argument, so a missing order type or salesman id is
            // passed on as 0.
            int type2OrderId = syncConfig.str_parameter10.ToInt(0);
            int systemSalesmanId = syncConfig.str_parameter11.ToInt(0);

            // The try sits inside the using, so the catch block can still read and save the config
            // row before the context is disposed.
            using (var db = Entities.ConnectToSqlServer(dsn))
            {
                try
                {
                    List<article> articleList = new List<article>();
                    List<article_imported_link> articleImportedLinkList = new List<article_imported_link>();
                    List<imported_article> importedArticleList =  new List<imported_article>();
                    List<meta_setting> metaList = new List<meta_setting>();
                    object_value articleUnit = new object_value();
                    List<object_value> articleUnitList = new List<object_value>();
                    Dictionary<string, List<string>> officeAliasDictionary = new Dictionary<string, List<string>>();

                    // All meta settings are loaded once; project numbering and the project string
                    // formatting read them for every order.
                    List<meta_setting> settings = db.meta_setting.ToList();

                    // Existing workorders of this company are the left side of the comparison with
                    // the fetched orders.
                    List<workorder> workorderList = db.workorder.Where(x => x.int_company == syncConfig.int_company).ToList();
                    DateTime? maxModDate = syncConfig.time_sync; 

                    Dictionary<int, Account> customerClient = new Dictionary<int, Account>();

                    var urlParameterList = new System.Collections.Specialized.NameValueCollection();
                    // An optional stage filter: with parameter 3 set, only orders in that stage
                    // are requested.
                    if (!string.IsNullOrEmpty(syncConfig.str_parameter3))
                        urlParameterList.Add("stage.id", syncConfig.str_parameter3);

                    // Only the date part of the last sync time is sent, so the filter asks for
                    // orders modified after the day before it, which keeps that whole day in.
                    if (maxModDate.HasValue)
                    {
                        urlParameterList.Add("modDate", $"gt:{maxModDate.Value.AddDays(-1).ToString("yyyy-MM-dd")}");
                    }
                    // The response's data list is the whole set of candidate orders for this run;
                    // when there is no previous sync time, no date filter is sent.
                    var orderList = IntegrationHelper.Instance(syncConfig).GetJson<CalraTo.Models.Response.Order.OrderList>("orders/", urlParameterList).data;

                    Log.Write($"Upsales orders found: {orderList.Count()}");

                    // Only compareResult.Added is used below; each entry becomes a new workorder
                    // and project.
                    CompareResult<workorder, Order> compareResult = Comparer.CompareList<workorder, Order>(workorderList, orderList);

                    CustomValueMap customValueMap = new CustomValueMap();
                    List<office> officeList = new List<office>();

                    // Reference data is loaded only when something will be imported, so a run with
                    // no new orders costs only the order fetch and the comparison.
                    if (compareResult.Added.Any())
                    {
                        articleList = db.article.ToList();
                        articleImportedLinkList = db.article_imported_link.Where(x => x.int_company == syncConfig.int_company).ToList();
                        importedArticleList = db.imported_article.Where(x => x.int_company == syncConfig.int_company).ToList();
                        metaList = db.meta_setting.ToList();

                        // The property id falls back to 0 when no article_unit property exists,
                        // which leaves the unit list empty and articleUnit null.
                        int articleUnitPropertyId = db.object_property.FirstOrDefault(x => x.str_name == "article_unit")?.id ?? 0;
                        articleUnitList = db.object_value.Where(x => x.int_property == articleUnitPropertyId).ToList();
                        // The unit named "st" (matched case-insensitively) is the default unit for
                        // order rows whose product has no linked article unit.
                        articleUnit = articleUnitList.FirstOrDefault(x => x.str_name.Equals("st", StringComparison.OrdinalIgnoreCase));

                        // Property rows are limited to the names in customfields, and values are
                        // then limited to those properties by id.
                        customValueMap.PropertyList = db.object_property.Where(x => customfields.Contains(x.str_name)).ToList();
                        customValueMap.ValueList = db.object_value.Where(x => customValueMap.PropertyIdList.Contains(x.int_property.Value)).ToList();
                        officeList = db.office.ToList();

                        // The apiKey parameter holds office aliases, one per line (CRLF or LF), as
                        // "OfficeName=alias1,alias2". Lines without '=' are ignored, and only the
                        // text before the second '=' is used. A name that repeats gets its aliases
                        // appended.
                        var officeAliastList = (System.Text.RegularExpressions.Regex.Split(apiKey, "\r?\n"));
                        // Example: the line "North=N1,N2" maps the office name "North" to the
                        // aliases "N1" and "N2", which GetOffice then looks for in the project
                        // type text.
                        foreach (var item in officeAliastList)
                        {
                            if (item.Contains('='))
                            {
                                var itemArray = item.Split('=');

                                string name = itemArray[0];
                                List<string> aliasList = itemArray[1].Split(',').ToList();

                                if (officeAliasDictionary.ContainsKey(name))
                                    officeAliasDictionary[name].AddRange(aliasList);
                                else
                                    officeAliasDictionary.Add(name, aliasList);
                            }
                        }
                    }
                    // Each added order is imported and saved on its own, so a failure part way
                    // through leaves the earlier orders in the database.
                    Log.Write($"Upsales new orders found: {compareResult.Added.Count()} ");

                    #region Import workorders
                    foreach (Order model in compareResult.Added)
                    {
                        // Fields the mapper fills from the order are partly overwritten by the
                        // explicit assignments below.
                        workorder workorder = Mapping.MapToDbObject(new workorder(), model);
                        project project = new project();
                        project.int_company = workorder.int_company = syncConfig.int_company;
                        // project0 is the last two digits of the current year as an integer; a
                        // year ending in 07 gives 7.
                        project.int_project0 = workorder.int_project0 = Convert.ToInt32(DateTime.Now.ToString("yy"));
                        // The project type custom field gives project1 from its leading number, so
                        // "12 Service" gives 12. project2 is the next free number in that series,
                        // read from the database, which already holds every project saved earlier
                        // in this loop.
                        project.int_project1 = workorder.int_project1 = ParseProject1(GetCustomValue(model.custom, CustomFieldType.ProjectType, DEFAULT_PROJECT1.ToString()), DEFAULT_PROJECT1);
                        project.int_project2 = workorder.int_project2 = GetNextProject2(db, settings, project.int_project0.Value, project.int_project1.Value);

                        // Both the project and the workorder build their project string from the
                        // same numbers and settings; it is used below as the folder name for the
                        // order's files.
                        project.SetProjectString(settings);
                        workorder.SetProjectString(settings);

                        // Nothing has been added to the context for a skipped order yet, so it
                        // leaves no rows behind.
                        if (workorder.int_project1 == DEFAULT_PROJECT1)
                        {
                            Log.Write("Could not parse out project1 from " + GetCustomValue(model.custom, CustomFieldType.ProjectType, DEFAULT_PROJECT1.ToString()));
                            continue;
                        }
                        Account client = null;
                        // Accounts are cached by client id for the run, so several orders of one
                        // client cost one account request. An id that returns no account is not
                        // cached and is asked for again on its next order.
                        if (model.client?.id != null)
                        {
                            if (customerClient.ContainsKey(model.client.id))
                            {
                                client = customerClient[model.client.id];
                            }
                            else
                            {
                                var clientUrlParameterList = new System.Collections.Specialized.NameValueCollection();
                                clientUrlParameterList.Add("id", model.client.id.ToString());

                                var clientList = IntegrationHelper.Instance(syncConfig).GetJson<CalraTo.Models.Response.Account.AccountList>("accounts/", clientUrlParameterList).data;
                                if (clientList.Count > 0)
                                {
                                    customerClient.Add(model.client.id, clientList.First());
                                    client = clientList.First();
                                }
                            }
                        }

                       

                        workorder.str_external_system = "Upsales";
                        project.time_created = workorder.time_created = DateTime.Now;
                        project.time_modified = workorder.time_modified = DateTime.Now;
                        // The project start comes from the OrderStart custom field and the workorder
                        // start from DateStart. Both fall back to today and keep only the date. A
                        // value that DateTime.Parse cannot read throws and aborts the whole run.
                        project.time_start = DateTime.Parse(GetCustomValue(model.custom, CustomFieldType.OrderStart, DateTime.Now.ToString())).Date;
                        // The configured salesman id is the manager of both records; the salesman
                        // further down is matched by the order user's name or email.
                        workorder.int_manager = project.int_manager = systemSalesmanId;
                        project.str_city = workorder.str_city = GetCustomValue(model.custom, CustomFieldType.City, string.Empty);
                        // Buyer name comes from the order's own client reference, while the phone
                        // needs the fetched account; each is empty when its source is missing.
                        project.str_buyername = workorder.str_buyername = model.client?.name?.Truncate(50) ?? string.Empty;
                        project.str_buyerphone = workorder.str_buyerphone = client?.phone?.Truncate(50) ?? string.Empty;
                        project.str_invoicemarking  = workorder.str_invoicemarking = GetCustomValue(model.custom, CustomFieldType.InvoiceMarking, string.Empty).Truncate(50);
                        // The office is found by matching office names, and then aliases, inside
                        // the project type text; it is null when nothing matches.
                        project.int_office = workorder.int_office = GetOffice(officeList, officeAliasDictionary, GetCustomValue(model.custom, CustomFieldType.ProjectType, string.Empty));
                        // The customer number is the client id as text, empty when the order has
                        // no client; it is the key for the imported_customer lookup below.
                        project.str_no = workorder.str_no = model.client?.id.ToString().Truncate(50) ?? string.Empty;
                        project.str_pricelist = workorder.str_pricelist = MetaSetting.GetSetting(metaList, "customer_default_pricelist", string.Empty);
                        project.int_debitmethod = 0;
                        workorder.int_status = 6;
                        // FirstOrDefault over ids yields 0 when no salesman has the order user's
                        // name or email.
                        workorder.int_salesman = db.salesman.Where(x => x.str_name == model.user.name || x.str_email == model.user.email).Select(x => x.id).FirstOrDefault();
                        workorder.str_contactperson = GetCustomValue(model.custom, CustomFieldType.ContactName, string.Empty).Truncate(50);
                        workorder.str_contactemail = GetCustomValue(model.custom, CustomFieldType.ContactEmail, string.Empty).Truncate(50);
                        workorder.str_contactphone = GetCustomValue(model.custom, CustomFieldType.ContactPhone, string.Empty).Truncate(50);
                        workorder.str_workingsite = GetCustomValue(model.custom, CustomFieldType.WorkingSite, string.Empty).Truncate(255);
                        workorder.int_ordertype = type2OrderId;
                        workorder.str_description = GetCustomValue(model.custom, CustomFieldType.WorkorderDescription, string.Empty);
                        workorder.time_start = DateTime.Parse(GetCustomValue(model.custom, CustomFieldType.DateStart, DateTime.Now.ToString())).Date;
                        // The comment is a fixed template of label lines, with one extra line when
                        // the SkiftB field is "1".
                        workorder.str_comment = GetWorkorderComment(model);
                        // FindValue and GetModelValue resolve each configured property against the
                        // order through the maps loaded above; text results are cut to 255
                        // characters.
                        workorder.int_custom1 = customValueMap.FindValue<Order>("upsales", "workorder_custom1", model);
                        workorder.int_custom2 = customValueMap.FindValue<Order>("upsales", "workorder_custom2", model);
                        workorder.int_custom3 = customValueMap.FindValue<Order>("upsales", "workorder_custom3", model);
                        workorder.int_custom4 = customValueMap.FindValue<Order>("upsales", "workorder_custom4", model);
                        workorder.int_custom5 = customValueMap.FindValue<Order>("upsales", "workorder_custom5", model);
                        workorder.int_custom6 = customValueMap.FindValue<Order>("upsales", "workorder_custom6", model);
                        workorder.int_custom7 = customValueMap.FindValue<Order>("upsales", "workorder_custom7", model);
                        workorder.int_custom8 = customValueMap.FindValue<Order>("upsales", "workorder_custom8", model);
                        workorder.int_custom9 = customValueMap.FindValue<Order>("upsales", "workorder_custom9", model);
                        workorder.str_customtext1 = customValueMap.GetModelValue<Order>("upsales", "workorder_customtext1", model)?.Truncate(255);
                        workorder.str_customtext2 = customValueMap.GetModelValue<Order>("upsales", "workorder_customtext2", model)?.Truncate(255);
                        workorder.str_customtext3 = customValueMap.GetModelValue<Order>("upsales", "workorder_customtext3", model)?.Truncate(255);
                        workorder.str_customtext4 = customValueMap.GetModelValue<Order>("upsales", "workorder_customtext4", model)?.Truncate(255);
                        workorder.str_customtext5 = customValueMap.GetModelValue<Order>("upsales", "workorder_customtext5", model)?.Truncate(255);
                        workorder.str_customtext6 = customValueMap.GetModelValue<Order>("upsales", "workorder_customtext6", model)?.Truncate(255);
                        workorder.str_customtext7 = customValueMap.GetModelValue<Order>("upsales", "workorder_customtext7", model)?.Truncate(255);
                        workorder.str_customtext8 = customValueMap.GetModelValue<Order>("upsales", "workorder_customtext8", model)?.Truncate(255);
                        workorder.str_customtext9 = customValueMap.GetModelValue<Order>("upsales", "workorder_customtext9", model)?.Truncate(255);
                        project.int_status = 1;
                        project.str_notes = GetProjectNotes(model);
                        project.str_comment = GetProjectComment(model);
                        // The project working site is the order description shortened to 50
                        // characters by TurncateDescription, which tries to keep a trailing number
                        // part.
                        project.str_workingsite = TurncateDescription(model.description);
                        project.int_custom1 = customValueMap.FindValue<Order>("upsales", "project_custom1", model);
                        project.int_custom2 = customValueMap.FindValue<Order>("upsales", "project_custom2", model);
                        project.int_custom3 = customValueMap.FindValue<Order>("upsales", "project_custom3", model);
                        project.int_custom4 = customValueMap.FindValue<Order>("upsales", "project_custom4", model);
                        project.int_custom5 = customValueMap.FindValue<Order>("upsales", "project_custom5", model);
                        project.int_custom6 = customValueMap.FindValue<Order>("upsales", "project_custom6", model);
                        project.int_custom7 = customValueMap.FindValue<Order>("upsales", "project_custom7", model);
                        project.int_custom8 = customValueMap.FindValue<Order>("upsales", "project_custom8", model);
                        project.int_custom9 = customValueMap.FindValue<Order>("upsales", "project_custom9", model);
                        project.str_customtext1 = customValueMap.GetModelValue<Order>("upsales", "project_customtext1", model)?.Truncate(255);
                        project.str_customtext2 = customValueMap.GetModelValue<Order>("upsales", "project_customtext2", model)?.Truncate(255);
                        project.str_customtext3 = customValueMap.GetModelValue<Order>("upsales", "project_customtext3", model)?.Truncate(255);
                        project.str_customtext4 = customValueMap.GetModelValue<Order>("upsales", "project_customtext4", model)?.Truncate(255);
                        project.str_customtext5 = customValueMap.GetModelValue<Order>("upsales", "project_customtext5", model)?.Truncate(255);
                        project.str_customtext6 = customValueMap.GetModelValue<Order>("upsales", "project_customtext6", model)?.Truncate(255);
                        project.str_customtext7 = customValueMap.GetModelValue<Order>("upsales", "project_customtext7", model)?.Truncate(255);
                        project.str_customtext8 = customValueMap.GetModelValue<Order>("upsales", "project_customtext8", model)?.Truncate(255);
                        project.str_customtext9 = customValueMap.GetModelValue<Order>("upsales", "project_customtext9", model)?.Truncate(255);
                        
                        // When a customer with the same number has been imported for this company,
                        // its identity and invoice fields replace those on both records.
                        if(!string.IsNullOrEmpty(workorder.str_no))
                        {
                            var importedCustomer = (from x in db.imported_customer where x.str_no == workorder.str_no && x.int_company == syncConfig.int_company select x).FirstOrDefault();
                            if (importedCustomer != null)
                            {
                                project.str_no = workorder.str_no = importedCustomer.str_no;
                                project.str_corporateno = workorder.str_corporateno = importedCustomer.str_corporateno;
                                project.str_assigner = workorder.str_assigner = importedCustomer.str_assigner;
                                project.str_invoice_address1 = workorder.str_invoice_address1 = importedCustomer.str_invoice_address1;
                                project.str_invoice_address2 = workorder.str_invoice_address2 = importedCustomer.str_invoice_address2;
                                project.str_invoice_city = workorder.str_invoice_city = importedCustomer.str_invoice_city;
                                project.str_invoice_email = workorder.str_invoice_email = importedCustomer.str_invoice_email;
                                project.str_invoice_fax = workorder.str_invoice_fax = importedCustomer.str_invoice_fax;
                                project.str_invoice_mobile = workorder.str_invoice_mobile = importedCustomer.str_invoice_mobile;
                                project.str_invoice_name = workorder.str_invoice_name = importedCustomer.str_invoice_name;
                                project.str_invoice_phone = workorder.str_invoice_phone = importedCustomer.str_invoice_phone;
                                project.str_invoice_postcode = workorder.str_invoice_postcode = importedCustomer.str_invoice_postcode?.Truncate(10);
                            }
                        }

                        workorderList.Add(workorder);
                        db.Entry(workorder).State = System.Data.Entity.EntityState.Added;
                        db.Entry(project).State = System.Data.Entity.EntityState.Added;
                        // Saving here assigns workorder.id and project.id, which the order rows,
                        // the projectview lookup and the sync record below all need.
                        db.SaveChanges();

                        // Each row is saved as a manual preinvoice line on the new workorder, with
                        // the order's date and the row's product, quantity, price and discount.
                        foreach (OrderRow orderRow in model.orderRow)
                        {
                            // A row is linked to a local article only through an
                            // article_imported_link whose imported article number equals the
                            // product id; without a link, article and importedArticle are null and
                            // defaults are used.
                            article_imported_link articleImportedLink = articleImportedLinkList.FirstOrDefault(x => x.str_imported_articleno == orderRow.productId.ToString() && x.int_company == syncConfig.int_company);

                            article article = articleImportedLink != null ? articleList.FirstOrDefault(x => x.id == articleImportedLink.int_article) : null;
                            
                            imported_article importedArticle = articleImportedLink != null ? importedArticleList.FirstOrDefault(x => x.int_company == articleImportedLink.int_company && x.str_no == articleImportedLink.str_imported_articleno) : null;

                            // Unit fallback: a linked article's unit number and its name from the
                            // unit list, else the "st" unit; buy price falls back to zero.
                            db.Entry(new preinvoice_line_manual()
                            {
                                int_workorder = workorder.id,
                                time_date = model.date,
                                str_article_no = orderRow.productId.ToString(),
                                str_name = orderRow.product.name,
                                dec_quantity = (decimal)orderRow.quantity,
                                int_unit = article?.int_unit ?? articleUnit?.int_no,
                                str_unit = article?.int_unit != null ? articleUnitList.FirstOrDefault(x => x.int_no == article.int_unit)?.str_name : articleUnit?.str_name,
                                dec_pricebuy = article?.dec_pricebuy ?? decimal.Zero,
                                dec_price = (decimal)orderRow.price,
                                time_created = DateTime.Now,
                                time_modified = DateTime.Now,
                                int_supplier = article?.int_supplier,
                                int_salesman = workorder.int_salesman,
                                dec_discount = (decimal)orderRow.discount,
                                int_exclude = 0,
                                int_flags = 0,
                                int_nocost = 0,
                                int_summaryextra = 0,
                                int_producttype = 2,
                                str_imported_articleno = importedArticle?.str_no ?? string.Empty,
                                str_imported_name = importedArticle?.str_name ?? string.Empty
                            }).State = System.Data.Entity.EntityState.Added;
                            db.SaveChanges();
                        }

                        // The projectview row for the saved project is read back to be serialized
                        // as the sync payload.
                        projectview projectview = db.projectview.FirstOrDefault(x => x.id == project.id);

                        StringBuilder elements = new StringBuilder();
                        // Each top-level element of the serialized view becomes one line. The
                        // xsi:nil attribute text is removed, and an element that then reads
                        // "<name/>" is rewritten to "<name></name>" (Substring(1, Length - 3)
                        // picks "name" out of it).
                        foreach (var element in XSerialization.Serialize(projectview).Root.Elements().ToList())
                        {
                            string remove = element.ToString().Replace(" xsi:nil=\"true\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" ", string.Empty);
                            if (remove.EndsWith("/>"))
                            {
                                remove = remove.Substring(0, remove.Length - 2) + "></" + remove.Substring(1, remove.Length - 3) + ">";
                            }
                            elements.AppendLine(remove);
                        }

                        // The salesman with username "system" owns the sync record; without one,
                        // the configured fallback id is used.
                        int salesmanId = db.salesman.FirstOrDefault(x => x.str_username == "system")?.id ?? systemSalesmanId;

                        // The record queues the project data for another system, with the new
                        // project id as the writeback id and zero attempts.
                        external_sync externalSync = new external_sync()
                        {
                            int_company = syncConfig.int_company,
                            str_data = elements.ToString(),
                            int_objecttype = 1,
                            int_task = 0,
                            time_created = DateTime.Now,
                            int_salesman = salesmanId,
                            int_writebackid = project.id.ToString(),
                            int_noretry = 0,
                            int_attempts = 0
                        };

                        db.Entry(externalSync).State = System.Data.Entity.EntityState.Added;
                        db.SaveChanges();

                        var queryParameterList = new List<string>();
                        // Two JSON filters, entity equal to "Order" and entityId equal to this
                        // order's id, select the files attached to this order.
                        queryParameterList.Add("q=" + JsonConvert.SerializeObject(new Query()
                        {
                            a = "entity",
                            c = "eq",
                            v = "Order"
                        }));
                        queryParameterList.Add("q=" + JsonConvert.SerializeObject(new Query()
                        {
                            a = "entityId",
                            c = "eq",
                            v = model.id
                        }));

                        var fileList = IntegrationHelper.Instance(syncConfig).GetPowerJson<CalraTo.Models.Response.File.FileList>("files/", queryParameterList).data;
                        Log.Write($"File count for upsales id {model.id}: {fileList.Count}");
                        // Files go to the project's "filer" folder on the file manager service. A
                        // file whose path already exists is neither downloaded nor uploaded, and
                        // the upload itself is sent with Overwrite false.
                        foreach (File file in fileList)
                        {
                            string directory = $"project/{project.str_project}/filer";
                            var fileExists = ValbeTra.IntegrationHelper.v1.IntegrationHelper.Instance(hostAddress, username, password).GetJson<bool>("FileManager/FileExists",
                                new FileExists()
                                {
                                    Path = $"{directory}/{file.filename}"
                                });
                            if (!fileExists)
                            {
                                var binaryFile = IntegrationHelper.Instance(syncConfig).DownloadData("resources/download/internal/", file.id);

                                ValbeTra.IntegrationHelper.v1.IntegrationHelper.Instance(hostAddress, username, password).UploadFiles<string>("FileManager/Upload",
                                    new List<UploadFile>()
                                    {
                                        new UploadFile()
                                        {
                                            Name = "file",
                                            Filename = file.filename,
                                            ContentType = file.mimetype,
                                            Stream = new MemoryStream(binaryFile)
                                        }
                                    },
                                    new Upload()
                                    {
                                        Path = $"project/{project.str_project}/filer",
                                        Overwrite = false
                                    });
                            }
                        }
                    }

                    // The sync time moves forward only when orders were imported, and it is set on
                    // a freshly read config row rather than on the syncConfig passed in.
                    if (compareResult.Added.Any())
                    {
                        var configNotModified = db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id);
                        configNotModified.time_sync = DateTime.Now;

                        db.SaveChanges();
                    }

                    #endregion
                }
                catch (Exception ex)
                {
                    // Pending, unsaved changes are dropped first, so the final SaveChanges stores
                    // only the error message; orders saved earlier stay, and time_sync keeps its
                    // old value.
                    db.DiscardPendingChanges();
                    var configNotModified = db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id);
                    configNotModified.str_syncerror = ex.Message;

                    Log.Write(ex.Message);
                    Log.Write(ex.StackTrace);

                    if (ex.InnerException != null)
                    {
                        Log.Write(ex.InnerException.Message);
                    }

                    db.SaveChanges();
                }
            }
        }

        /// <summary>
        /// Shortens a description to at most 50 characters while keeping a trailing part that
        /// starts at the last '-'. Shorter text returns unchanged. Example: a 70-character text
        /// ending in "-12" keeps its first 47 characters plus "-12". The character class holds the
        /// range from space to '0' plus the digits, so the tail may contain spaces, digits and the
        /// punctuation between space and '0'.
        /// </summary>
        public static string TurncateDescription(string description)
        {
            if (description.Length < 50)
                return description;

            int dash = description.LastIndexOf('-');
            if (dash == -1)
                return description.Truncate(50);

            string front = description.Substring(0, dash);
            string back = description.Substring(dash);

            if (!Regex.IsMatch(back, "^[ -0123456789]*$"))
                return description.Truncate(50);

            // Taking 50 minus the tail length from the front makes the result exactly 50
            // characters, with the tail at the end.
            return front.Substring(0, 50 - back.Length) + back;
        }

        /// <summary>
        /// Returns the id of the first office, in list order, whose name appears anywhere in the
        /// input, ignoring case. Failing that, it checks the aliases: the first alias found in the
        /// input whose key equals an office name (case-insensitive) wins. Otherwise it logs and
        /// returns null.
        /// </summary>
        private static int? GetOffice(List<office> officeList, Dictionary<string, List<string>> aliases, string input)
        {
            foreach (office office in officeList)
            {
                if (input.ToLower().IndexOf(office.str_name.ToLower()) > -1)
                {
                    return office.id;
                }
            }
            foreach (var key in aliases.Keys)
            {
                foreach (string value in aliases[key])
                {
                    if (input.ToLower().IndexOf(value.ToLower()) > -1)
                    {
                        // An alias whose key names no office is passed over, and the search goes
                        // on with the remaining aliases.
                        office office = officeList.FirstOrDefault(x => x.str_name.ToLower() == key.ToLower());
                        if (office != null)
                            return office.id;
                    }
                }
            }

            Log.Write($"Office for {input} not found");

            return null;
        }

        /// <summary>
        /// Returns one more than the highest project2 in the series, raised to the configured start
        /// value when that is higher. With max 41 and start value 100 it returns 100; with no
        /// projects in the series it returns 1, or the start value.
        /// </summary>
        private static int GetNextProject2(Entities db, List<meta_setting> settings, int project0, int project1)
        {
            int project2;

            string project_format_2_single_series = MetaSetting.GetSetting(settings, "project_format_2_single_series", "0");
            string project_format_0_length = MetaSetting.GetSetting(settings, "project_format_0_length", "0");
            string project_format_without_dash = MetaSetting.GetSetting(settings, "project_format_without_dash", "1");

            // && binds tighter than ||, so the series spans all years when single series is "1",
            // or when the year length is "0" and the dash setting is "1", which the default values
            // satisfy. Otherwise the series is per year and project1.
            if (project_format_2_single_series == "1" || project_format_0_length == "0" && project_format_without_dash == "1")
            {
                project2 = db.project.Where(x => x.int_project1 == project1).Max(x => x.int_project2) ?? 0;
            }
            else
            {
                project2 = db.project.Where(x => x.int_project0 == project0 && x.int_project1 == project1).Max(x => x.int_project2) ?? 0;
            }

            project2++;

            int minStartValue = Convert.ToInt32(MetaSetting.GetSetting(settings, "project_format_2_start_value", "0"));

            if (minStartValue > project2)
            {
                project2 = minStartValue;
            }

            return project2;
        }

        /// <summary>
        /// Reads the text before the first space as an integer: "12 Service" gives 12 and "12"
        /// gives 12. Anything that does not parse, such as "Service", gives intDefault.
        /// </summary>
        private static int ParseProject1(string input, int intDefault)
        {
            if (input.IndexOf(" ") > -1)
            {
                input = input.Substring(0, input.IndexOf(" "));
            }
            int value;
            if (int.TryParse(input, out value))
            {
                return value;
            }
            return intDefault;
        }

        /// <summary>
        /// Finds the first custom entry whose fieldId equals the enum's integer value; a missing
        /// entry or a null value gives strDefault.
        /// </summary>
        private static string GetCustomValue(List<Custom> modelList, CustomFieldType field, string strDefault)
        {

            int fieldId = (int) field;
            return modelList.FirstOrDefault(x => x.fieldId == fieldId)?.value ?? strDefault;
        }

        /// <summary>
        /// Builds the workorder comment as lines joined with Environment.NewLine. When SkiftB is
        /// "1", its line is followed by a NewLine entry, which the join turns into blank lines
        /// before the fixed label lines.
        /// </summary>
        private static string GetWorkorderComment(Order model)
        {
            var lines = new List<string>();
            string skiftB = GetCustomValue(model.custom, CustomFieldType.SkiftB, string.Empty);
            if (skiftB == "1")
            {
                lines.Add("Skift B möjlig");
                lines.Add(Environment.NewLine);
            }
            lines.Add("Tidssättning");
            lines.Add("Dagar:");
            lines.Add("Utresa:");
            lines.Add("Etablering:");
            lines.Add("Arbetsutförande:");
            lines.Add("Avetablering:");
            lines.Add("Återresa:");

            return string.Join(Environment.NewLine, lines.ToArray());
        }

        /// <summary>
        /// Returns an empty string when the invoice comment field is empty. Otherwise the leading
        /// NewLine entry makes the text start with blank lines before the label and the comment.
        /// </summary>
        private static string GetProjectComment(Order model)
        {
            var lines = new List<string>();

            string orderComment = GetCustomValue(model.custom, CustomFieldType.FakturaKommentar, string.Empty);
            if (!string.IsNullOrEmpty(orderComment))
            {
                lines.Add(Environment.NewLine);
                lines.Add($"Fakturakommentar:");
                lines.Add(orderComment);
            }

            return string.Join(Environment.NewLine, lines.ToArray());
        }

        /// <summary>
        /// Starts with the order notes, then adds one line for each filled-in field, and a fixed
        /// line for each flag field whose value is "1".
        /// </summary>
        private static string GetProjectNotes(Order model)
        {
            var lines = new List<string>();
            lines.Add(model.notes);

            string rotFastighet = GetCustomValue(model.custom, CustomFieldType.RotFastighet, string.Empty);
            string rotAmount = GetCustomValue(model.custom, CustomFieldType.RotPrice, string.Empty);
            string rotPersonNr = GetCustomValue(model.custom, CustomFieldType.RotPersonnummer, string.Empty);
            string omvandByggmoms = GetCustomValue(model.custom, CustomFieldType.OmvandByggmoms, string.Empty);
            string installationsInstruktion = GetCustomValue(model.custom, CustomFieldType.SkickaInstallationsprotokoll, string.Empty);
            string bv2Forkalkyl = GetCustomValue(model.custom, CustomFieldType.BV2Forkalkyl, string.Empty);

            if (!string.IsNullOrEmpty(rotFastighet))
            {
                lines.Add($"Fastighetsbeteckning: {rotFastighet}");
            }
            if (!string.IsNullOrEmpty(rotPersonNr))
            {
                lines.Add($"Personnummer: {rotPersonNr}");
            }
            if (!string.IsNullOrEmpty(rotAmount))
            {
                int rotAmountInt32;
                if (Int32.TryParse(rotAmount, out rotAmountInt32))
                {
                    // An amount that parses as an integer is regrouped with the de-DE culture, so
                    // "12345" becomes "12.345"; text that does not parse is written as it is.
                    rotAmount = rotAmountInt32.ToString("N0", CultureInfo.GetCultureInfo("de-DE"));
                }

                lines.Add($"Att betala efter ROT-avdrag: {rotAmount} kr");
            }
            if (omvandByggmoms == "1")
            {
                lines.Add($"Omvänd byggmoms.");
            }
            if (installationsInstruktion == "1")
            {
                lines.Add($"Skicka installationsprotokoll till kund.");
            }
            if (!string.IsNullOrEmpty(bv2Forkalkyl))
            {
                lines.Add($"BV2 Förkalkyl: {bv2Forkalkyl}");
            }

            return string.Join(Environment.NewLine, lines.ToArray());
        }
    }
}
