/*
 * Wraps a remote JSON-over-HTTP service behind one cached client per base URL and credential set.
 * Callers get that client from Instance, then pass one of the relative path constants plus a
 * request model to GetJson, DownloadData or UploadFiles. Each of these serializes the model into a
 * "data" form field and adds a "token" form field, then POSTs to the base URL joined with the
 * path. The token comes from the AuthenticateModel property, which logs in on first use and again
 * once the cached login has expired. GetJson also reads the status in the reply and turns failures
 * into logged exceptions.
 */
using Newtonsoft.Json;
using NorbeMex.Enums;
using NorbeMex.Models.Request.Authentication;
using NorbeMex.Extensions.Webclient;
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Net;
using System.Text;
using NorbeMex.Models.Response.Authentication;
using MelroroLibrary.Logging;

namespace NorbeMex
{
    internal class IntegrationHelper
    {
        #region urls

        /// <summary>
        /// Authentication endpoint
        /// </summary>
        private const string API_AUTHENTICATION_AUTHENTICATE = "/Authentication/Authenticate";
        /// <summary>
        /// The paths below are relative; each request method appends them directly to BASE_URL with
        /// no separator handling, so a base ending in "/api" plus "/Ams/WorkOrder/ById" yields
        /// "/api/Ams/WorkOrder/ById".
        /// </summary>
        public const string API_AUTHENTICATION_DOMAINS = "/Authentication/Domains";

        public const string API_AMS_ATTACHMENTS_ADDINSPECTIONATTACHMENT = "/Ams/Attachments/AddInspectionAttachment";
        public const string API_AMS_ATTACHMENTS_ADDREQUESTATTACHMENT = "/Ams/Attachments/AddRequestAttachment";
        public const string API_AMS_ATTACHMENTS_ADDWORKORDERATTACHMENT = "/Ams/Attachments/AddWorkOrderAttachment";
        public const string API_AMS_ATTACHMENTS_DELETEINSPECTIONATTACHMENTS = "/Ams/Attachments/DeleteInspectionAttachments";
        public const string API_AMS_ATTACHMENTS_DELETEREQUESTATTACHMENTS = "/Ams/Attachments/DeleteRequestAttachments";
        public const string API_AMS_ATTACHMENTS_DELETEWORKORDERATTACHMENTS = "/Ams/Attachments/DeleteWorkOrderAttachments";
        public const string API_AMS_ATTACHMENTS_DOWNLOADINSPECTIONATTACHMENT = "/Ams/Attachments/DownloadInspectionAttachment";
        public const string API_AMS_ATTACHMENTS_DOWNLOADREQUESTATTACHMENT = "/Ams/Attachments/DownloadRequestAttachment";
        public const string API_AMS_ATTACHMENTS_DOWNLOADWORKORDERATTACHMENT = "/Ams/Attachments/DownloadWorkOrderAttachment";
        public const string API_AMS_ATTACHMENTS_INSPECTIONATTACHMENTBYID = "/Ams/Attachments/InspectionAttachmentById";
        public const string API_AMS_ATTACHMENTS_INSPECTIONATTACHMENTS = "/Ams/Attachments/InspectionAttachments";
        public const string API_AMS_ATTACHMENTS_REQUESTATTACHMENTBYID = "/Ams/Attachments/RequestAttachmentById";
        public const string API_AMS_ATTACHMENTS_REQUESTATTACHMENTS = "/Ams/Attachments/RequestAttachments";
        public const string API_AMS_ATTACHMENTS_WORKORDERATTACHMENTS = "/Ams/Attachments/WorkOrderAttachments";

        public const string API_AMS_BOOKMARK_ADDBOOKMARK = "/Ams/Bookmark/AddBookmark";
        public const string API_AMS_BOOKMARK_ADDSCALE = "/Ams/Bookmark/AddScale";
        public const string API_AMS_BOOKMARK_DELETEBOOKMARKS = "/Ams/Bookmark/DeleteBookmarks";
        public const string API_AMS_BOOKMARK_DELETESCALES = "/Ams/Bookmark/DeleteScales";
        public const string API_AMS_BOOKMARK_GETBOOKMARKS = "/Ams/Bookmark/GetBookmarks";
        public const string API_AMS_BOOKMARK_GETSCALES = "/Ams/Bookmark/GetScales";
        public const string API_AMS_BOOKMARK_SETINITIALEXTENT = "/Ams/Bookmark/SetInitialExtent";
        public const string API_AMS_BOOKMARK_UPDATEBOOKMARK = "/Ams/Bookmark/UpdateBookmark";
        public const string API_AMS_BOOKMARK_UPDATESCALE = "/Ams/Bookmark/UpdateScale";

