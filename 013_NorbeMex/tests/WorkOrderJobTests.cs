/*
 * Runs the import and export job classes against an in-memory Effort database and one
 * LocalHttpServer. Fixed paths for attachments, the token and the file manager get literal
 * answers. Any other path is looked up in answers and wrapped in an envelope with Status 0, and a
 * path with no entry makes the handler throw, which the server returns as a 500. Each test seeds
 * rows and answers, adds a config row with Config, and calls Run, which puts the test's context
 * into the job, runs it and fails if the job recorded a sync error. The during hook lets a test
 * change data in the middle of a run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using JalraTor.EntityFramework;
using Newtonsoft.Json;
using TestSupport;
using Xunit;

namespace NorbeMex.Tests
{
    /// <summary>
    /// The import (207) and export (212) run on an in-memory database against one local listener
    /// that answers both the Cityworks-style API and the file API.
    /// </summary>
    public class WorkOrderJobTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so each test starts on an empty transient
        /// database.
        /// </summary>
        private readonly Entities db = new Entities(Effort.DbConnectionFactory.CreateTransient());
        /// <summary>
        /// Defaults every run needs; tests add or replace entries, such as WorkOrder/ByIds, before
        /// calling Run.
        /// </summary>
        private readonly Dictionary<string, object> answers = new Dictionary<string, object>
        {
            ["/Authentication/Authenticate"] = new { Token = "tok", Expires = DateTime.Now.AddHours(1) },
            ["/Authentication/Domains"] = new[] { new { DomainId = 3 } },
            ["/Ams/WorkOrder/Search"] = new[] { "W0", "W1", "W2", "W3" },
            ["/Ams/WorkOrder/InstructionsByWorkOrderIds"] = new Dictionary<string, string> { { "W1", "Klipp gräset" } },
            ["/Ams/ServiceRequest/Search"] = new int[0],
            ["/Ams/Employee/All"] = new[] { new { EmployeeSid = 7, FirstName = "Eva", LastName = "Berg", FullName = "Berg, Eva", Email = (string)null, WorkPhone = "08-1" } },
            ["/Ams/Comment/ByActivityIds"] = new Dictionary<string, object>(),
            ["/Ams/Attachments/WorkOrderAttachments"] = new object[0],
        };
        /// <summary>
        /// Serialized as a JSON array whenever UpdatedFiles is requested, so the entries added
        /// before Run are what the export sees.
        /// </summary>
        public readonly List<string> UpdatedFiles = new List<string>();
        private readonly LocalHttpServer server;
        /// <summary>
        /// Called with each request before it is answered, on the server's thread.
        /// </summary>
        private Action<LocalHttpServer.Request> during;

        public WorkOrderJobTests()
        {
            server = new LocalHttpServer(r =>
            {
                // The hook runs before the switch so it sees every request, fixed paths included.
                during?.Invoke(r);
                switch (r.Path)
                {
                    case "/Ams/Attachments/DownloadWorkOrderAttachment": return new byte[] { 1, 2 };
                    case "/Ams/Attachments/AddWorkOrderAttachment": return LocalHttpServer.Text("{\"Status\":0}");
                    case "/Authentication/token": return LocalHttpServer.Text("{\"access_token\":\"a\",\"token_type\":\"Bearer\",\"expires_in\":3600}");
                    // "false" means no file exists yet, so the import test expects each attachment
                    // to be uploaded.
                    case "/FileManager/FileExists": return LocalHttpServer.Text("false");
                    case "/FileManager/Upload": return LocalHttpServer.Text("\"ok\"");
                    case "/FileManager/UpdatedFiles": return LocalHttpServer.Text(JsonConvert.SerializeObject(UpdatedFiles));
                    case "/FileManager/Download": return new byte[] { 9 };
                }
                // The thrown "404 ..." text comes back in a 500 body, and Run's failure message
                // lists every requested path.
                return answers.TryGetValue(r.Path, out object value)
                    ? LocalHttpServer.Text(JsonConvert.SerializeObject(new { Value = value, Status = 0 })) : throw new Exception("404 " + r.Path);
            });
        }

        public void Dispose()
        {
            server.Dispose();
            db.Dispose();
        }

        /// <summary>
        /// The id equals the resource type, giving each test one config row. Both base URLs point
        /// at the same server, parameter1 without and parameter4 with the trailing '/'. The import
        /// test expects asset group "PARK" to land on project P-1 from the parameter7 pairs, so
        /// that match ignores case. It also expects order type 4 and debit method 2, the values of
        /// parameter10 and parameter13.
        /// </summary>
        private external_sync_config Config(int resourceType)
        {
            var config = new external_sync_config
            {
                id = resourceType, int_company = 3, int_resourcetype = resourceType, str_parameter1 = server.Url.TrimEnd('/'),
                str_parameter2 = "cw" + resourceType, str_parameter3 = "pw", str_parameter4 = server.Url, str_parameter5 = "vb", str_parameter6 = "pw",
                str_parameter7 = "Park=P-1;Gata=P-2", str_parameter9 = "OPEN", str_parameter10 = "4", str_parameter11 = "1", str_parameter13 = "2",
            };
            db.external_sync_config.Add(config);
            return config;
        }

        private void Run(Type job, external_sync_config config)
        {
            // Saving first gives the config and the seeded rows their ids before the job reads
            // them.
            db.SaveChanges();
            object instance = Activator.CreateInstance(job, "dsn", config);
            // The job's private _db field is replaced after construction, so Run works on the
            // test's in-memory data.
            job.GetField("_db", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(instance, db);
            job.GetMethod("Run", Type.EmptyTypes).Invoke(instance, null);
            // A non-null str_syncerror fails the test, showing that error and the paths of all
            // requests made.
            Assert.True(config.str_syncerror == null, config.str_syncerror + " " + string.Join(",", server.Requests.Select(x => x.Path)));
        }

        [Fact]
        public void ImportCreatesNewWorkOrdersOfMappedAssetGroupsWithTheirFilesAndNewComments()
        {
            var config = Config(207);
            // The project numbers 24, 1 and 9 are expected on the new work order, copied from this
            // P-1 project.
            db.project.Add(new project { int_project0 = 24, int_project1 = 1, int_project2 = 9, str_project = "P-1", str_invoice_name = "Parkförvaltningen" });
            // W0 is already imported, so it is not created again, yet its attachment and comment
            // are still handled.
            var existing = db.workorder.Add(new workorder { str_external_reference = "W0", str_external_system = "Cityworks" });
            db.salesman.Add(new salesman { str_name = "System" });
            // Traced: W0 exists, W1 is OPEN with "PARK" mapped case-insensitively to P-1, W2 is
            // CLOSED, and W3's "Skog" has no mapping, so only W1 becomes a new work order.
            answers["/Ams/WorkOrder/ByIds"] = new object[]
            {
                new { WorkOrderId = "W0", Status = "OPEN", AssetGroup = "Park" },
                new { WorkOrderId = "W1", Status = "OPEN", AssetGroup = "PARK", Location = "Stadsparken", WOAddress = "Parkvägen 1", RequestedBySid = 7,
                      WOXCoordinate = 153500.0, WOYCoordinate = 6580000.0, ProjStartDate = new DateTime(2024, 5, 2, 8, 0, 0), Shop = "Verkstad" },
                new { WorkOrderId = "W2", Status = "CLOSED", AssetGroup = "Park" },
                new { WorkOrderId = "W3", Status = "OPEN", AssetGroup = "Skog", WOXCoordinate = -9999.0, WOYCoordinate = -9999.0 },
            };
            // One attachment for the new W1 and one for the existing W0 give the two uploads
            // checked below, in that order.
            answers["/Ams/Attachments/WorkOrderAttachments"] = new[]
            {
                new { Id = 10, WorkOrderId = "W1", Attachment = "a.pdf", DateTimeAttached = DateTime.Now },
                new { Id = 11, WorkOrderId = "W0", Attachment = "c.pdf", DateTimeAttached = DateTime.Now },
            };
            // AuthorSid 7 is the one employee in the answers; no salesman yet has that employee's
            // name, so one is expected to be created.
            answers["/Ams/Comment/ByActivityIds"] = new Dictionary<string, object>
            {
                ["W0"] = new[] { new { CommentId = 5, ActivityId = "W0", AuthorSid = 7, Comments = "Hej", DateCreated = new DateTime(2024, 5, 3, 9, 0, 0) } },
            };

            Run(typeof(NorbeMex.Import.WorkOrder), config);

            Assert.NotNull(config.time_sync);
            var created = db.workorder.Where(x => x.id != existing.id).ToList();
            var wo = Assert.Single(created);
            Assert.Equal(("W1", "Cityworks", 3, 6, "P-1"), (wo.str_external_reference, wo.str_external_system, wo.int_company, wo.int_status, wo.str_project));
            Assert.Equal((24, 1, 9, 4, 2), (wo.int_project0, wo.int_project1, wo.int_project2, wo.int_ordertype, wo.int_debitmethod));
            // The contact person is expected as first name then last name, not the FullName value,
            // and the phone as WorkPhone.
            Assert.Equal(("Eva Berg", "08-1", "Parkvägen 1", "Verkstad"), (wo.str_contactperson, wo.str_contactphone, wo.str_workingsite, wo.str_invoicemarking_separate));
            // The description joins Location and the instruction with a line break.
            Assert.Equal("Stadsparken" + Environment.NewLine + "Klipp gräset", wo.str_description);
            // Only the date of ProjStartDate is kept, and its hour is dropped.
            Assert.Equal(new DateTime(2024, 5, 2), wo.time_start);
            // SWEREF 99 16 30 N 6580000 E 153500 is 59.335098 N 16.561494 E (reference values from PROJ).
            Assert.Equal(59.335098m, Math.Round(wo.dec_latitude.Value, 6));
            Assert.Equal(16.561494m, Math.Round(wo.dec_longitude.Value, 6));

            var uploads = server.Requests.Where(r => r.Path == "/FileManager/Upload").ToList();
            Assert.Equal(2, uploads.Count);
            // Compared ignoring case because the escaped slash may be "%2f" or "%2F".
            Assert.Contains($"workorder%2f{wo.id}%2ffiler", uploads[0].Query, StringComparison.OrdinalIgnoreCase);
            Assert.Contains("filename=\"a.pdf\"", uploads[0].Body);
            Assert.Contains($"workorder%2f{existing.id}%2ffiler", uploads[1].Query, StringComparison.OrdinalIgnoreCase);

            // The comment's author had no salesman yet: one is created for it.
            var comment = db.comment.Single();
            var author = db.salesman.Single(x => x.str_name == "Eva Berg");
            // The comment goes on the existing work order, by the newly created salesman, with
            // type 8.
            Assert.Equal((existing.id, "Hej", author.id, 8), (comment.int_reference.Value, comment.str_comment, comment.int_salesman.Value, comment.int_type.Value));
        }

        [Fact]
        public void ExportSendsStatusesCommentsAndNewFilesOfChangedWorkOrders()
        {
            // With the last sync a day back, work orders modified now count as changed.
            var config = Config(212);
            config.time_sync = DateTime.Now.AddDays(-1);
            var manager = db.salesman.Add(new salesman { str_name = "Eva Berg" });
            db.SaveChanges();
            // Each order is modified now and managed by the seeded salesman, whose name matches
            // employee 7's first and last name.
            Func<string, int, workorder> order = (reference, status) => db.workorder.Add(new workorder
            {
                str_external_reference = reference, str_external_system = "Cityworks", int_status = status, time_modified = DateTime.Now, int_manager = manager.id,
            });
            // Traced: E1 with status 0 is expected as "PÅGÅR" and E2 with status 2 as "KLAR"; E3
            // (status 5) and E4 (status 6, absent from ByIds) get no update.
            var ongoing = order("E1", 0);
            var completed = order("E2", 2);
            completed.time_status0 = new DateTime(2024, 6, 3);
            completed.time_status2 = new DateTime(2024, 6, 9);
            order("E3", 5);
            order("E4", 6);
            // Saving first gives the work orders the ids that the time report and comment refer
            // to.
            db.SaveChanges();
            // This time report's date, not time_status0, is expected as E2's actual start, and
            // time_status2 as its finish.
            db.timereport.Add(new timereport { int_workorder = completed.id, time_date = new DateTime(2024, 6, 1) });
            // Expected to be sent prefixed with its author's name and a colon.
            var note = db.comment.Add(new comment { int_reference = ongoing.id, int_type = 8, int_salesman = manager.id, str_comment = "Klart", time_date = DateTime.Now });
            answers["/Ams/WorkOrder/ByIds"] = new[] { new { WorkOrderId = "E1" }, new { WorkOrderId = "E2" }, new { WorkOrderId = "E3" } };
            answers["/Ams/Attachments/WorkOrderAttachments"] = new[] { new { Id = 1, WorkOrderId = "E1", Attachment = "gammal.pdf" } };
            answers["/Ams/WorkOrder/Update"] = new { };
            // The DateCreated returned here is expected to replace the local comment's time_date.
            answers["/Ams/Comment/Add"] = new { CommentId = 9, DateCreated = new DateTime(2024, 6, 10, 12, 0, 0) };
            // gammal.pdf is already an attachment of E1, so of these two files only ny.pdf is
            // uploaded.
            UpdatedFiles.Add($"workorder\\{ongoing.id}\\filer\\gammal.pdf");
            UpdatedFiles.Add($"workorder\\{ongoing.id}\\filer\\ny.pdf");

            Run(typeof(NorbeMex.Export.WorkOrder), config);

            var updates = server.Requests.Where(r => r.Path == "/Ams/WorkOrder/Update")
                .Select(r => JsonConvert.DeserializeObject<NorbeMex.Models.Request.Ams.WorkOrder.UpdateStatus>(r.Form["data"])).ToList();
            // E1 is listed both as changed and as having a new comment, so its update may go twice.
            Assert.Equal(new[] { ("E1", "PÅGÅR", 7), ("E2", "KLAR", 7) }, updates.Select(u => (u.WorkOrderId, u.Status, u.SupervisorSid.Value)).Distinct());
            Assert.Equal((new DateTime(2024, 6, 1), new DateTime(2024, 6, 9)), (updates[1].ActualStartDate.Value, updates[1].ActualFinishDate.Value));

            var sent = server.Requests.Single(r => r.Path == "/Ams/Comment/Add");
            Assert.Equal(("E1", "Eva Berg: Klart"), (JsonConvert.DeserializeAnonymousType(sent.Form["data"], new { ActivityId = "", Comments = "" }) is var c ? (c.ActivityId, c.Comments) : default));
            Assert.Equal(new DateTime(2024, 6, 10, 12, 0, 0), db.comment.Single().time_date);

            var upload = server.Requests.Single(r => r.Path == "/Ams/Attachments/AddWorkOrderAttachment");
            Assert.Contains("filename=\"ny.pdf\"", upload.Body);
            // The attachment upload carries the token in its query string, since its body is
            // multipart.
            Assert.Equal("tok", System.Web.HttpUtility.ParseQueryString(upload.Query)["token"]);
            // The sync time moves up to the time of the run.
            Assert.True(config.time_sync > DateTime.Now.AddMinutes(-1));
        }

        [Fact]
        public void ExportSendsAWorkOrderChangedWhileItRanOnTheNextRun()
        {
            var config = Config(212);
            config.time_sync = DateTime.Now.AddDays(-1);
            // E1 is changed since the last sync; E2 was last modified before it, so the first run
            // skips E2.
            db.workorder.Add(new workorder { str_external_reference = "E1", str_external_system = "Cityworks", int_status = 0, time_modified = DateTime.Now });
            var later = db.workorder.Add(new workorder { str_external_reference = "E2", str_external_system = "Cityworks", int_status = 0, time_modified = DateTime.Now.AddDays(-2) });
            answers["/Ams/WorkOrder/ByIds"] = new[] { new { WorkOrderId = "E1" }, new { WorkOrderId = "E2" } };
            answers["/Ams/WorkOrder/Update"] = new { };
            // During the first run's update, the hook clears itself so that it fires only once,
            // then marks E2 as modified now.
            during = r =>
            {
                if (r.Path != "/Ams/WorkOrder/Update") return;
                during = null;
                later.time_modified = DateTime.Now;
                db.SaveChanges();
            };

            Run(typeof(NorbeMex.Export.WorkOrder), config);
            Run(typeof(NorbeMex.Export.WorkOrder), config);

            var updates = server.Requests.Where(r => r.Path == "/Ams/WorkOrder/Update")
                .Select(r => JsonConvert.DeserializeObject<NorbeMex.Models.Request.Ams.WorkOrder.UpdateStatus>(r.Form["data"]).WorkOrderId);
            // The second run must send E2, changed mid-run, and must not resend E1, so the stored
            // sync time has to fall after E1's change but not after E2's.
            Assert.Equal(new[] { "E1", "E2" }, updates);
        }

        [Fact]
        public void ExportDoesNotSendACommentCityworksAlreadyHas()
        {
            // No time_sync is set, and the work order has no time_modified.
            var config = Config(212);
            var order = db.workorder.Add(new workorder { str_external_reference = "E1", str_external_system = "Cityworks", int_status = 0 });
            db.SaveChanges();
            db.comment.Add(new comment { int_reference = order.id, int_type = 8, str_comment = "Klart", time_date = new DateTime(2024, 6, 10, 12, 0, 0) });
            answers["/Ams/WorkOrder/ByIds"] = new[] { new { WorkOrderId = "E1" } };
            // The remote comment has the same text and creation time as the local one.
            answers["/Ams/Comment/ByActivityIds"] = new Dictionary<string, object>
            {
                ["E1"] = new[] { new { CommentId = 9, ActivityId = "E1", Comments = "Klart", DateCreated = new DateTime(2024, 6, 10, 12, 0, 0) } },
            };
            answers["/Ams/Comment/Add"] = new { CommentId = 10, DateCreated = DateTime.Now };

            Run(typeof(NorbeMex.Export.WorkOrder), config);

            // A matching remote comment keeps the export from sending the local one again.
            Assert.DoesNotContain(server.Requests, r => r.Path == "/Ams/Comment/Add");
        }
    }
}
