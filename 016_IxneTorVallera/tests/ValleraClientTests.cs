using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using System.Threading.Tasks;
using IxneTor.Vallera;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Mapping;
using Xunit;

namespace IxneTor.Tests
{
    /// <summary>
    /// The Vallera client talks SOAP over basicHttpBinding to a WCF host on 127.0.0.1 that
    /// implements the proxy's own service contract, with the arguments the import and export pass.
    /// </summary>
    public class ValleraClientTests : IDisposable
    {
        private readonly FakeVallera service = new FakeVallera();
        private readonly ServiceHost host;
        private readonly ExternalServiceCatalogueClient client;

        public ValleraClientTests()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            var address = new Uri($"http://127.0.0.1:{port}/vallera");
            var binding = new BasicHttpBinding { MaxReceivedMessageSize = 1 << 20 };
            host = new ServiceHost(service, address);
            host.AddServiceEndpoint(typeof(ExternalServiceCatalogue), binding, "");
            host.Open();
            client = new ExternalServiceCatalogueClient(binding, new EndpointAddress(address));
        }

        public void Dispose()
        {
            client.Abort();
            host.Close();
        }

        private static AssignmentListAssignment07491 ListAssignment(string code, string module) => new AssignmentListAssignment07491
        {
            Code = code,
            Id = "id-" + code,
            AssignmentType = AssignmentType.ErrorReport,
            ResourceGroupCode = "RG1",
            ModuleCaption = module,
            Date = new DateTime(2024, 3, 4),
            Project = new Project07491 { Code = "P-100 ", Caption = "Storgatan 1" },
            Rows = new[] { new AssignmentRow07491 { Caption = "Byt packning" } },
        };

        [Fact]
        public void ImportFetchesPlannedAssignmentsDetailsAndDocumentsAndMapsTheOrderType()
        {
            service.Assignments = new[] { ListAssignment("18-1", "Felanmälan"), ListAssignment("18-2", "Besiktning") };
            service.Assignment = new Assignment { Code = "18-1", NotifierReference = "Anna 070-1234567", AssignmentType = AssignmentType.ErrorReport };
            service.Documents = new[] { new Document { Caption = "Foto", Path = "foto.jpg", File = new byte[] { 1, 2, 3 } } };

            var list = client.GetAssignmentList07491(AccessObjectCaption: null, AssignmentCompanyCode: null,
                ChangedFrom: new DateTime(2024, 3, 1), ChangedTo: null, CompanyCode: "C1", ContactCodeNotifier: null,
                ContactCodePayer: null, CreatedFrom: null, CreatedTo: null, MessageCulture: 1053, RealEstateObjectTypes: null,
                RealEstateObjectTypesFilters: null, RentalObjectId: null, Status: AssignmentFilterStatus.Planned,
                StatusFilters: null, out string message, out bool success).ToList();
            Assignment details = client.GetAssignment(Code: "18-1", CompanyCode: "C1", MessageCulture: 1053, Message: out message, Success: out bool detailsFound);
            client.GetDocumentsConnectedToObject("C1", list[0].Id, DocumentConnectionType.Assignment, null, null, 1053, true, false,
                out Uri[] uris, out message, out Document[] documents, out success);

            Assert.Equal(AssignmentFilterStatus.Planned, service.ListRequest.Status);
            Assert.Equal(new DateTime(2024, 3, 1), service.ListRequest.ChangedFrom);
            Assert.Equal("C1", service.ListRequest.CompanyCode);
            Assert.Equal(new[] { "18-1", "18-2" }, list.Select(x => x.Code));
            Assert.Equal("P-100 ", list[0].Project.Code);
            Assert.Equal("Byt packning", list[0].Rows.Single().Caption);
            Assert.True(detailsFound);
            Assert.Equal("Anna 070-1234567", details.NotifierReference);
            Assert.Equal("id-18-1", service.DocumentRequest.ConnectionId);
            Assert.True(service.DocumentRequest.WouldPopulateFileData);
            Assert.Equal(new byte[] { 1, 2, 3 }, documents.Single().File);

            // The import maps the order type through the "vallera" rules on the workorder_ordertype values.
            var map = new CustomValueMap
            {
                PropertyList = new List<object_property> { new object_property { id = 5, str_name = "workorder_ordertype" } },
                ValueList = new List<object_value>
                {
                    new object_value { int_property = 5, int_no = 1, str_xmldata = "<mapping><vallera property=\"ModuleCaption\" value=\"Besiktning\" /></mapping>" },
                    new object_value { int_property = 5, int_no = 2, str_xmldata = "<mapping><vallera property=\"ModuleCaption\" value=\"Felanmälan\" /></mapping>" },
                },
            };
            Assert.Equal(2, map.FindValue("vallera", "workorder_ordertype", list[0]));
            Assert.Equal(1, map.FindValue("vallera", "workorder_ordertype", list[1]));
        }