        public const string API_AMS_CODES_ALL = "/Ams/Codes/All";
        public const string API_AMS_CODES_ALLCCTVCODEDESCSCORE = "/Ams/Codes/AllCCTVCodeDescScore";
        public const string API_AMS_CODES_ALLDESCSCORE = "/Ams/Codes/AllDescScore";
        public const string API_AMS_CODES_BYCODETYPE = "/Ams/Codes/ByCodeType";
        public const string API_AMS_CODES_IMPORT = "/Ams/Codes/Import";
        public const string API_AMS_CODES_IMPORTCCTVCODEDESCSCORE = "/Ams/Codes/ImportCCTVCodeDescScore";
        public const string API_AMS_CODES_IMPORTDESCSCORE = "/Ams/Codes/ImportDescScore";

        public const string API_AMS_COMMENT_BYACTIVITYIDS = "/Ams/Comment/ByActivityIds";
        public const string API_AMS_COMMENT_ADD = "/Ams/Comment/Add";

        public const string API_AMS_EMPLOYEE_ALL = "/Ams/Employee/All";
        public const string API_AMS_EMPLOYEE_BYID = "/Ams/Employee/ById";
        public const string API_AMS_EMPLOYEE_BYIDS = "/Ams/Employee/ByIds";

        public const string API_AMS_ENTITY_ADDALIAS = "/Ams/Entity/AddAlias";
        public const string API_AMS_ENTITY_ALIASASSETS = "/Ams/Entity/AliasAssets";
        public const string API_AMS_ENTITY_ALIASES = "/Ams/Entity/Aliases";
        public const string API_AMS_ENTITY_ALLALIASES = "/Ams/Entity/AllAliases";
        public const string API_AMS_ENTITY_ATTRIBUTES = "/Ams/Entity/Attributes ";
        public const string API_AMS_ENTITY_CONFIGURATION = "/Ams/Entity/Configuration";
        public const string API_AMS_ENTITY_COSTHISTORY = "/Ams/Entity/CostHistory";
        public const string API_AMS_ENTITY_COSTTOTAL = "/Ams/Entity/CostTotal";
        public const string API_AMS_ENTITY_ENTITYUIDFIELD = "/Ams/Entity/EntityUidField";
        public const string API_AMS_ENTITY_GROUPS = "/Ams/Entity/Groups";
        public const string API_AMS_ENTITY_REMOVEALIAS = "/Ams/Entity/RemoveAlias";
        public const string API_AMS_ENTITY_TYPES = "/Ams/Entity/Types";
        public const string API_AMS_ENTITY_VISIBLEFIELDS = "/Ams/Entity/VisibleFields";
        public const string API_AMS_ENTITY_WORKACTIVITYHISTORY = "/Ams/Entity/WorkActivityHistory";

        public const string API_AMS_SEARCH_WORKORDERSAVED = "/Ams/Search/WorkOrderSaved";

        public const string API_AMS_SERVICEREQUEST_BYIDS = "/Ams/ServiceRequest/ByIds";
        public const string API_AMS_SERVICEREQUEST_SEARCH = "/Ams/ServiceRequest/Search";
        public const string API_AMS_SERVICEREQUEST_REQUESTWORKORDERS = "/Ams/ServiceRequest/RequestWorkOrders";

