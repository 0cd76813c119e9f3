/*
 * Imports planned assignments from an external assignment API into the local workorder table, then
 * uploads each assignment's documents to a file-manager service. Run sets the fetch start from the
 * sync config, builds both API clients, loads lookup lists from the database, and then fetches
 * changed assignments and their documents. It then creates one workorder for each new, accepted
 * assignment and uploads the documents, matching them to workorders by assignment code. The steps
 * share instance state: WorkorderList, DocumentDictionary, ValleraWorkorderList and anyUpdates.
 * Errors are written to the sync config row instead of being thrown.
 */
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Comparing;
using JalraTor.EntityFramework.Common;
using JalraTor.EntityFramework.Mapping;
using Newtonsoft.Json;
using ValbeTra.Models.v1.FileManager.RequestModels;
using MelroroLibrary.Extensions;
using MelroroLibrary.Logging;
using MelroroLibrary.Serialization;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;
using System.Xml.Linq;
using IxneTor.Vallera;
using ValbeTra.IntegrationHelper.Extensions.Webclient;

namespace IxneTor.Import
{
    /// <summary>
    /// Instances are created only through the static Run at the bottom, which builds a new object
    /// for each sync config. All list state therefore lives for a single run.
    /// </summary>
    public class Workorder
    {
        /// <summary>
        /// Lower bound of the change window sent to the assignment list call. Run sets it before
        /// any fetch takes place.
        /// </summary>
        private DateTime dtmFetchFrom;
        private DateTime dtmFetchTo;
        /// <summary>
        /// Source of every connection parameter (through ConfigClass) and of int_status and
        /// time_sync. Its id is used to find the same row again in db when the result or an error
        /// is written back.
        /// </summary>
        private external_sync_config syncConfig = null;

        private int daysToFetch = 1;
        /// <summary>
        /// Floor for the change window. Run uses it when the previous run failed or when time_sync
        /// has never been set.
        /// </summary>
        private DateTime dtmMinDateToFetchFrom = new DateTime(2018, 4, 1);
        private IntegrationHelper ValleraAPI;
        private ValbeTra.IntegrationHelper.v1.IntegrationHelper ValbeTra;
        /// <summary>
        /// Names of the object_property rows to load. InitJalraTor filters ObjectPropertyList on
        /// this list, so any property name used with CustomValueMap or GetXmlFromObjectValue must
        /// be included here.
        /// </summary>
        private List<string> customfields = new List<string>() {"workorder_custom1", "workorder_custom2", "workorder_custom3",
                                                                "workorder_custom4", "workorder_custom5", "workorder_custom6",
                                                                "workorder_custom7", "workorder_custom8", "workorder_custom9",
                                                                "workorder_customtext1", "workorder_customtext2", "workorder_customtext3",
                                                                "workorder_customtext4", "workorder_customtext5", "workorder_customtext6",
                                                                "workorder_customtext7", "workorder_customtext8", "workorder_customtext9",
                                                                "workorder_ordertype", "workorder_manager" };

        private Entities _db;
        /// <summary>
        /// Connects lazily on first access and opens the connection explicitly, so CloseConnection
        /// can test its state. The catch and finally blocks in Run also go through this getter, so
        /// even a run that fails before touching the database connects once and then closes.
        /// </summary>
        private Entities db
        {
            get
            {
                if (_db == null)
                {
                    _db = Entities.ConnectToSqlServer(Config.DSN);
                    _db.Database.Connection.Open();
                }

                return _db;
            }
        }

        /// <summary>
        /// Built once in the constructor from the sync config. It has no setter, so the values are
        /// fixed for the whole run.
        /// </summary>
        internal ConfigClass Config
        {
            get;
        }

        /// <summary>
        /// Snapshots loaded by InitJalraTor. Later lookups run in memory against these lists rather
        /// than querying the database again.
        /// </summary>
        private List<project> ProjectList { get; set; }
        private List<workorder> WorkorderList { get; set; }
        private List<meta_setting> MetaSettingList { get; set; }
        private List<object_value> OrderTypeList { get; set; }
        private List<salesman> SalesmanList { get; set; }
        private List<object_property> ObjectPropertyList { get; set; }
        private List<object_value> ObjectValueList { get; set; }
        private CustomValueMap CustomValueMap { get; set; }
        /// <summary>
        /// Only assignments that are new compared with WorkorderList and that pass the resource
        /// filter end up here. ImportWorkorder creates one workorder for each entry.
        /// </summary>
        private List<AssignmentListAssignment07491> ValleraWorkorderList { get; set; }
        /// <summary>
        /// Keyed by assignment Code. Values collect every document fetched for that assignment, in
        /// fetch order.
        /// </summary>
        private Dictionary<string, List<Document>> DocumentDictionary { get; set; }
        private CompareResult<workorder, Assignment> WorkorderChanges { get; set; }
        /// <summary>
        /// Set when at least one workorder was created or one file was uploaded. Only then does Run
        /// move time_sync forward.
        /// </summary>
        private bool anyUpdates = false;
        /// <summary>
        /// Id of the salesman whose username is "system", or null if there is none. It is the
        /// fallback administrator and the salesman on the external_sync rows.
        /// </summary>
        private int? SystemSalesmanId { get; set; }

        /// <summary>
        /// Key names looked up in a salesman's '&amp;'-separated str_parameters, to link salesmen
        /// to assignment resource and administrator codes.
        /// </summary>
        private const string VALLERA_RESOUCE_PARAMETER = "valleraId";
        private const string VALLERA_ADMINISTRATOR_PARAMETER = "valleraAdministratorCode";