        [Fact]
        public void ExportSendsTheStatusAndCreatesAndConnectsTheDocument()
        {
            string result = client.UpdateAssignment07401(
                null, null, "18-1", null, null, AssignmentStatus.Completed, null, null, null, null,
                "C1", null, null, null, null, null, null, null, null, null, null, null, null, null,
                null, null, null, 1053, null, null, null, null, null, null, null, "Klart", null,
                null, "R7", null, null, null, null, "Kund", out bool success);
            Assert.True(success);
            Assert.Equal("updated", result);
            UpdateAssignmentRequest07491 update = service.Update;
            Assert.Equal(("18-1", AssignmentStatus.Completed, "C1", 1053), (update.AssignmentCode, update.AssignmentStatus, update.CompanyCode, update.MessageCulture));
            Assert.Equal(("Klart", "R7", "Kund"), (update.PlannedExecutionNote, update.ResourceCode, update.WaitForCaption));
            Assert.Null(update.Caption);

            EntityErrorInfo error = client.CreateDocument("rapport.pdf", "18-13", "C1", null, new byte[] { 9, 8 }, 1053, null, "1",
                out string message, out string description, out CreateEntityResultKind kind, out success);
            Assert.True(success);
            Assert.Equal(("rapport.pdf", "18-13", "1"), (service.Created.Caption, service.Created.Code, service.Created.Revision));
            Assert.Equal(new byte[] { 9, 8 }, service.Created.File);

            client.CreateAssingmentDocumentConnection("18-1", "C1", "18-13", "1", 1053, out success);
            Assert.True(success);
            Assert.Equal(("18-1", "18-13", "1"), (service.Connection.AssignmentCode, service.Connection.DocumentCode, service.Connection.DocumentRevision));
        }

        [Fact]
        public void AnUnknownAssignmentComesBackAsNullWithoutSuccess()
        {
            Assignment assignment = client.GetAssignment("nope", null, 1053, out string message, out bool success);
            Assert.Null(assignment);
            Assert.False(success);
            Assert.Equal("Not found", message);
            Assert.Null(service.LastCode.CompanyCode);
        }
    }

    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class FakeVallera : ExternalServiceCatalogue
    {
        public AssignmentListAssignment07491[] Assignments = new AssignmentListAssignment07491[0];
        public Assignment Assignment;
        public Document[] Documents = new Document[0];
        public GetAssignmentListRequest07491 ListRequest;
        public GetDataByCodeRequest LastCode;
        public DocumentFileRequest DocumentRequest;
        public UpdateAssignmentRequest07491 Update;
        public CreateDocumentRequest Created;
        public CreateAssignmentDocumentConnectionRequest Connection;

        public GetAssignmentListResult07491 GetAssignmentList07491(GetAssignmentListRequest07491 request)
        {
            ListRequest = request;
            return new GetAssignmentListResult07491 { Assignments = Assignments, Success = true };
        }

        public GetAssignmentResult GetAssignment(GetDataByCodeRequest request)
        {
            LastCode = request;
            bool found = Assignment != null && Assignment.Code == request.Code;
            return new GetAssignmentResult { Assignment = found ? Assignment : null, Success = found, Message = found ? null : "Not found" };
        }

        public DocumentFileResult GetDocumentsConnectedToObject(DocumentFileRequest request)
        {
            DocumentRequest = request;
            return new DocumentFileResult { SourceDocuments = Documents, Success = true };
        }

        public ExecutionResult UpdateAssignment07401(UpdateAssignmentRequest07491 request)
        {
            Update = request;
            return new ExecutionResult { Message = "updated", Success = true };
        }

        public CreateNewEntityResult CreateDocument(CreateDocumentRequest request)
        {
            Created = request;
            return new CreateNewEntityResult { Success = true, ResultKind = default(CreateEntityResultKind) };
        }

        public ExecutionResult CreateAssingmentDocumentConnection(CreateAssignmentDocumentConnectionRequest request)
        {
            Connection = request;
            return new ExecutionResult { Success = true };
        }

        public ExecutionResult UpdateAssignmentStatus(UpdateAssignmentStatusRequest request) => throw new NotSupportedException();
        public CreateNewEntityResult CreateAssignment(CreateAssignmentRequest request) => throw new NotSupportedException();
        public GetDocumentResult GetDocument(GetDocumentRequest request) => throw new NotSupportedException();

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