        public const string API_AMS_WORKORDER_ADDCOMMENTS = "/Ams/WorkOrder/AddComments";
        public const string API_AMS_WORKORDER_ADDENTITIES = "/Ams/WorkOrder/AddEntities";
        public const string API_AMS_WORKORDER_BYID = "/Ams/WorkOrder/ById";
        public const string API_AMS_WORKORDER_BYIDS = "/Ams/WorkOrder/ByIds";
        public const string API_AMS_WORKORDER_CANCEL = "/Ams/WorkOrder/Cancel";
        public const string API_AMS_WORKORDER_CATEGORIES = "/Ams/WorkOrder/Categories";
        public const string API_AMS_WORKORDER_CLOSE = "/Ams/WorkOrder/Close";
        public const string API_AMS_WORKORDER_CREATE = "/Ams/WorkOrder/Create ";
        public const string API_AMS_WORKORDER_CREATEFROMINSPECTION = "/Ams/WorkOrder/CreateFromInspection";
        public const string API_AMS_WORKORDER_CREATEFROMPARENT = "/Ams/WorkOrder/CreateFromParent";
        public const string API_AMS_WORKORDER_CREATEFROMSERVICEREQUEST = "/Ams/WorkOrder/CreateFromServiceRequest";
        public const string API_AMS_WORKORDER_CUSTOMFIELDS = "/Ams/WorkOrder/CustomFields";
        public const string API_AMS_WORKORDER_CYCLEFROM = "/Ams/WorkOrder/CycleFrom";
        public const string API_AMS_WORKORDER_CYCLEINTERVALS = "/Ams/WorkOrder/CycleIntervals";
        public const string API_AMS_WORKORDER_CYCLETYPES = "/Ams/WorkOrder/CycleTypes";
        public const string API_AMS_WORKORDER_ENTITIES = "/Ams/WorkOrder/Entities";
        public const string API_AMS_WORKORDER_EXPENSETYPES = "/Ams/WorkOrder/ExpenseTypes";
        public const string API_AMS_WORKORDER_INSTRUCTIONSBYWORKORDERIDS = "/Ams/WorkOrder/InstructionsByWorkOrderIds";
        public const string API_AMS_WORKORDER_LINKINSPECTIONS = "/Ams/WorkOrder/LinkInspections";
        public const string API_AMS_WORKORDER_LINKSERVICEREQUESTS = "/Ams/WorkOrder/LinkServiceRequests";
        public const string API_AMS_WORKORDER_MOVE = "/Ams/WorkOrder/Move";
        public const string API_AMS_WORKORDER_PRIORITIES = "/Ams/WorkOrder/Priorities";
        public const string API_AMS_WORKORDER_REMOVEENTITIES = "/Ams/WorkOrder/RemoveEntities";
        public const string API_AMS_WORKORDER_SEARCH = "/Ams/WorkOrder/Search";
        public const string API_AMS_WORKORDER_SEARCHOBJECT = "/Ams/WorkOrder/SearchObject";
        public const string API_AMS_WORKORDER_STAGES = "/Ams/WorkOrder/Stages";
        public const string API_AMS_WORKORDER_STATUSES = "/Ams/WorkOrder/Statuses";
        public const string API_AMS_WORKORDER_SUBMITTOS = "/Ams/WorkOrder/SubmitTos";
        public const string API_AMS_WORKORDER_UNLINKINSPECTIONS = "/Ams/WorkOrder/UnlinkInspections";
        public const string API_AMS_WORKORDER_UNLINKSERVICEREQUESTS = "/Ams/WorkOrder/UnlinkServiceRequests";
        public const string API_AMS_WORKORDER_UPDATE = "/Ams/WorkOrder/Update";
        public const string API_AMS_WORKORDER_UPDATEENTITY = "/Ams/WorkOrder/UpdateEntity";
        public const string API_AMS_WORKORDER_WORKORDERINSPECTIONS = "/Ams/WorkOrder/WorkOrderInspections";
        public const string API_AMS_WORKORDER_WORKORDERSERVICEREQUESTS = "/Ams/WorkOrder/WorkOrderServiceRequests";

        /// <summary>
        /// These template paths point at the WorkOrderTemplate endpoints, separate from the work
        /// order constants with the same names.
        /// </summary>
        public const string API_AMS_WORKORDERTEMPLATE_BYIDS = "/Ams/WorkOrderTemplate/ByIds";
        public const string API_AMS_WORKORDERTEMPLATE_CUSTOMFIELDS = "/Ams/WorkOrderTemplate/CustomFields";
        public const string API_AMS_WORKORDERTEMPLATE_SEARCH = "/Ams/WorkOrderTemplate/Search";
        public const string API_AMS_WORKORDERTEMPLATE_TEMPLATENAMES = "/Ams/WorkOrderTemplate/TemplateNames";
        #endregion