        /// <summary>
        /// Status values compared with or written to int_status. The resource type tags the parent
        /// scheme rows that SetResources creates for a workorder.
        /// </summary>
        private const int SYNC_STATUS_FAILED = 2;
        private const int WORKORDER_STATUS_CREATED = 6;
        private const int RESOURCETYPE_WORKORDER = 7;

        /// <summary>
        /// Does not touch the database or the network. The connection is opened lazily by db, and
        /// the clients are created in InitAPIInstance.
        /// </summary>
        private Workorder(string dsn, external_sync_config syncConfig)
        {
            this.syncConfig = syncConfig;
            this.Config = new ConfigClass(dsn, syncConfig);
            this.ValleraWorkorderList = new List<AssignmentListAssignment07491>();
        }

        /// <summary>
        /// Runs the whole import in a fixed order: clients, database lookups, remote fetch,
        /// workorder creation, attachments. Any exception ends the run, and its message is stored
        /// in str_syncerror.
        /// </summary>
        public void Run()
        {
            try
            {
                // After a failed run the window restarts at the floor date instead of the last
                // time_sync. Assignments already imported are then left out by the comparison in
                // InitValleraData.
                if (syncConfig.int_status == SYNC_STATUS_FAILED)
                {
                    dtmFetchFrom = dtmMinDateToFetchFrom;
                }
                else
                {
                    dtmFetchFrom = syncConfig.time_sync ?? dtmMinDateToFetchFrom;
                }
                Log.Write("Start workorder import from vallera", "rekylservice");                

                // Order matters. InitValleraData needs both the client and WorkorderList.
                // ImportWorkorder needs the lookup lists. ImportAttachments needs the ids of the
                // workorders saved by ImportWorkorder.
                InitAPIInstance();
                InitJalraTor();
                Log.Write($"Fetch from init: {dtmFetchFrom} - Current time: {DateTime.Now}", "rekylservice");
                InitValleraData();

                ImportWorkorder();
                ImportAttachments();

                // A run that finds nothing leaves time_sync unchanged, so the next run asks for
                // the same window again.
                if (anyUpdates)
                {
                    // The stamp is taken at the end of the run, not at its start. Workorders
                    // created during this run carry a time_status6 earlier than this value.
                    db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = DateTime.Now;
                    db.SaveChanges();
                }
            }
            catch (Exception ex)
            {
                db.DiscardPendingChanges();
                // Only the error text is written. time_sync is not advanced and int_status is not
                // changed here.
                db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).str_syncerror = ex.Message;
                db.SaveChanges();
                Log.Write(ex.Message, "rekylservice");
                Log.Write(ex.StackTrace, "rekylservice");
                if (ex.InnerException != null)
                    Log.Write(ex.InnerException.Message, "rekylservice");
            }
            finally
            {
                // Both close calls run even after a failure. If the exception came from
                // InitAPIInstance, ValleraAPI may not have been assigned yet.
                this.CloseConnection();
                this.ValleraAPI.Client.Close();
            }
        }

        /// <summary>
        /// Builds the assignment API client and the file-manager client from the configured
        /// endpoints and credentials. The file-manager client comes from a static Instance factory
        /// rather than a constructor.
        /// </summary>
        private void InitAPIInstance()
        {
            ValleraAPI = new IntegrationHelper(this.Config.VALLERA_ENPOINT, this.Config.VALLERA_USERNAME, this.Config.VALLERA_PASSWORD);
            this.ValbeTra = global::ValbeTra.IntegrationHelper.v1.IntegrationHelper.Instance(this.Config.VALBETRA_ENDPOINT, this.Config.VALBETRA_USER, this.Config.VALBETRA_PASSWORD);
        }

        /// <summary>
        /// Loads the database snapshots once per run and prepares CustomValueMap, which turns
        /// assignment fields into custom field values.
        /// </summary>
        private void InitJalraTor()
        {
            ProjectList = db.project.ToList();
            // Workorders with an empty or null external system count as well as those marked
            // "Vallera". Assignments are compared with this set by external reference.
            WorkorderList = db.workorder.Where(x => (x.str_external_system ?? "") == "" || x.str_external_system == "Vallera").ToList();
            MetaSettingList = db.meta_setting.ToList();
            // The substring test is only a coarse SQL filter. ImportWorkorder later parses the
            // parameters and checks for an exact key match.
            SalesmanList = db.salesman.Where(x => x.str_parameters.Contains(VALLERA_RESOUCE_PARAMETER) || x.str_parameters.Contains(VALLERA_ADMINISTRATOR_PARAMETER)).ToList();
            ObjectPropertyList = db.object_property.Where(x => customfields.Contains(x.str_name)).ToList();
            SystemSalesmanId = db.salesman.FirstOrDefault(x => x.str_username == "system")?.id;

            List<int> objectPropertyIdList = ObjectPropertyList.Select(x =>x.id).ToList();

            ObjectValueList = db.object_value.Where(x => objectPropertyIdList.Contains(x.int_property.Value)).ToList();
            // If no object_property is named workorder_ordertype, FirstOrDefault returns null and
            // reading id throws. Run catches that and records it as the sync error.
            int workorderOrdertypeId = db.object_property.FirstOrDefault(x => x.str_name == "workorder_ordertype").id;
            OrderTypeList = db.object_value.Where(x => x.int_property == workorderOrdertypeId).ToList();

            // CustomValueMap receives only the properties named in customfields and their values.
            // FindValue and GetModelValue work from these lists.
            CustomValueMap = new CustomValueMap();
            CustomValueMap.PropertyList = ObjectPropertyList;
            CustomValueMap.ValueList = ObjectValueList;
        }

