/*
 * Tests the invoice import without a server. A factory turns service charges into pre-invoice
 * lines and creates missing articles and units. A comparer keeps only new or changed lines against
 * stored ones. A validator reports charges whose contract id names no workorder, and an alarm
 * queues an email listing those errors. The first and last tests use a transient Effort database,
 * and the middle test works on plain lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using JalraTor.EntityFramework;
using Melroro.Also.ImportInvoices;
using Melroro.Also.ImportInvoices.Factories;
using Melroro.Also.ImportInvoices.Models.Also;
using Melroro.Also.ImportInvoices.Models.Melroro;
using Melroro.Also.ImportInvoices.Repositories;
using Newtonsoft.Json;
using Xunit;

namespace Melroro.Also.Tests
{
    public class ImportInvoicesTests
    {
        [Fact]
        public void Charges_BecomePreinvoiceLines_WithArticlesAndUnitsCreatedOnFirstUse()
        {
            // A transient Effort connection gives each test its own empty in-memory database.
            var db = new Entities(Effort.DbConnectionFactory.CreateTransient());
            // Units are object_value rows tied to this property by id, so the property is saved
            // first to get that id.
            db.object_property.Add(new object_property { str_name = "article_unit" });
            db.SaveChanges();
            var unitProperty = db.object_property.Single().id;
            // Unit number 4 is "st", which is the unit the existing LIC-1 article points at
            // through int_unit.
            db.object_value.Add(new object_value { int_property = unitProperty, int_no = 4, int_sort = 4, str_name = "st" });
            db.article.Add(new article { str_no = "LIC-1", str_name = "Office", dec_price = 99m, int_unit = 4 });
            db.SaveChanges();

            var articles = new ArticleRepository(db);
            var unitRepository = new UnitRepository(db);
            var units = unitRepository.ListAll().ToList();
            // The 3 and 7 show up below as int_type and int_category of an article the factory
            // creates.
            var factory = new PreinvoiceLineManualFactory(articles, new ArticleFactory(articles, unitRepository, units, 3, 7), unitRepository, units);
            var customer = JsonConvert.DeserializeObject<Customer>(@"{""CompanyName"":""Kund AB"",""BillingInterval"":""2/2024"",""Charges"":[
                {""ServiceName"":""Office"",""AccountId"":1,""MaterialNumber"":""LIC-1"",""BillableParameter"":""CSP licenses"",""ContractId"":""10"",
                 ""BillingStartDate"":""2024-02-01"",""CostsOfUnit"":60.5,""SalesPriceOfUnit"":80,""UDRCValue"":5},
                {""ServiceName"":""Backup"",""AccountId"":2,""MaterialNumber"":""STO-1"",""BillableParameter"":""Storage quota (GB)"",""ContractId"":""11"",
                 ""BillingStartDate"":""2024-02-01"",""CostsOfUnit"":0.5,""SalesPriceOfUnit"":0.75,""UDRCValue"":50.5}]}");

            // Rows are keyed by article number, and salesman id 5 becomes each row's int_salesman.
            var rows = customer.Charges.Select(factory.Create).Select(line => new Mapper().Map(line, new salesman { id = 5 }))
                .ToDictionary(row => row.str_article_no);

            var office = rows["LIC-1"];
            // For Office, contract "10" becomes workorder 10. The sales price is 0, the cost 60.5
            // becomes the buy price, and UDRCValue 5 becomes the quantity. The unit comes from the
            // existing article (4, "st"), and the end date is the last day of 2/2024.
            Assert.Equal(new object[] { 10, 0m, 60.5m, 5m, "st", 4, "2024-02-01", new DateTime(2024, 2, 29), 1, 1, 5 },
                new object[] { office.int_workorder, office.dec_price, office.dec_pricebuy, office.dec_quantity, office.str_unit, office.int_unit,
                    office.time_date, office.time_end, office.int_nocost, office.int_producttype, office.int_salesman });
            var backup = rows["STO-1"];
            // "Storage quota (GB)" has no matching unit, so a unit "GB" is created with the next
            // number, 5.
            Assert.Equal(new object[] { "GB", 5, 0.5m }, new object[] { backup.str_unit, backup.int_unit, backup.dec_pricebuy });
            var created = db.article.Single(a => a.str_no == "STO-1");
            // The new STO-1 article takes its price 0.75 from SalesPriceOfUnit, the new unit 5,
            // and the type and category passed to the factory.
            Assert.Equal(new object[] { 0.75m, 5, 3, 7, 2 }, new object[] { created.dec_price, created.int_unit, created.int_type, created.int_category, created.int_producttype });
            Assert.Equal(new[] { "st", "GB" }, db.object_value.OrderBy(v => v.int_no).Select(v => v.str_name).ToArray());
        }

        [Fact]
        public void ValidatorAndComparer_KeepNewAndChangedLines_AndReportUnknownWorkorders()
        {
            // Workorder 12 is split from 11, which lets a stored line on 12 count as the same line
            // as a new one on 11.
            var workorders = new List<workorder> { new workorder { id = 10 }, new workorder { id = 11 }, new workorder { id = 12, int_splitreference = 11 } };
            var start = new DateTime(2024, 2, 1);
            var end = new DateTime(2024, 2, 29);
            var stored = new List<preinvoice_line_manual>
            {
                new preinvoice_line_manual { int_workorder = 10, time_start = start, time_end = end, time_created = start, str_article_no = "A", str_name = "Office" },
                new preinvoice_line_manual { int_workorder = 12, time_start = start, time_end = end, time_created = start, str_article_no = "B", str_name = "Backup" }
            };
            Func<int, string, string, DateTime, PreinvoiceLineManual> line = (workorder, articleNo, name, lineEnd) => new PreinvoiceLineManual
                { WorkorderId = workorder, ArticleNo = articleNo, Name = name, Start = start, End = lineEnd, Created = start };
            var unchanged = line(10, "A", "Office", end);
            var changed = line(10, "A", "Office", end.AddDays(-1));
            var storedOnSplit = line(11, "B", "Backup", end);
            var fresh = line(11, "C", "Mail", end);
            var unknown = line(99, "D", "Teams", end);

            // The unchanged line matches a stored one and is dropped. The changed line ends a day
            // early and is kept. The Backup line on 11 matches the stored line on split 12 and is
            // dropped. Fresh is kept, and workorder 99 is unknown and dropped.
            var diff = new Comparer(stored, workorders).Compare(new[] { unchanged, changed, storedOnSplit, fresh, unknown });
            // Contract "99" is not a workorder id, so only the Teams charge is reported.
            var errors = new WorkorderValidator(workorders).Validate(new[]
            {
                new Customer { CompanyName = "Kund AB", BillingInterval = "2/2024", Charges = new[]
                {
                    new Charge { AccountId = 1, ContractId = "10", ServiceName = "Office" },
                    new Charge { AccountId = 2, ContractId = "99", ServiceName = "Teams" }
                } }
            });

            Assert.Equal(new[] { changed, fresh }, diff);
            var error = Assert.Single(errors);
            Assert.Equal(new[] { "Kund AB", "Teams" }, new[] { error.Company, error.ServiceName });
        }

        [Fact]
        public void MissingWorkorderAlarm_QueuesAFinishedEmailWithTheTableAndTheLogo()
        {
            var db = new Entities(Effort.DbConnectionFactory.CreateTransient());
            // Loaded in the program by ProjNET and MimeKit; Mono's mscorlib has System.Span too.
            System.Reflection.Assembly.Load("System.Memory");

            // The alarm writes the email, its attachment and its receiver as rows in the given
            // database.
            new MissingWorkorderAlarm(new[] { "ekonomi@kund.se" }).CreateEmailWithErrors(
                new List<WorkorderValidationError> { new WorkorderValidationError { Company = "Kund AB", ServiceName = "Teams" } }, db);

            var email = db.email_log.Single();
            // The draft state is false, so the email is stored finished.
            Assert.False(email.int_draft_state);
            Assert.Contains("<td>Kund AB</td>", email.str_html);
            Assert.Contains("Kund AB\tTeams", email.str_text);
            Assert.Equal("cid:melroro_logga", db.email_log_attachment.Single(a => a.int_email_log_id == email.id).str_cid);
            var receiver = db.email_log_receiver.Single();
            // The receiver has status 0 and type 0 and links to the email by its id.
            Assert.Equal(new object[] { email.id, 0, 0, "ekonomi@kund.se" },
                new object[] { receiver.int_email_log_id, receiver.int_status, receiver.int_receiver_type, receiver.str_receiver });
        }
    }
}