        /// <summary>
        /// These three values are the identity of an instance: CredentialsMatch compares all of
        /// them, and AuthenticateModel sends USERNAME and PASSWORD whenever it has to log in again.
        /// </summary>
        private string BASE_URL { get; set; }
        private string USERNAME { get; set; }
        private string PASSWORD { get; set; }

        /// <summary>
        /// Cached login response shared by every request this instance makes; null until the first
        /// request that needs a token.
        /// </summary>
        private NorbeMex.Models.Response.Authentication.Authenticate m_AuthenticateModel;
        private NorbeMex.Models.Response.Authentication.Authenticate AuthenticateModel
        {
            get
            {
                // Re-authenticates when nothing is cached or the cached expiry is earlier than the
                // local clock, so a token is reused across calls until then. If the login call
                // throws, the old value stays in place and the exception reaches the caller.
                if (m_AuthenticateModel == null || m_AuthenticateModel.Value.Expires < DateTime.Now)
                    m_AuthenticateModel = GetJson<NorbeMex.Models.Response.Authentication.Authenticate>(API_AUTHENTICATION_AUTHENTICATE, new NorbeMex.Models.Request.Authentication.Authenticate() { LoginName = USERNAME, Password = PASSWORD });

                return m_AuthenticateModel;
            }
            // Setting this to null makes the next read log in again.
            set
            {
                m_AuthenticateModel = value;
            }
        }

        /// <summary>
        /// One cached client for the whole process; a call with different credentials replaces it
        /// rather than keeping several.
        /// </summary>
        private static IntegrationHelper m_instance;

        /// <summary>
        /// Returns the cached client when the URL, username and password all equal the stored ones,
        /// so its cached token is reused. If any differs, say a new password, a fresh client is
        /// built and the old one and its token are dropped.
        /// </summary>
        public static IntegrationHelper Instance(string url, string username, string password)
        {
            if (m_instance == null || !m_instance.CredentialsMatch(url, username, password))
                m_instance = new IntegrationHelper(url, username, password);

            return m_instance;
        }

        /// <summary>
        /// Uses string equality, which is ordinal and case-sensitive, so "Admin" and "admin" do not
        /// match; two nulls count as equal.
        /// </summary>
        public bool CredentialsMatch(string url, string username, string password)
        {
            return BASE_URL == url && USERNAME == username && PASSWORD == password;
        }

        /// <summary>
        /// Only stores the values; no network call happens here, and login is deferred until the
        /// first request reads AuthenticateModel.
        /// </summary>
        private IntegrationHelper(string url, string username, string password)
        {
            BASE_URL = url;
            USERNAME = username;
            PASSWORD = password;
        }