        /// <summary>
        /// Fetches planned assignments changed since dtmFetchFrom, keeps the new ones that pass the
        /// resource filter, and collects documents for both these and recently created workorders.
        /// </summary>
        private void InitValleraData()
        {
            ValleraWorkorderList = new List<AssignmentListAssignment07491>();
            DocumentDictionary = new Dictionary<string, List<Document>>();

            Log.Write($"GetAssignmentList from {dtmFetchFrom.RemoveTimestamp().ToString()}", "rekylservice");
            string sout;
            bool bout;
            // Only Planned assignments are requested. An empty COMPANY_CODE is sent as null, which
            // leaves the company filter unset.
            List<AssignmentListAssignment07491> allAssignmentIds_v07491 = this.ValleraAPI.Client.GetAssignmentList07491(AccessObjectCaption: null,
                AssignmentCompanyCode: null,
                ChangedFrom: (DateTime?) dtmFetchFrom.RemoveTimestamp(),
                ChangedTo: null,
                CompanyCode: this.Config.COMPANY_CODE == "" ? null : this.Config.COMPANY_CODE,
                ContactCodeNotifier: null,
                ContactCodePayer: null,
                CreatedFrom: null,
                CreatedTo: null,
                MessageCulture: this.Config.MESSAGE_CULTURE,
                RealEstateObjectTypes: null,
                RealEstateObjectTypesFilters: null,
                RentalObjectId: null,
                Status: AssignmentFilterStatus.Planned,
                StatusFilters: null,
                out sout,
                out bout).ToList();

            
            Log.Write($"Result: {allAssignmentIds_v07491.Count}", "rekylservice");
            Log.Write(JsonConvert.SerializeObject(allAssignmentIds_v07491), "Vallera-workorder-rawList" ,false);

            // Assignments are matched to local workorders by str_external_reference equal to Code.
            // Only assignments in comparer.Added are queued for creation.
            var comparer = Comparer.CompareList<workorder, AssignmentListAssignment07491>(WorkorderList, allAssignmentIds_v07491,
                new List<PropertyMap>() { new PropertyMap() { DbObjectProperty = "str_external_reference", ExternalObjectPropery = "Code", IsIdentity = true } }
                );

            // Assignments whose work order was saved after the last stamped time_sync, by a run
            // that stopped before its uploads, get their documents fetched again as well.
            var addedValleraWorkorders = comparer.Added.Concat(allAssignmentIds_v07491.Where(a => WorkorderList.Any(x => x.str_external_system == "Vallera" && x.str_external_reference == a.Code && x.time_status6 >= (syncConfig.time_sync ?? DateTime.MinValue)))).ToList();
            
            // Covers new assignments and those picked up again by the time_status6 check above.
            // Both pass the same resource filter before their documents are fetched.
            foreach (var w in addedValleraWorkorders)
            {
                // An assignment is accepted if its trimmed group code or its trimmed resource code
                // is in the configured list, ignoring case. Example: RESOURCE_GROUPS ["ELEC"]
                // accepts ResourceGroupCode " elec ". A null code is replaced with a fresh GUID so
                // it cannot match. If both lists are empty, every assignment is skipped.
                if (!Config.RESOURCE_GROUPS.Contains(w.ResourceGroupCode?.Trim() ?? Guid.NewGuid().ToString(), StringComparer.OrdinalIgnoreCase)
                    && !Config.RESOURCE.Contains(w.ResourceCode?.Trim() ?? Guid.NewGuid().ToString(), StringComparer.OrdinalIgnoreCase))
                    continue;

                // Assignments picked up only by the time_status6 check already have a workorder.
                // They contribute documents but are not created again.
                if (comparer.Added.Contains(w))
                    ValleraWorkorderList.Add(w);

                Uri[] documentUris = null;
                Document[] attachments = null;
                // Documents are fetched per accepted assignment before any work order is created,
                // and are grouped under the assignment Code. ImportAttachments later uses that
                // Code to find the work order.
                this.ValleraAPI.Client.GetDocumentsConnectedToObject(Config.COMPANY_CODE, w.Id, DocumentConnectionType.Assignment, null, null, Config.MESSAGE_CULTURE, true, false, out documentUris, out sout, out attachments, out bout);
                // Each document is stored under the assignment Code. A list is created for the
                // first document of a code, and later documents for that code are appended to it.
                foreach (var attachment in attachments)
                {
                    Log.Write($"Found document {attachment.Caption} for {w.Code}", "rekylservice");
                    if(DocumentDictionary.ContainsKey(w.Code))
                    {
                        DocumentDictionary[w.Code].Add(attachment);
                    }
                    else
                    {
                        DocumentDictionary.Add(w.Code, new List<Document>() { attachment });
                    }
                }
            }
            // The accepted list is logged only when it is non-empty.
            if (ValleraWorkorderList.Count > 0)
                Log.Write(JsonConvert.SerializeObject(ValleraWorkorderList), "Vallera-workorder", false);

        }        

