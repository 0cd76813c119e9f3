/*
 * Tests for the Vallera import and export jobs, run against fakes on the local machine. The shared
 * Servers fixture starts a WCF host around one FakeVallera instance and an HTTP listener that
 * answers the file API's token, existence, upload, listing and download paths. Each test seeds a
 * transient in-memory Entities context and builds a job through Job<T>, which swaps the job's
 * private context for the test's own. The test then runs the job and checks the work orders it
 * wrote and the requests FakeVallera recorded. Because the fixture is shared, the test constructor
 * resets the fake and clears the recorded requests first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.ServiceModel;
using System.Threading.Tasks;
using IxneTor.Vallera;
using JalraTor.EntityFramework;
using Newtonsoft.Json;
using TestSupport;
using Xunit;

namespace IxneTor.Tests
{
    /// <summary>
    /// The import (217) and export (218) run on an in-memory database against a WCF host on
    /// 127.0.0.1 that implements the proxy's own service contract over basicHttpBinding, and a
    /// local listener for the file API. The client is built from the endpoint in App.config.
    /// </summary>
    public class ValleraJobTests : IClassFixture<ValleraJobTests.Servers>, IDisposable
    {
        /// <summary>
        /// The SOAP host and the file API, shared by the tests. Under the test host on Mono a WCF
        /// configuration read that follows a file upload finds no endpoints (a plain exe is not
        /// affected), so the export's shared client is built here, before any test uploads.
        /// </summary>
        public sealed class Servers : IDisposable
        {
            public readonly FakeVallera Vallera = new FakeVallera();
            /// <summary>
            /// Served as JSON by the UpdatedFiles path. The list is serialized when each request
            /// arrives, so paths a test adds after startup are returned.
            /// </summary>
            public readonly List<string> UpdatedFiles = new List<string>();
            public readonly ServiceHost Host;
            public readonly LocalHttpServer Files;
            public readonly string ValleraUrl;

            public Servers()
            {
                // An empty relative address in the endpoint below makes the service answer at this
                // URL itself, which the configs pass as str_parameter1.
                ValleraUrl = $"http://127.0.0.1:{LocalHttpServer.FreePort()}/vallera";
                // Hosting a ready instance rather than a type needs the InstanceContextMode.Single
                // behavior declared on FakeVallera.
                Host = new ServiceHost(Vallera, new Uri(ValleraUrl));
                // Raises the limit on received messages to 1 << 20 = 1,048,576 bytes, above
                // basicHttpBinding's default of 65,536.
                Host.AddServiceEndpoint(typeof(ExternalServiceCatalogue), new BasicHttpBinding { MaxReceivedMessageSize = 1 << 20 }, "");
                Host.Open();
                Files = new LocalHttpServer(r =>
                {
                    switch (r.Path)
                    {
                        case "/Authentication/token": return LocalHttpServer.Text("{\"access_token\":\"a\",\"token_type\":\"Bearer\",\"expires_in\":3600}");
                        // The fake answers false to every existence check.
                        case "/FileManager/FileExists": return LocalHttpServer.Text("false");
                        case "/FileManager/Upload": return LocalHttpServer.Text("\"ok\"");
                        case "/FileManager/UpdatedFiles": return LocalHttpServer.Text(JsonConvert.SerializeObject(UpdatedFiles));
                        case "/FileManager/Download": return new byte[] { 7, 7, 7 };
                        default: return null;
                    }
                });
                // Calls the static Instance method of IntegrationHelper through reflection,
                // passing the same URL and credentials the export configs carry.
                typeof(SyncHandler).Assembly.GetType("IxneTor.IntegrationHelper").GetMethod("Instance").Invoke(null, new object[] { ValleraUrl, "u", "p" });
            }

            public void Dispose()
            {
                Host.Close();
                Files.Dispose();
            }
        }

        /// <summary>
        /// Copies of the fixture's members, taken once per test instance.
        /// </summary>
        private readonly FakeVallera vallera;
        private readonly string valleraUrl;
        private readonly LocalHttpServer files;
        private readonly List<string> UpdatedFiles;
        /// <summary>
        /// A transient Effort connection gives every test instance its own empty database, disposed
        /// in Dispose.
        /// </summary>
        private readonly Entities db = new Entities(Effort.DbConnectionFactory.CreateTransient());

        /// <summary>
        /// xUnit builds a new instance for every test but shares one Servers. Resetting the fake
        /// and clearing the request log and file list stops one test's data from leaking into the
        /// next.
        /// </summary>
        public ValleraJobTests(Servers servers)
        {
            vallera = servers.Vallera;
            vallera.Reset();
            valleraUrl = servers.ValleraUrl;
            files = servers.Files;
            files.Requests.Clear();
            UpdatedFiles = servers.UpdatedFiles;
            UpdatedFiles.Clear();
        }

        public void Dispose()
        {
            db.Dispose();
        }

        /// <summary>
        /// Creates the job through its constructor, public or not, with the arguments ("dsn",
        /// config). It then overwrites the private _db field so the job reads and writes the test's
        /// in-memory context. The field is set after construction, so it replaces whatever the
        /// constructor stored.
        /// </summary>
        private static T Job<T>(external_sync_config config, Entities db)
        {
            var job = (T)Activator.CreateInstance(typeof(T), BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance, null, new object[] { "dsn", config }, null);
            typeof(T).GetField("_db", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(job, db);
            return job;
        }

        /// <summary>
        /// One planned assignment as the list call returns it. The trailing space in the project
        /// code and the hyphen in PayeeCode let the import test check matching against "P-100" and
        /// "5566778899". ResourceCode R7 and AdministratorCode A1 match the salesman parameters the
        /// tests seed.
        /// </summary>
        private static AssignmentListAssignment07491 ListItem(string code, string group) => new AssignmentListAssignment07491
        {
            Code = code, Id = "id-" + code, AssignmentType = AssignmentType.ErrorReport, ResourceGroupCode = group, ResourceCode = "R7",
            AdministratorCode = "A1", ModuleCaption = "Felanmälan", Caption = "Läckande kran", Description = "I köket",
            Date = new DateTime(2024, 3, 4, 10, 30, 0), DueDate = new DateTime(2024, 3, 20), PayeeCode = "556677-8899",
            NotifierCaption = "Anna Ek", NotifierCurrentPhoneNumber = "070-1", CategoryCaption = "Akut",
            Project = new Project07491 { Code = "P-100 ", Caption = "Storgatan 1" },
            Rows = new[] { new AssignmentRow07491 { Caption = "Byt packning" } },
        };

        [Fact]
        public void ImportCreatesAWorkOrderForEachNewPlannedAssignmentOfTheConfiguredGroups()
        {
            // Of three items, 18-2 already has a work order and 18-3 belongs to group RG9, which
            // is not in str_parameter7. Only 18-1 should become a new work order.
            vallera.Assignments = new[] { ListItem("18-1", "RG1"), ListItem("18-2", "RG1"), ListItem("18-3", "RG9") };
            // Every detail lookup succeeds. NotifierReference comes back in the expected
            // description after the contact-person line.
            vallera.Details = code => new Assignment { Code = code, AssignmentType = AssignmentType.ErrorReport, NotifierReference = "Bo 070-2" };
            vallera.Documents = new[] { new Document { Caption = "Foto", Path = "foto.jpg", File = new byte[] { 1, 2, 3 } } };
            var config = new external_sync_config
            {
                id = 1, int_company = 3, int_resourcetype = 217, str_parameter1 = valleraUrl, str_parameter2 = "u", str_parameter3 = "p",
                str_parameter4 = "2", str_parameter5 = "C1", str_parameter6 = "1053", str_parameter7 = "rg1, RG2", str_parameter13 = "",
                str_parameter10 = files.Url + "nowhere/", str_parameter11 = "fu", str_parameter12 = "fp",
            };
            db.external_sync_config.Add(config);
            // Stored without the trailing space, so matching is expected to trim the assignment's
            // project code.
            db.project.Add(new project { int_project0 = 24, int_project1 = 5, int_project2 = 1, str_project = "P-100" });
            db.workorder.Add(new workorder { str_external_reference = "18-2", str_external_system = "Vallera" });
            // The corporate number has no hyphen, unlike PayeeCode. The customer's number and
            // invoice name are expected on the work order.
            db.imported_customer.Add(new imported_customer { int_company = 3, str_corporateno = "5566778899", str_no = "K1", str_invoice_name = "Bostadsbolaget i Storstaden AB" });
            var ordertype = db.object_property.Add(new object_property { str_name = "workorder_ordertype" });
            db.SaveChanges();
            // Maps ModuleCaption "Felanmälan" to order type 4, which the assertions expect in
            // int_ordertype.
            db.object_value.Add(new object_value { int_property = ordertype.id, int_no = 4, str_name = "Felanmälan", str_xmldata = "<mapping><vallera property=\"ModuleCaption\" value=\"Felanmälan\" /></mapping>" });
            // Matched through its valleraId parameter to ResourceCode R7, giving int_manager. The
            // next salesman matches AdministratorCode A1 and gives int_salesman.
            var manager = db.salesman.Add(new salesman { str_parameters = "valleraId=R7" });
            var admin = db.salesman.Add(new salesman { str_parameters = "valleraAdministratorCode=A1" });
            db.SaveChanges();

            // The first run stops at the unreachable file API after saving the work order; the next
            // run still fetches and uploads its document.
            Job<IxneTor.Import.Workorder>(config, db).Run();
            // A failed run leaves its message in str_syncerror. The next line points the file API
            // at the listener's root and clears the error.
            Assert.NotNull(config.str_syncerror);
            (config.str_parameter10, config.str_syncerror) = (files.Url, null);
            // Dropped so the final assertion sees only the second run's single document fetch.
            vallera.DocumentRequests.Clear();
            Job<IxneTor.Import.Workorder>(config, db).Run();

            Assert.Null(config.str_syncerror);
            Assert.NotNull(config.time_sync);
            // The list request should ask for planned assignments only.
            Assert.Equal(AssignmentFilterStatus.Planned, vallera.ListRequest.Status);
            // CompanyCode comes from str_parameter5, and the culture from str_parameter6 read as a
            // number.
            Assert.Equal(("C1", 1053), (vallera.ListRequest.CompanyCode, vallera.ListRequest.MessageCulture));
            // Single fails if the import made more than one new order. That would happen if 18-3
            // passed the group filter "rg1, RG2", or if the second run duplicated 18-1.
            var wo = db.workorder.Single(x => x.str_external_reference != "18-2");
            // Status 6 and debit method 2 are expected. The 2 equals str_parameter4.
            Assert.Equal(("18-1", "Vallera", 3, 6, 2), (wo.str_external_reference, wo.str_external_system, wo.int_company, wo.int_status, wo.int_debitmethod));
            Assert.Equal(("P-100", 24, 5, 1), (wo.str_project, wo.int_project0, wo.int_project1, wo.int_project2));
            Assert.Equal((4, manager.id, admin.id), (wo.int_ordertype, wo.int_manager, wo.int_salesman));
            // The assignment's Date was 10:30, so the start is expected with its time of day
            // dropped.
            Assert.Equal(new DateTime(2024, 3, 4), wo.time_start);
            Assert.Equal(new DateTime(2024, 3, 20).ToShortDateString(), wo.time_end);
            // The Environment.NewLine items inside the join put blank lines between caption,
            // description and the contact block.
            Assert.Equal(string.Join(Environment.NewLine, "Läckande kran", Environment.NewLine, "I köket", Environment.NewLine,
                "Kontaktperson och telefonnummer om annan än anmälare:", "Bo 070-2", "Byt packning"), wo.str_description);
            // The invoice name is expected cut to its first 25 characters: "Bostadsbolaget i
            // Storstaden AB" becomes "Bostadsbolaget i Storstad".
            Assert.Equal(("Anna Ek", "070-1", "K1", "Bostadsbolaget i Storstad"), (wo.str_contactperson, wo.str_contactphone, wo.str_no, wo.str_invoice_name));
            // The document of the new assignment goes to the work order's folder.
            var upload = files.Requests.Single(r => r.Path == "/FileManager/Upload");
            // The folder path is URL-encoded, %2f for each slash, so the match ignores case.
            Assert.Contains($"Path=workorder%2f{wo.id}%2ffiler", upload.Query, StringComparison.OrdinalIgnoreCase);
            Assert.Contains("filename=\"foto.jpg\"", upload.Body);
            // The documents were requested by the assignment's Id, not its Code.
            Assert.Equal("id-18-1", vallera.DocumentRequests.Single().ConnectionId);
        }

        [Fact]
        public void ExportSendsStartedAndCompletedStatusesAndUploadsNewFiles()
        {
            // The export reads the file API from str_parameter4 to 6, and company and culture from
            // 9 and 10. time_sync lies a day before every seeded order's time_modified.
            var config = new external_sync_config
            {
                id = 2, int_company = 3, int_resourcetype = 218, str_parameter1 = valleraUrl, str_parameter2 = "u", str_parameter3 = "p",
                str_parameter4 = files.Url, str_parameter5 = "fu", str_parameter6 = "fp", str_parameter9 = "C1", str_parameter10 = "1053",
                time_sync = DateTime.Now.AddDays(-1),
            };
            db.external_sync_config.Add(config);
            var custom7 = db.object_property.Add(new object_property { str_name = "workorder_custom7" });
            var manager = db.salesman.Add(new salesman { str_parameters = "valleraId=R7" });
            db.SaveChanges();
            // Work orders with int_custom7 = 3 map to the Vallera value "Väntar på kund", which is
            // expected as WaitForCaption.
            db.object_value.Add(new object_value { int_property = custom7.id, int_no = 3, str_name = "Kund", str_xmldata = "<export><Vallera value=\"Väntar på kund\" /></export>" });
            Func<string, int, workorder> order = (code, status) => db.workorder.Add(new workorder
            {
                str_external_reference = code, str_external_system = "Vallera", int_status = status, time_modified = DateTime.Now,
                int_manager = manager.id, int_custom7 = 3, str_customtext2 = "Klart " + code,
            });
            // Statuses 0 and 2 should be sent as Started and Completed. Statuses 1 and 6 should
            // send nothing.
            var started = order("18-1", 0);
            order("18-2", 2);
            order("18-3", 1);
            order("18-4", 6);
            order("18-9", 2);
            db.SaveChanges();
            // 18-9 has status 2, but its lookup fails, so the expected update list leaves it out.
            vallera.Details = code => code == "18-9" ? null : new Assignment { Code = code, AssignmentType = AssignmentType.ErrorReport };
            // The only connected document the fake lists has a different caption from the new
            // file.
            vallera.Documents = new[] { new Document { Caption = "gammal.pdf" } };
            // Lists a file under the folder of 18-1's work order. The export should download it
            // (bytes 7, 7, 7) and create a document from it.
            UpdatedFiles.Add($"workorder\\{started.id}\\filer\\rapport.pdf");

            Job<IxneTor.Export.Workorder>(config, db).Run();

            // The sync error is shown as the failure message.
            Assert.True(config.str_syncerror == null, config.str_syncerror);
            // Exactly two updates, in this order.
            Assert.Equal(new[] { ("18-1", AssignmentStatus.Started), ("18-2", AssignmentStatus.Completed) },
                vallera.Updates.Select(u => (u.AssignmentCode, u.AssignmentStatus.Value)));
            var first = vallera.Updates[0];
            // ResourceCode R7 comes from the manager's valleraId. The note comes from
            // str_customtext2.
            Assert.Equal(("C1", 1053, "R7", "Klart 18-1", "Väntar på kund"), (first.CompanyCode, first.MessageCulture, first.ResourceCode, first.PlannedExecutionNote, first.WaitForCaption));
            var created = vallera.Created.Single();
            Assert.Equal(("rapport.pdf", "18-12", "C1", "1"), (created.Caption, created.Code, created.CompanyCode, created.Revision));
            Assert.Equal(new byte[] { 7, 7, 7 }, created.File);
            // The new document is connected to the assignment whose folder held the file.
            Assert.Equal(("18-1", "18-12"), (vallera.Connections.Single().AssignmentCode, vallera.Connections.Single().DocumentCode));
            Assert.True(config.time_sync > DateTime.Now.AddMinutes(-1));
        }

        [Fact]
        public void ExportKeepsTheSyncTimeWhileAStatusUpdateFailsAndSendsItAgain()
        {
            DateTime yesterday = DateTime.Now.AddDays(-1);
            var config = new external_sync_config
            {
                id = 3, int_company = 3, int_resourcetype = 218, str_parameter1 = valleraUrl, str_parameter2 = "u", str_parameter3 = "p",
                str_parameter4 = files.Url, str_parameter5 = "fu", str_parameter6 = "fp", str_parameter9 = "C1", str_parameter10 = "1053",
                time_sync = yesterday,
            };
            db.external_sync_config.Add(config);
            db.workorder.Add(new workorder { str_external_reference = "18-1", str_external_system = "Vallera", int_status = 0, time_modified = DateTime.Now });
            db.workorder.Add(new workorder { str_external_reference = "18-2", str_external_system = "Vallera", int_status = 2, time_modified = DateTime.Now });
            db.SaveChanges();
            vallera.Details = code => new Assignment { Code = code, AssignmentType = AssignmentType.ErrorReport };
            // The update for 18-2 reports failure. The request is still recorded.
            vallera.UpdateSucceeds = code => code != "18-2";

            Job<IxneTor.Export.Workorder>(config, db).Run();

            Assert.Equal(new[] { "18-1", "18-2" }, vallera.Updates.Select(u => u.AssignmentCode));
            // One failed update leaves time_sync exactly where it was.
            Assert.Equal(yesterday, config.time_sync);

            // Reset restores succeeding updates and empties Updates. Details must be set again
            // because Reset makes every lookup fail.
            vallera.Reset();
            vallera.Details = code => new Assignment { Code = code, AssignmentType = AssignmentType.ErrorReport };
            Job<IxneTor.Export.Workorder>(config, db).Run();

            // time_sync did not move, so both orders, including the one already accepted, are sent
            // again. Only after both succeed does the sync time advance.
            Assert.Equal(new[] { "18-1", "18-2" }, vallera.Updates.Select(u => u.AssignmentCode));
            Assert.True(config.time_sync > DateTime.Now.AddMinutes(-1));
        }
    }

    /// <summary>
    /// A single instance handles every call, and WCF does not serialize concurrent calls into it.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class FakeVallera : ExternalServiceCatalogue
    {
        public AssignmentListAssignment07491[] Assignments;
        public Func<string, Assignment> Details;
        public Document[] Documents;
        public Func<string, bool> UpdateSucceeds;
        public GetAssignmentListRequest07491 ListRequest;
        public List<DocumentFileRequest> DocumentRequests;
        public List<UpdateAssignmentRequest07491> Updates;
        public List<CreateDocumentRequest> Created;
        public List<CreateAssignmentDocumentConnectionRequest> Connections;

        /// <summary>
        /// The defaults are an empty assignment list, a detail lookup that fails with "Not found",
        /// no documents, and updates that succeed.
        /// </summary>
        public void Reset()
        {
            Assignments = new AssignmentListAssignment07491[0];
            Details = code => null;
            Documents = new Document[0];
            UpdateSucceeds = code => true;
            ListRequest = null;
            DocumentRequests = new List<DocumentFileRequest>();
            Updates = new List<UpdateAssignmentRequest07491>();
            Created = new List<CreateDocumentRequest>();
            Connections = new List<CreateAssignmentDocumentConnectionRequest>();
        }

        public GetAssignmentListResult07491 GetAssignmentList07491(GetAssignmentListRequest07491 request)
        {
            ListRequest = request;
            return new GetAssignmentListResult07491 { Assignments = Assignments, Success = true };
        }

        public GetAssignmentResult GetAssignment(GetDataByCodeRequest request)
        {
            var assignment = Details(request.Code);
            // A null from Details makes the call report failure.
            return new GetAssignmentResult { Assignment = assignment, Success = assignment != null, Message = assignment == null ? "Not found" : null };
        }

        public DocumentFileResult GetDocumentsConnectedToObject(DocumentFileRequest request)
        {
            DocumentRequests.Add(request);
            return new DocumentFileResult { SourceDocuments = Documents, Success = true };
        }

        public ExecutionResult UpdateAssignment07401(UpdateAssignmentRequest07491 request)
        {
            Updates.Add(request);
            // The request is logged before success is decided, so failed updates appear in Updates
            // too.
            return new ExecutionResult { Message = "updated", Success = UpdateSucceeds(request.AssignmentCode) };
        }

        public CreateNewEntityResult CreateDocument(CreateDocumentRequest request)
        {
            Created.Add(request);
            return new CreateNewEntityResult { Success = true };
        }

        public ExecutionResult CreateAssingmentDocumentConnection(CreateAssignmentDocumentConnectionRequest request)
        {
            Connections.Add(request);
            return new ExecutionResult { Success = true };
        }

        /// <summary>
        /// The jobs under test are not expected to call these three, and a call ends in a fault.
        /// </summary>
        public ExecutionResult UpdateAssignmentStatus(UpdateAssignmentStatusRequest request) => throw new NotSupportedException();
        public CreateNewEntityResult CreateAssignment(CreateAssignmentRequest request) => throw new NotSupportedException();
        public GetDocumentResult GetDocument(GetDocumentRequest request) => throw new NotSupportedException();

        /// <summary>
        /// Each async form returns its sync counterpart's result as a completed task, so both forms
        /// record and answer alike.
        /// </summary>
        public Task<ExecutionResult> UpdateAssignmentStatusAsync(UpdateAssignmentStatusRequest request) => Task.FromResult(UpdateAssignmentStatus(request));
        public Task<CreateNewEntityResult> CreateAssignmentAsync(CreateAssignmentRequest request) => Task.FromResult(CreateAssignment(request));
        public Task<ExecutionResult> CreateAssingmentDocumentConnectionAsync(CreateAssignmentDocumentConnectionRequest request) => Task.FromResult(CreateAssingmentDocumentConnection(request));
        public Task<CreateNewEntityResult> CreateDocumentAsync(CreateDocumentRequest request) => Task.FromResult(CreateDocument(request));
        public Task<GetAssignmentResult> GetAssignmentAsync(GetDataByCodeRequest request) => Task.FromResult(GetAssignment(request));
        public Task<GetAssignmentListResult07491> GetAssignmentList07491Async(GetAssignmentListRequest07491 request) => Task.FromResult(GetAssignmentList07491(request));
        public Task<GetDocumentResult> GetDocumentAsync(GetDocumentRequest request) => Task.FromResult(GetDocument(request));
        public Task<DocumentFileResult> GetDocumentsConnectedToObjectAsync(DocumentFileRequest request) => Task.FromResult(GetDocumentsConnectedToObject(request));
        public Task<ExecutionResult> UpdateAssignment07401Async(UpdateAssignmentRequest07491 request) => Task.FromResult(UpdateAssignment07401(request));
    }
}