        /// <summary>
        /// Posts the request as form fields and deserializes the reply into T. T must expose Status
        /// and Message members, because they are read dynamically; if they are missing, the
        /// resulting binder error is logged and rethrown by the catch at the end.
        /// </summary>
        public T GetJson<T>(string url, object requestObj = null)
        {
            // The form carries at most two fields: "data" with the serialized request model and
            // "token" with the session token.
            var m_params = new NameValueCollection();

            // With a null request, no "data" field is sent, but the token is still added, because
            // null is not an Authenticate request.
            if (requestObj != null)
                m_params.Add("data", JsonConvert.SerializeObject(requestObj));

            // A login request must not ask for a token: reading AuthenticateModel here during a
            // login would call GetJson again while the cached value is still null or expired,
            // looping without end.
            if (!(requestObj is NorbeMex.Models.Request.Authentication.Authenticate))
                m_params.Add("token", AuthenticateModel.Value.Token);

            var returnJSON = string.Empty;

            try
            {
                using (var client = new WebClient())
                {
                    // UploadValues sends the fields form-urlencoded in a POST and returns the
                    // response body. HTTP or network failures surface as exceptions, which are
                    // logged with the path and rethrown.
                    byte[] GroupBytes = client.UploadValues(BASE_URL + url, "POST", m_params);
                    returnJSON = Encoding.UTF8.GetString(GroupBytes);
                }
            }
            catch (Exception x)
            {
                Log.Write($"{x.Message}, url: {url}, param: {m_params}", "rekylservice", true, true);
                throw x;
            }

            try
            {
                // First pass, deserialized only to inspect Status and Message through dynamic
                // binding.
                dynamic returnObj = JsonConvert.DeserializeObject<T>(returnJSON);
                // Status is converted to the StatusCode enum. Codes not listed in the cases below
                // are not treated as failures and fall through to the return, just like Ok.
                switch ((StatusCode)(returnObj.Status))
                {
                    case StatusCode.Ok:
                        break;

                    // Each failure case logs a message and the raw response, then throws. The
                    // catch at the end of this method catches that exception too, so the message
                    // and response are logged again before the exception is rethrown.
                    case StatusCode.ConnectionError:
                        Log.Write("Cityworks Error: Connection error, could not connect to " + BASE_URL + url, "rekylservice", true, true);
                        Log.Write("Response: " + returnJSON, "rekylservice", true, true);
                        throw new Exception("Cityworks Error: Connection error, could not connect to " + BASE_URL + url);

                    case StatusCode.Error:
                        Log.Write("Cityworks Error: " + returnObj.Message);
                        Log.Write("Response: " + returnJSON, "rekylservice", true, true);

                        throw new Exception("Cityworks Error: " + returnObj.Message);

                    // Unlike the other failure cases, this one puts the username and the server's
                    // message into the log line.
                    case StatusCode.Unauthorized:
                        Log.Write(string.Format("Cityworks Unauthorized! API Url: {0}{1}, Username: {2}. Message: {3}", BASE_URL, url, USERNAME, returnObj.Message));
                        Log.Write("Response: " + returnJSON, "rekylservice", true, true);
                        throw new Exception("Cityworks Unauthorized Error: " + returnObj.Message);

                    // This case's exception carries no server message; the details are only in the
                    // log.
                    case StatusCode.InvalidCredentials:
                        Log.Write($"Cityworks InvalidCredentials! API Url: {BASE_URL}{url}, Username: {USERNAME}", "rekylservice", true, true);
                        Log.Write("Response: " + returnJSON, "rekylservice", true, true);
                        throw new Exception("Cityworks InvalidCredentials Error");
                }

                // Second pass, which gives the caller a statically typed T rather than the dynamic
                // object used for the status check.
                return JsonConvert.DeserializeObject<T>(returnJSON);
            }
            catch (Exception x)
            {
                // This catch also covers JSON that cannot be deserialized into T; the raw response
                // is written so the payload can be inspected.
                Log.Write(x.Message, "rekylservice", true, true);
                Log.Write(returnJSON, "rekylservice", true, true);
                throw x;
            }
        }

        /// <summary>
        /// Sends the same "data" and "token" fields as GetJson, but returns the raw response bytes
        /// with no decoding or status check, so a server-side failure comes back as bytes rather
        /// than an exception. Transport errors are not logged here and reach the caller directly.
        /// </summary>
        public byte[] DownloadData(string url, object requestObj = null)
        {
            var m_params = new NameValueCollection();

            if (requestObj != null) m_params.Add("data", JsonConvert.SerializeObject(requestObj));
            if (!(requestObj is NorbeMex.Models.Request.Authentication.Authenticate)) m_params.Add("token", AuthenticateModel.Value.Token);

            byte[] GroupBytes;

            using (WebClient client = new WebClient())
            {
                GroupBytes = client.UploadValues(BASE_URL + url, "POST", m_params);
            }

            return GroupBytes;
        }

        /// <summary>
        /// Sends the files together with the same "data" and "token" fields. WebClient has no
        /// UploadFiles method of its own, so this call resolves to an extension method. The reply
        /// is decoded as UTF-8 and deserialized into T without the Status check GetJson performs,
        /// so callers must inspect the status themselves. Errors are not logged here.
        /// </summary>
        public T UploadFiles<T>(string url, IEnumerable<UploadFile> files, object requestObj)
        {
            string returnJSON = string.Empty;

            NameValueCollection m_params = new NameValueCollection();
            if (requestObj != null) m_params.Add("data", JsonConvert.SerializeObject(requestObj));
            if (!(requestObj is NorbeMex.Models.Request.Authentication.Authenticate)) m_params.Add("token", AuthenticateModel.Value.Token);

            using (WebClient client = new WebClient())
            {
                byte[] GroupBytes = client.UploadFiles(BASE_URL + url, files, m_params);
                returnJSON = Encoding.UTF8.GetString(GroupBytes);
            }

            return JsonConvert.DeserializeObject<T>(returnJSON);
        }
    }
}