        /// <summary>
        /// Creates and saves one workorder per queued assignment, each with its own SaveChanges. If
        /// a later assignment fails, the workorders already saved stay in the database.
        /// </summary>
        private void ImportWorkorder()
        {
            Log.Write($"Importing {ValleraWorkorderList.Count} workorders from vallera between {dtmFetchFrom.ToShortDateString()} and {dtmFetchTo.ToShortDateString()}", "rekylservice");
            foreach (var valleraWorkorder in ValleraWorkorderList)
            {
                Log.Write(JsonConvert.SerializeObject(valleraWorkorder), $"Vallera\\{valleraWorkorder.Code}", false, false);
                string sout;
                bool bout;
                string assignmentFilletInformation = String.Empty;
                // The detail call is used only for NotifierReference. If it reports failure, that
                // text stays empty and the workorder is still created.
                Assignment valleraWorkorderDetails = this.ValleraAPI.Client.GetAssignment(Code: valleraWorkorder.Code,
                    CompanyCode: Config.COMPANY_CODE,
                    MessageCulture: Config.MESSAGE_CULTURE,
                    Message: out sout,
                    Success: out bout);
                if (bout)
                {
                    assignmentFilletInformation = valleraWorkorderDetails.NotifierReference;
                    Log.Write(JsonConvert.SerializeObject(valleraWorkorderDetails), $"Vallera\\{valleraWorkorder.Code}_details", false, false);
                }

                workorder workorder = new workorder();
                // The project is matched on the trimmed project code. A missing project leaves the
                // project fields null and skips the project billing branch further down.
                project project = valleraWorkorder.Project != null ? ProjectList.FirstOrDefault(x => x.str_project == valleraWorkorder.Project.Code.Trim()) : null;
                workorder.str_external_system = "Vallera";
                workorder.int_company = syncConfig.int_company;
                workorder.int_project0 = project?.int_project0;
                workorder.int_project1 = project?.int_project1;
                workorder.int_project2 = project?.int_project2;
                workorder.str_project = project?.str_project;
                workorder.int_debitmethod = Config.DEFAULT_DEBIT_METHOD;
                workorder.int_status = WORKORDER_STATUS_CREATED;
                workorder.str_external_reference = valleraWorkorder.Code;
                workorder.time_created = valleraWorkorder.Date;
                workorder.time_modified = DateTime.Now;
                // Uses StartDate when present and falls back to Date. Both go through
                // RemoveTimestamp.
                workorder.time_start = valleraWorkorder.StartDate?.RemoveTimestamp() ?? valleraWorkorder.Date.RemoveTimestamp();
                // time_end is stored as a short-date string in the current culture's format, or as
                // empty when there is no DueDate.
                workorder.time_end = valleraWorkorder.DueDate?.ToShortDateString() ?? String.Empty;
                workorder.time_status6 = DateTime.Now;
                // Both price list fields read the same meta setting and fall back to an empty
                // string.
                workorder.str_pricelist = MetaSetting.GetSetting(MetaSettingList, "customer_default_pricelist", String.Empty);
                workorder.str_pricelist_separate = MetaSetting.GetSetting(MetaSettingList, "customer_default_pricelist", String.Empty); ;
                workorder.str_workingsite = valleraWorkorder.Project?.Caption;
                workorder.int_ordertype = OrderTypeList.FirstOrDefault(x => x.str_name == valleraWorkorder.ModuleCaption)?.int_no;
                workorder.int_ordertype = CustomValueMap.FindValue<AssignmentListAssignment07491>("vallera", "workorder_ordertype", valleraWorkorder);


                // Builds the description parts in order: caption, description, execution notice
                // with a fixed label, notifier reference with a fixed label, then each row
                // caption. Example: Caption "Leak", ExecutionNotice "n" and one row "r" produce
                // "Leak", NewLine, label, "n", "r". Joining these with NewLine leaves blank lines
                // after "Leak".
                List<string> descriptionList = new List<string>();
                if (!String.IsNullOrEmpty(valleraWorkorder.Caption))
                {
                    descriptionList.Add(valleraWorkorder.Caption);
                    descriptionList.Add(Environment.NewLine);
                }
                if (!String.IsNullOrEmpty(valleraWorkorder.Description))
                {
                    descriptionList.Add(valleraWorkorder.Description);
                    descriptionList.Add(Environment.NewLine);
                }
                if (!String.IsNullOrEmpty(valleraWorkorder.ExecutionNotice))
                {
                    descriptionList.Add("Kommentar:");
                    descriptionList.Add(valleraWorkorder.ExecutionNotice);
                }
                if (!string.IsNullOrEmpty(assignmentFilletInformation))
                {
                    descriptionList.Add("Kontaktperson och telefonnummer om annan än anmälare:");
                    descriptionList.Add(assignmentFilletInformation);
                }
                foreach (var row in valleraWorkorder.Rows)
                {
                    descriptionList.Add(row.Caption);
                }
                // With no parts at all, str_description is left unset.
                if (descriptionList.Any())
                    workorder.str_description = string.Join(Environment.NewLine, descriptionList.ToArray());


                // Contact person is cut to 50 characters, or set to "-" when there is no notifier
                // caption. The separate buyer fields below copy these already shortened values.
                workorder.str_contactperson = valleraWorkorder.NotifierCaption?.Truncate(50) ?? "-";
                workorder.str_contactphone = valleraWorkorder.NotifierCurrentPhoneNumber;
                workorder.str_contactemail = valleraWorkorder.NotifierCurrentElectronicAddress?.Truncate(50);

                // Starts from the notifier reference cut to 25 characters. A matched customer or
                // project overwrites it below.
                workorder.str_invoice_name = assignmentFilletInformation.Truncate(25);
                workorder.str_buyername = valleraWorkorder.NotifierCaption;
                workorder.str_buyerphone = valleraWorkorder.NotifierCurrentPhoneNumber;
                workorder.str_buyeremail = valleraWorkorder.NotifierCurrentElectronicAddress.Truncate(50);

                // The salesman's parameters are parsed as '&'-separated key=value pairs. The first
                // salesman whose valleraId equals the resource code becomes manager. Otherwise the
                // mapped custom value is used, then 0.
                var resourceSalesman = SalesmanList.Select(x => new { x.id, parameters = x.str_parameters.ToKeyValuePair("&") })
                                                .FirstOrDefault(x => x.parameters.ContainsKey(VALLERA_RESOUCE_PARAMETER) && x.parameters[VALLERA_RESOUCE_PARAMETER] == valleraWorkorder.ResourceCode);
                workorder.int_manager = resourceSalesman?.id ?? (CustomValueMap.FindValue<AssignmentListAssignment07491>("vallera", "workorder_manager", valleraWorkorder) ?? 0);

                // The administrator is matched the same way through valleraAdministratorCode.
                // Otherwise the system salesman is used.
                var administratorSalesman = SalesmanList.Select(x => new { x.id, parameters = x.str_parameters.ToKeyValuePair("&") })
                                                .FirstOrDefault(x => x.parameters.ContainsKey(VALLERA_ADMINISTRATOR_PARAMETER) && x.parameters[VALLERA_ADMINISTRATOR_PARAMETER] == valleraWorkorder.AdministratorCode);
                workorder.int_salesman = administratorSalesman?.id ?? SystemSalesmanId;

                // Integer custom fields come from the value mapping for each property.
                // SetResources later reads these same nine values to create scheme rows.
                workorder.int_custom1 = CustomValueMap.FindValue<AssignmentListAssignment07491>("vallera", "workorder_custom1", valleraWorkorder);
                workorder.int_custom2 = CustomValueMap.FindValue<AssignmentListAssignment07491>("vallera", "workorder_custom2", valleraWorkorder);
                workorder.int_custom3 = CustomValueMap.FindValue<AssignmentListAssignment07491>("vallera", "workorder_custom3", valleraWorkorder);
                workorder.int_custom4 = CustomValueMap.FindValue<AssignmentListAssignment07491>("vallera", "workorder_custom4", valleraWorkorder);
                workorder.int_custom5 = CustomValueMap.FindValue<AssignmentListAssignment07491>("vallera", "workorder_custom5", valleraWorkorder);
                workorder.int_custom6 = CustomValueMap.FindValue<AssignmentListAssignment07491>("vallera", "workorder_custom6", valleraWorkorder);
                workorder.int_custom7 = CustomValueMap.FindValue<AssignmentListAssignment07491>("vallera", "workorder_custom7", valleraWorkorder);
                workorder.int_custom8 = CustomValueMap.FindValue<AssignmentListAssignment07491>("vallera", "workorder_custom8", valleraWorkorder);
                workorder.int_custom9 = CustomValueMap.FindValue<AssignmentListAssignment07491>("vallera", "workorder_custom9", valleraWorkorder);
                // Text custom fields take a mapped value from the assignment model instead of an
                // object_value number.
                workorder.str_customtext1 = CustomValueMap.GetModelValue<AssignmentListAssignment07491>("vallera", "workorder_customtext1", valleraWorkorder);
                workorder.str_customtext2 = CustomValueMap.GetModelValue<AssignmentListAssignment07491>("vallera", "workorder_customtext2", valleraWorkorder);
                workorder.str_customtext3 = CustomValueMap.GetModelValue<AssignmentListAssignment07491>("vallera", "workorder_customtext3", valleraWorkorder);
                workorder.str_customtext4 = CustomValueMap.GetModelValue<AssignmentListAssignment07491>("vallera", "workorder_customtext4", valleraWorkorder);
                workorder.str_customtext5 = CustomValueMap.GetModelValue<AssignmentListAssignment07491>("vallera", "workorder_customtext5", valleraWorkorder);
                workorder.str_customtext6 = CustomValueMap.GetModelValue<AssignmentListAssignment07491>("vallera", "workorder_customtext6", valleraWorkorder);
                workorder.str_customtext7 = CustomValueMap.GetModelValue<AssignmentListAssignment07491>("vallera", "workorder_customtext7", valleraWorkorder);
                workorder.str_customtext8 = CustomValueMap.GetModelValue<AssignmentListAssignment07491>("vallera", "workorder_customtext8", valleraWorkorder);
                workorder.str_customtext9 = CustomValueMap.GetModelValue<AssignmentListAssignment07491>("vallera", "workorder_customtext9", valleraWorkorder);

                // Dashes are removed before matching. Example: PayeeCode "556677-8899" is compared
                // as "5566778899" against customers in the sync config's company.
                var orgnumber = valleraWorkorder.PayeeCode?.Replace("-", string.Empty) ?? string.Empty;
                imported_customer imported_customer = string.IsNullOrEmpty(orgnumber) ? null : db.imported_customer.FirstOrDefault(x => x.str_corporateno == orgnumber && x.int_company == syncConfig.int_company);
                // Billing data comes from the imported customer first, otherwise from the project.
                // Each field is also copied to its _separate twin. With neither, the
                // notifier-based invoice name set above is kept.
                if (imported_customer != null)
                {
                    workorder.str_no = imported_customer.str_no;
                    workorder.str_corporateno = imported_customer.str_corporateno;
                    workorder.str_assigner = imported_customer.str_assigner;
                    workorder.str_invoice_address1 = imported_customer.str_invoice_address1;
                    workorder.str_invoice_address2 = imported_customer.str_invoice_address2;
                    workorder.str_invoice_city = imported_customer.str_invoice_city;
                    workorder.str_invoice_email = imported_customer.str_invoice_email;
                    workorder.str_invoice_fax = imported_customer.str_invoice_fax;
                    workorder.str_invoice_mobile = imported_customer.str_invoice_mobile;
                    workorder.str_invoice_name = imported_customer.str_invoice_name.Truncate(25);
                    workorder.str_invoice_phone = imported_customer.str_invoice_phone;
                    workorder.str_invoice_postcode = imported_customer.str_invoice_postcode;
                    workorder.str_invoicemarking = valleraWorkorder.CategoryCaption;
                    workorder.str_no_separate = imported_customer.str_no;
                    workorder.str_corporateno_separate = imported_customer.str_corporateno;
                    workorder.str_assigner_separate = imported_customer.str_assigner;
                    workorder.str_invoice_address1_separate = imported_customer.str_invoice_address1;
                    workorder.str_invoice_address2_separate = imported_customer.str_invoice_address2;
                    workorder.str_invoice_city_separate = imported_customer.str_invoice_city;
                    workorder.str_invoice_email_separate = imported_customer.str_invoice_email;
                    workorder.str_invoice_fax_separate = imported_customer.str_invoice_fax;
                    workorder.str_invoice_mobile_separate = imported_customer.str_invoice_mobile;
                    workorder.str_invoice_name_separate = imported_customer.str_invoice_name.Truncate(25);
                    workorder.str_invoice_phone_separate = imported_customer.str_invoice_phone;
                    workorder.str_invoice_postcode_separate = imported_customer.str_invoice_postcode;
                    // The separate buyer fields copy the contact fields, not the raw notifier
                    // values, so they carry the same truncation and the "-" default.
                    workorder.str_buyername_separate = workorder.str_contactperson;
                    workorder.str_buyerphone_separate = workorder.str_contactphone;
                    workorder.str_buyeremail_separate = workorder.str_contactemail;
                    workorder.str_invoicemarking_separate = valleraWorkorder.CategoryCaption;
                }
                else if (project != null)
                {
                    workorder.str_no = project.str_no;
                    workorder.str_corporateno = project.str_corporateno;
                    workorder.str_assigner = project.str_assigner;
                    workorder.str_invoice_address1 = project.str_invoice_address1;
                    workorder.str_invoice_address2 = project.str_invoice_address2;
                    workorder.str_invoice_city = project.str_invoice_city;
                    workorder.str_invoice_email = project.str_invoice_email;
                    workorder.str_invoice_fax = project.str_invoice_fax;
                    workorder.str_invoice_mobile = project.str_invoice_mobile;
                    workorder.str_invoice_name = project.str_invoice_name.Truncate(25);
                    workorder.str_invoice_phone = project.str_invoice_phone;
                    workorder.str_invoice_postcode = project.str_invoice_postcode;
                    workorder.str_invoicemarking = valleraWorkorder.CategoryCaption;
                    workorder.str_no_separate = project.str_no;
                    workorder.str_corporateno_separate = project.str_corporateno;
                    workorder.str_assigner_separate = project.str_assigner;
                    workorder.str_invoice_address1_separate = project.str_invoice_address1;
                    workorder.str_invoice_address2_separate = project.str_invoice_address2;
                    workorder.str_invoice_city_separate = project.str_invoice_city;
                    workorder.str_invoice_email_separate = project.str_invoice_email;
                    workorder.str_invoice_fax_separate = project.str_invoice_fax;
                    workorder.str_invoice_mobile_separate = project.str_invoice_mobile;
                    workorder.str_invoice_name_separate = project.str_invoice_name.Truncate(25);
                    workorder.str_invoice_phone_separate = project.str_invoice_phone;
                    workorder.str_invoice_postcode_separate = project.str_invoice_postcode;
                    workorder.str_buyername_separate = workorder.str_contactperson;
                    workorder.str_buyerphone_separate = workorder.str_contactphone;
                    workorder.str_buyeremail_separate = workorder.str_contactemail;
                    workorder.str_invoicemarking_separate = valleraWorkorder.CategoryCaption;
                }


                // Saving here assigns workorder.id. The view lookup, SetResources and
                // ImportAttachments all rely on that id.
                db.Entry(workorder).State = System.Data.Entity.EntityState.Added;
                db.SaveChanges();

                // The workorder is read back through workorderview. If the view has no row for
                // this id, no external_sync record is written.
                var workorderView = db.workorderview.FirstOrDefault(x => x.id == workorder.id);
                if (workorderView != null)
                {
                    XSerialization.Serialize<workorderview>(workorderView, null);
                    // Each child element of the serialized view is turned into one line of
                    // str_data.
                    var elementList = XSerialization.Serialize<workorderview>(workorderView, null).Root.Elements().ToList();
                    var serializedWorkorder = new StringBuilder();
                    foreach (var element in elementList)
                    {
                        // Removes the xsi:nil attribute together with its namespace declaration,
                        // including the surrounding spaces, so a null field shrinks to a bare
                        // self-closing tag.
                        string xml = element.ToString().Replace(" xsi:nil=\"true\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" ", String.Empty);
                        // Expands a self-closing tag into an open and close pair. Example:
                        // "<str_no/>" has length 9, so Substring(0, 7) gives "<str_no" and
                        // Substring(1, 6) gives "str_no", producing "<str_no></str_no>".
                        if (xml.EndsWith("/>"))
                            xml = xml.Substring(0, xml.Length - 2) + "></" + xml.Substring(1, xml.Length - 3) + ">";
                        serializedWorkorder.AppendLine(xml);
                    }

                    // Records the new workorder as a sync entry that is already completed: one
                    // attempt, with the executed and completed times set now, and the workorder id
                    // as the writeback id. The object type is 7, the same number as
                    // RESOURCETYPE_WORKORDER.
                    external_sync external_sync = new external_sync
                    {
                        int_company = workorderView.int_company,
                        int_objecttype = 7,
                        int_task = 0,
                        str_data = serializedWorkorder.ToString(),
                        time_created = DateTime.Now,
                        str_updateid  = null,
                        int_salesman = SystemSalesmanId,
                        int_writebackid = workorder.id.ToString(),
                        int_noretry = 0,
                        time_executed = DateTime.Now,
                        int_attempts = 1,
                        time_completed = DateTime.Now,
                        str_debugdata = "Automatisk skapad synkpost som aldrig kommer köras"
                    };

                    db.Entry(external_sync).State = System.Data.Entity.EntityState.Added;
                    db.SaveChanges();
                }

                // Called after the save because the parent scheme rows reference workorder.id.
                SetResources(workorder);

                // Adding the saved workorder lets ImportAttachments find it by external reference
                // within this same run.
                WorkorderList.Add(workorder);
            }
            // Any created workorder marks the run as having updates, even if no file is uploaded
            // later.
            anyUpdates = anyUpdates || ValleraWorkorderList.Any();
        }

        /// <summary>
        /// Collects the resource elements attached to the workorder's nine custom values. For each
        /// valid element it saves a parent scheme for the workorder and a child scheme for the
        /// resource. Example: two resources give four scheme rows, each pair having its own parent.
        /// </summary>
        private void SetResources(workorder workorder)
        {           
            XElement customfieldsXml = new XElement("root");
            customfieldsXml.Add(GetXmlFromObjectValue("workorder_custom1", workorder.int_custom1));
            customfieldsXml.Add(GetXmlFromObjectValue("workorder_custom2", workorder.int_custom2));
            customfieldsXml.Add(GetXmlFromObjectValue("workorder_custom3", workorder.int_custom3));
            customfieldsXml.Add(GetXmlFromObjectValue("workorder_custom4", workorder.int_custom4));
            customfieldsXml.Add(GetXmlFromObjectValue("workorder_custom5", workorder.int_custom5));
            customfieldsXml.Add(GetXmlFromObjectValue("workorder_custom6", workorder.int_custom6));
            customfieldsXml.Add(GetXmlFromObjectValue("workorder_custom7", workorder.int_custom7));
            customfieldsXml.Add(GetXmlFromObjectValue("workorder_custom8", workorder.int_custom8));
            customfieldsXml.Add(GetXmlFromObjectValue("workorder_custom9", workorder.int_custom9));
            // The elements returned by GetXmlFromObjectValue belong to another parsed document.
            // LINQ to XML copies an element that already has a parent when it is added, so the
            // originals are left untouched.
            foreach (var resource in customfieldsXml.Descendants("resource"))
            {
                // A missing attribute gives -1, and the element is then skipped by the check
                // below.
                int resourceType = resource.Attribute("resourcetype")?.Value.ToInt(-1) ?? -1;
                int resourceId = resource.Attribute("id")?.Value.ToInt(-1) ?? -1;
                if (resourceType >= 0 && resourceId >= 0)
                {
                    scheme scheme = new scheme()
                    {
                        int_resourcetype = RESOURCETYPE_WORKORDER,
                        int_resource = workorder.id,
                        int_deleted = 0,
                        time_created = DateTime.Now,
                        time_modified = DateTime.Now
                    };
                    db.Entry(scheme).State = System.Data.Entity.EntityState.Added;
                    // The parent is saved first so that its generated id can be used as the
                    // child's int_parent.
                    db.SaveChanges();

                    scheme childScheme = new scheme()
                    {
                        int_resourcetype = resourceType,
                        int_resource = resourceId,
                        int_deleted = 0,
                        int_parent = scheme.id,
                        time_created = DateTime.Now,
                        time_modified = DateTime.Now
                    };
                    db.Entry(childScheme).State = System.Data.Entity.EntityState.Added;
                    db.SaveChanges();
                }

            }
        }

        /// <summary>
        /// Returns the resource elements stored in the str_xmldata of the object_value matching
        /// this property and value number. It returns an empty sequence when the value is null, the
        /// property is not loaded, or there is no xml data.
        /// </summary>
        private IEnumerable<XElement> GetXmlFromObjectValue(string propertyName, int? value)
        {
            if (value == null)
                return new List<XElement>();
            int? objectPropertyId = ObjectPropertyList.FirstOrDefault(x => x.str_name == propertyName)?.id;
            if (objectPropertyId == null)
                return new List<XElement>();
            object_value objectValue = ObjectValueList.FirstOrDefault(x => x.int_property == objectPropertyId && x.int_no == value);
            if (String.IsNullOrEmpty(objectValue?.str_xmldata))
                return new List<XElement>();
            else
            {
                // The stored xml is wrapped in a root element so that several top-level fragments
                // parse as one document. Malformed xml throws, and Run records that as the sync
                // error.
                var x = XDocument.Parse($"<root>{objectValue.str_xmldata}</root>").Descendants("resource");
                return x;

            }
        }

        /// <summary>
        /// Uploads the collected documents into each matching workorder's "filer" folder. Codes
        /// without a workorder in WorkorderList are passed over.
        /// </summary>
        private void ImportAttachments()
        {
            foreach (var documentData in DocumentDictionary)
            {
                string externalReference = documentData.Key;
                List<Document> valleraDocuments = documentData.Value;

                workorder workorder = WorkorderList.FirstOrDefault(x => x.str_external_reference == externalReference);
                if (workorder != null)
                {
                    string destination = $"workorder/{workorder.id}/filer";
                    foreach (var document in valleraDocuments)
                    {
                        // The existence check uses the same folder and file name as the upload. A
                        // file already present is logged and not sent again, so running the same
                        // attachments twice does not duplicate them.
                        if(!this.ValbeTra.GetJson<bool>("FileManager/FileExists", new FileExists() { Path = destination + "/" + Path.GetFileName(document.Path) } ))
                        {
                            Log.Write($"Uploading file {document.Caption} to {destination}/{Path.GetFileName(document.Path)}", "rekylservice");
                            this.ValbeTra.UploadFiles<string>("FileManager/Upload", new List<UploadFile>() {
                                new UploadFile(){
                                    // The upload name is the file name without extension. The
                                    // content type is derived from the path's extension.
                                    Name = Path.GetFileNameWithoutExtension(document.Path),
                                    Filename = Path.GetFileName(document.Path),
                                    ContentType = MimeMapping.GetMimeMapping(document.Path),
                                    Stream = new MemoryStream(document.File)
                                }
                            }, new Upload()
                            {
                                Path = $"workorder/{workorder.id}/filer",
                                Overwrite = false
                            });
                            // A single uploaded file is enough to let Run stamp time_sync.
                            anyUpdates = true;
                        }
                        else
                        {
                            Log.Write("File exists: " + destination + "/" + Path.GetFileName(document.Path), "rekylservice");
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Closes only a connection that is still open, so it can be called after both successful
        /// and failed runs.
        /// </summary>
        private void CloseConnection()
        {
            if (db.Database.Connection.State == System.Data.ConnectionState.Open)
                db.Database.Connection.Close();
        }

        /// <summary>
        /// Public entry point. Builds a new instance for the given connection string and sync
        /// config and runs it once.
        /// </summary>
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            Workorder wo = new Workorder(dsn, syncConfig);
            wo.Run();
        }

        /// <summary>
        /// Maps the numbered str_parameter fields of the sync config to named settings. Parameters
        /// 8 and 9 are not read here.
        /// </summary>
        internal class ConfigClass
        {
            public string DSN { get; private set; }
            public string VALLERA_ENPOINT { get; private set; }
            public string VALLERA_USERNAME { get; private set; }
            public string VALLERA_PASSWORD { get; private set; }
            public int? DEFAULT_DEBIT_METHOD { get; private set; }
            public string COMPANY_CODE { get; private set; }
            public int MESSAGE_CULTURE { get; private set; }
            public string VALBETRA_ENDPOINT { get; private set; }
            public string VALBETRA_USER { get; private set; }
            public string VALBETRA_PASSWORD { get; private set; }
            public List<string> RESOURCE_GROUPS { get; private set; }
            public List<string> RESOURCE { get; internal set; }

            public ConfigClass(string dsn, external_sync_config syncConfig)
            {
                DSN = dsn;
                VALLERA_ENPOINT = syncConfig.str_parameter1;
                VALLERA_USERNAME = syncConfig.str_parameter2;
                VALLERA_PASSWORD = syncConfig.str_parameter3;
                // DEFAULT_DEBIT_METHOD is null when the parameter is not a number. It is copied as
                // is to each new workorder.
                DEFAULT_DEBIT_METHOD = syncConfig.str_parameter4.ToNullableInt();
                COMPANY_CODE = syncConfig.str_parameter5;
                // Falls back to 1053 when the parameter is not a number. The value is passed to
                // every API call as MessageCulture.
                MESSAGE_CULTURE = syncConfig.str_parameter6.ToInt(1053);
                // Comma lists are trimmed and stripped of blank entries. Example: "A, B,,C " gives
                // ["A","B","C"]. A null parameter makes Split throw here, outside Run's try block,
                // so the exception reaches the caller of the static Run.
                RESOURCE_GROUPS = syncConfig.str_parameter7.Split(',').Select(p => p.Trim()).Where(p => !String.IsNullOrWhiteSpace(p)).ToList();
                RESOURCE = syncConfig.str_parameter13.Split(',').Select(p => p.Trim()).Where(p => !String.IsNullOrWhiteSpace(p)).ToList();
                VALBETRA_ENDPOINT = syncConfig.str_parameter10;
                VALBETRA_USER = syncConfig.str_parameter11;
                VALBETRA_PASSWORD = syncConfig.str_parameter12;
            }
        }
    }
}
