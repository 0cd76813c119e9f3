/*
 * Pushes local work order changes to Vallera and then uploads any new work order files. Run checks
 * whether to reset the sync point, then sets dtmFetchFrom from the stored sync time. Next it
 * builds the two API clients and loads the candidate work orders. ExportWorkorder then sends each
 * work order's mapped status, resource id and custom7 value. ExportFiles asks the ValbeTra file
 * manager for recently changed files and uploads those not yet attached to the matching
 * assignment. Both export steps read the shared WorkorderList, dtmFetchFrom and the lazily opened
 * db, and they set the anyUpdates and anyFailures flags that decide whether time_sync moves
 * forward.
 */
using ValbeTra.IntegrationHelper.v1;
using ValbeTra.Models.v1.FileManager.RequestModels;
using MelroroLibrary.Enums;
using MelroroLibrary.Extensions;
using IxneTor.Vallera;
using JalraTor.EntityFramework;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml.Linq;
using Log = MelroroLibrary.Logging.Log;

namespace IxneTor.Export {
    /// <summary>
    /// One instance covers a single sync run for one external_sync_config row, and its fields hold
    /// per-run state; the static Run creates a fresh instance each time.
    /// </summary>
    public class Workorder {
        /// <summary>
        /// When set, both exports skip every work order whose external reference differs from the
        /// single literal checked below, logging each rejection instead.
        /// </summary>
        private bool testing = false;

        /// <summary>
        /// Key read from the manager's parameter string to get the Vallera resource id sent with
        /// the status update.
        /// </summary>
        private const string VALLERA_RESOUCE_PARAMETER = "valleraId";

        private external_sync_config syncConfig;

        /// <summary>
        /// Lower bound for both the work order time_modified filter and the file update date; it is
        /// DateTime.MinValue when no sync time is stored, so everything qualifies.
        /// </summary>
        private DateTime dtmFetchFrom;
        /// <summary>
        /// Set by a successful status update or document connection; anyFailures is set only by a
        /// failed status update, so file upload failures never hold the sync time back.
        /// </summary>
        private bool anyUpdates = false;
        private bool anyFailures = false;

        private IntegrationHelper ValleraAPI;
        private ValbeTra.IntegrationHelper.v1.IntegrationHelper ValbeTra;

        /// <summary>
        /// The first access creates the context from Config.DSN and opens its connection
        /// explicitly; later accesses reuse that same context until CloseConnection.
        /// </summary>
        private Entities _db; private Entities db { get { if (_db == null) { _db = Entities.ConnectToSqlServer(Config.DSN); _db.Database.Connection.Open(); } return _db; } }
        internal ConfigClass Config { get; }

        /// <summary>
        /// Filled by InitData; ExportFiles only handles files whose work order id appears in this
        /// list.
        /// </summary>
        List<workorder> WorkorderList { get; set; }
        List<comment> CommentList { get; set; }

        /// <summary>
        /// Only copies settings; no database or network access happens until Run.
        /// </summary>
        public Workorder(string dsn, external_sync_config syncConfig) {
            this.syncConfig = syncConfig;
            Config = new ConfigClass(dsn, syncConfig);
        }

        public void Run() {
            Log.Write("Vallera Export running", "rekylservice", true, true);

            try {
                // A config in Sending status forces a full resend. The stored time_sync is cleared
                // in the database and also in the in-memory copy, because the next step reads
                // syncConfig rather than the database row.
                if (syncConfig.int_status == (int)SyncConfigStatus.Sending) {
                    db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = null;
                    db.SaveChanges();
                    syncConfig.time_sync = null;
                }

                dtmFetchFrom = syncConfig.time_sync ?? DateTime.MinValue;
                // Captured before any export, so a work order modified while the run is in
                // progress has a later time_modified and is picked up again next time.
                DateTime dtmSyncDone = DateTime.Now;

                InitAPIInstance();
                InitData();
                ExportWorkorder();
                ExportFiles();

                // The sync time is only moved forward when something was sent and no status
                // update failed; otherwise the next run fetches from the same point.
                if (anyUpdates && !anyFailures) {
                    db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = dtmSyncDone;
                    db.SaveChanges();
                }
            } catch (Exception ex) {
                // Any exception ends the run early, stores its message on the config row and
                // leaves time_sync unchanged, so the same window is retried.
                db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).str_syncerror = ex.Message;
                db.SaveChanges();
                Log.Write(ex.Message, "rekylservice", true, true);
                Log.Write(ex.StackTrace, "rekylservice", true, true);
            } finally {
                CloseConnection();
            }

            Log.Write("Vallera Export finnish", "rekylservice", true, true);
        }



        /// <summary>
        /// ValleraAPI handles assignments and documents, and ValbeTra lists and downloads files.
        /// The global:: qualifier is needed because inside this class the name ValbeTra refers to
        /// the field, not the namespace.
        /// </summary>
        private void InitAPIInstance() {
            ValleraAPI = IntegrationHelper.Instance(
                Config.VALLERA_ENPOINT,
                Config.VALLERA_USERNAME,
                Config.VALLERA_PASSWORD
            );

            ValbeTra = global::ValbeTra.IntegrationHelper.v1.IntegrationHelper.Instance(
                Config.VALBETRA_ENDPOINT,
                Config.VALBETRA_USER,
                Config.VALBETRA_PASSWORD
            );
        }

        /// <summary>
        /// Loads only Vallera work orders changed after dtmFetchFrom whose status is not NEW.
        /// </summary>
        private void InitData() {
            int workorderStatusNew = (int)MelroroLibrary.Enums.WorkorderStatus.NEW;

            WorkorderList = db.workorder
                .Where(x =>
                    x.str_external_system == "Vallera"
                    && x.time_modified > dtmFetchFrom
                    && x.int_status != workorderStatusNew
                )
                .ToList();
        }

        private void ExportWorkorder() {
            Log.Write("Export workorder to vallera", "rekylservice", true, true);
            string message; bool success;

            List<workorder> workordersToSync = WorkorderList
                .Where(x => x.time_modified > dtmFetchFrom && x.int_status != (int)WorkorderStatus.NEW)
                .ToList();

            if (workordersToSync.Any()) {
                foreach (workorder workorder in workordersToSync) {
                    Log.Write($"Export workorder: {workorder.id} ({workorder.str_external_system})", "rekylservice", true, true);

                    // The literal reference filter applies only while testing is true; otherwise
                    // work orders with an empty or Vallera external system go on to export.
                    if (testing && workorder.str_external_reference != "18-18606") {
                        Log.Write($"Only allow str_external_reference:18-18606, REJECTED: {workorder.str_external_reference}", "rekylservice", true, true);
                    } else if (string.IsNullOrEmpty(workorder.str_external_system) || workorder.str_external_system == "Vallera") {
                        Log.Write($"Export workorder: {workorder.id} ({workorder.str_external_system})", "rekylservice", true, true);

                        // The assignment is fetched first. A null result skips the work order
                        // without marking a failure, so an unknown reference does not block the
                        // sync time.
                        var valleraWorkorderInfo = ValleraAPI.Client.GetAssignment(
                            workorder.str_external_reference, Config.COMPANY_CODE, Config.MESSAGE_CULTURE,
                            out message, out success
                        );

                        if (valleraWorkorderInfo == null) {
                            Log.Write($"Assigment code {workorder.str_external_reference} not found in Vallera", "rekylservice", true, true);
                            continue;
                        }

                        // Writes a per-assignment snapshot before the update; the matching
                        // after-snapshot is logged at the end for comparison.
                        Log.Write(Newtonsoft.Json.JsonConvert.SerializeObject(valleraWorkorderInfo), $"ValleraExport\\vallera-export-{valleraWorkorderInfo.Code}-before", false, false);

                        // Only STARTED maps to Started and COMPLETED to Completed; any other
                        // status hits continue, which moves on to the next work order, so Void is
                        // never sent.
                        AssignmentStatus newStatus = AssignmentStatus.Void;

                        switch ((WorkorderStatus)workorder.int_status) {
                            case WorkorderStatus.STARTED:
                                newStatus = AssignmentStatus.Started;
                                break;

                            case WorkorderStatus.COMPLETED:
                                newStatus = AssignmentStatus.Completed;
                                break;

                            default:
                                continue;
                        }

                        // Resolves the custom7 value row in two steps: the property id named
                        // workorder_custom7 (0 if that property is absent), then the value whose
                        // int_no equals the work order's int_custom7. Its str_name is the default
                        // value sent.
                        int workorderCustom7PropId = db.object_property
                            .FirstOrDefault(x => x.str_name == "workorder_custom7")?.id ?? 0;

                        object_value workorderCustom7 = db.object_value
                            .FirstOrDefault(x =>
                                   x.int_property == workorderCustom7PropId
                                && x.int_no == workorder.int_custom7
                            );

                        string workorderCustom7Value = workorderCustom7?.str_name;

                        try {
                            // str_xmldata is wrapped in a root element so several top-level
                            // elements still parse. For example, <export><Vallera
                            // value="X"/></export> yields "X". Any parse error, or a Vallera
                            // element with no value attribute, is logged and leaves the str_name
                            // value in place.
                            if (workorderCustom7 != null && !string.IsNullOrEmpty(workorderCustom7.str_xmldata)) {
                                XElement exportElement = XDocument
                                    .Parse($"<root>{workorderCustom7.str_xmldata}</root>")
                                    .Root
                                    .Elements()
                                    .FirstOrDefault(x => x.Name.ToString().Equals("export", StringComparison.OrdinalIgnoreCase));

                                if (exportElement != null) {
                                    XElement valleraElement = exportElement.Elements().FirstOrDefault(x => x.Name.ToString().Equals("Vallera", StringComparison.OrdinalIgnoreCase));
                                    if (valleraElement != null) {
                                        // Use the value from the export xml since the Vallera-value is transformed
                                        workorderCustom7Value = valleraElement.Attribute("value").Value;
                                    }
                                }
                            }
                        } catch (Exception ex) {
                            Log.Error(ex, "rekylservice", true, true);
                        }

                        string resourceId = null;
                        // With no matching salesman the parameter dictionary is empty and
                        // resourceId stays null.
                        salesman manager = db.salesman.FirstOrDefault(x => x.id == workorder.int_manager);
                        // Manager parameters are parsed as key/value pairs separated by "&"; with
                        // no manager or no valleraId key the resource id stays null.
                        Dictionary<string, string> managerParams = manager?.str_parameters.ToKeyValuePair("&") ?? new Dictionary<string, string>();

                        if (managerParams.ContainsKey(VALLERA_RESOUCE_PARAMETER)) {
                            resourceId = managerParams[VALLERA_RESOUCE_PARAMETER];
                        }

                        // Every argument is positional. The non-null values are the external
                        // reference, new status, company code, culture, str_customtext2,
                        // resourceId and the custom7 value, so shifting any of them changes which
                        // field is updated.
                        string result = ValleraAPI.Client.UpdateAssignment07401(
                            null, null, workorder.str_external_reference, null, null, newStatus, null, null, null, null,
                            Config.COMPANY_CODE, null, null, null, null, null, null, null, null, null, null, null, null, null,
                            null, null, null, Config.MESSAGE_CULTURE, null, null, null, null, null, null, null, workorder.str_customtext2, null,
                            null, resourceId, null, null, null, null, workorderCustom7Value, out success
                        );

                        // Only a reported success lets the sync time advance, so a failed status
                        // is sent again on the next run.
                        if (success) {
                            anyUpdates = true;
                        } else {
                            anyFailures = true;
                        }

                        Log.Write("Update workorderstatus vallera", "rekylservice", true, true);
                        Log.Write("result: " + result, "rekylservice", true, true);
                        Log.Write("success: " + success.ToString(), "rekylservice", true, true);

                        // Reuses message and success as out parameters, but the flags above have
                        // already been set from the update result. This lookup passes no company
                        // code.
                        Log.Write(Newtonsoft.Json.JsonConvert.SerializeObject(ValleraAPI.Client.GetAssignment(
                            workorder.str_external_reference, null, Config.MESSAGE_CULTURE, out message, out success
                        )), $"ValleraExport\\vallera-export-{valleraWorkorderInfo.Code}-after", false, false);
                    }
                }
            }
        }

        private void ExportFiles() {
            Log.Write("Export files to vallera", "rekylservice", true, true);
            // Requests file paths under "workorder" changed since dtmFetchFrom. Each path is split
            // on backslashes, with segment 1 taken as the work order id and segment 3 as the file
            // name; for example, workorder\123\x\report.pdf gives id 123 and name report.pdf. A
            // path with fewer than four segments throws, and Run's catch ends the run.
            var updatedFiles = ValbeTra.GetJson<List<string>>("FileManager/UpdatedFiles", new UpdatedFiles() {
                path = "workorder",
                date = dtmFetchFrom
            });

            foreach (string file in updatedFiles) {
                var folders = file.Split('\\');
                int workorderId = folders[1].ToInt();
                string fileName = folders[3];

                // An id of 0 cannot match a work order, so the file is logged and skipped.
                if (workorderId == 0) {
                    Log.Write($"Unvalid workorder id for file {file}", "rekylservice", true, true);
                    continue;
                }

                // Files for work orders not in WorkorderList, such as unchanged, NEW or
                // non-Vallera ones, are ignored.
                workorder workorder = WorkorderList.FirstOrDefault(x => x.id == workorderId);
                if (workorder != null) {
                    if (string.IsNullOrEmpty(workorder.str_external_system) || workorder.str_external_system == "Vallera") {
                        if (testing && workorder.str_external_reference != "18-18606") {
                            Log.Write($"Only allow str_external_reference:18-18606, REJECTED: {workorder.str_external_reference}", "rekylservice", true, true);
                        } else {
                            var valleraAssignment = workorder.str_external_reference ?? string.Empty;
                            IxneTor.Vallera.Assignment assignment = ValleraAPI.Client.GetAssignment(
                                valleraAssignment, null, Config.MESSAGE_CULTURE, out string msg, out bool success
                            );

                            Log.Write($"Check if workorder exists in vallera {success.ToString()}", "rekylservice", true, true);

                            // A file counts as already uploaded when any existing document of this
                            // assignment has a Caption exactly equal to the file name (a
                            // case-sensitive comparison), which prevents duplicate uploads on
                            // later runs.
                            if (success) {
                                bool alreadyUploaded = false;
                                ValleraAPI.Client.GetDocumentsConnectedToObject(
                                    Config.COMPANY_CODE, assignment.Code, DocumentConnectionType.Document, null, null,
                                    Config.MESSAGE_CULTURE, true, false, out Uri[] documentUrls, out msg, out IxneTor.Vallera.Document[] documents, out success
                                );

                                foreach (IxneTor.Vallera.Document document in documents) {
                                    if (document.Caption == fileName) {
                                        alreadyUploaded = true;
                                        break;
                                    }
                                }

                                if (!alreadyUploaded) {
                                    Log.Write($"Upload file {fileName} to workorder {valleraAssignment}", "rekylservice", true, true);

                                    byte[] documentBytes = ValbeTra.DownloadFile("FileManager/Download", new Download() {
                                        path = file
                                    });

                                    // The code is the assignment code with the next count appended
                                    // as text; assignment A1 with 2 documents gives A13. The same
                                    // code and document type "1" are used for both creating and
                                    // connecting the document.
                                    string documentCode = assignment.Code + (documents.Count() + 1);
                                    string documentDocType = "1";

                                    EntityErrorInfo error = ValleraAPI.Client.CreateDocument(
                                        fileName, documentCode, Config.COMPANY_CODE, null, documentBytes,
                                        Config.MESSAGE_CULTURE, null, documentDocType, out msg, out string objectDescription,
                                        out CreateEntityResultKind createEntityResultKind, out success
                                    );

                                    Log.Write("Export result", "rekylservice", true, true);
                                    Log.Write("error: " + Newtonsoft.Json.JsonConvert.SerializeObject(error), "rekylservice", true, true);
                                    Log.Write("createEntityResultKind: " + Newtonsoft.Json.JsonConvert.SerializeObject(createEntityResultKind), "rekylservice", true, true);
                                    Log.Write("objectDescription: " + objectDescription, "rekylservice", true, true);
                                    Log.Write("message: " + msg, "rekylservice", true, true);
                                    Log.Write("success: " + success.ToString(), "rekylservice", true, true);

                                    // The connection is attempted only after the document is
                                    // created. Only a successful connection sets anyUpdates, and
                                    // failures here do not set anyFailures.
                                    if (success) {
                                        ValleraAPI.Client.CreateAssingmentDocumentConnection(
                                            assignment.Code, Config.COMPANY_CODE, documentCode, documentDocType,
                                            Config.MESSAGE_CULTURE, out success
                                        );
                                        Log.Write($"Create document connection {documentCode} => {assignment.Code}: {success}", "rekylservice", true, true);

                                        if (success) {
                                            anyUpdates = true;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Called from Run's finally block whether or not the run succeeded.
        /// </summary>
        private void CloseConnection() {
            if (db.Database.Connection.State == System.Data.ConnectionState.Open) {
                db.Database.Connection.Close();
            }
        }

        /// <summary>
        /// Entry point that builds the settings from the given connection string and config row and
        /// performs one run.
        /// </summary>
        public static void Run(string dsn, external_sync_config syncConfig) {
            new Workorder(dsn, syncConfig).Run();
        }

        /// <summary>
        /// Maps the numbered string parameters of the sync config to named settings.
        /// MESSAGE_CULTURE is passed to every Vallera call and falls back to 1053 when parameter 10
        /// does not convert.
        /// </summary>
        internal class ConfigClass {
            public string DSN { get; private set; }
            public string VALLERA_ENPOINT { get; private set; }
            public string VALLERA_USERNAME { get; private set; }
            public string VALLERA_PASSWORD { get; private set; }
            public string VALBETRA_ENDPOINT { get; private set; }
            public string VALBETRA_USER { get; private set; }
            public string VALBETRA_PASSWORD { get; private set; }
            public string COMPANY_CODE { get; private set; }
            public int MESSAGE_CULTURE { get; private set; }

            public ConfigClass(string dsn, external_sync_config syncConfig) {
                this.DSN = dsn;
                this.VALLERA_ENPOINT = syncConfig.str_parameter1;
                this.VALLERA_USERNAME = syncConfig.str_parameter2;
                this.VALLERA_PASSWORD = syncConfig.str_parameter3;
                this.VALBETRA_ENDPOINT = syncConfig.str_parameter4;
                this.VALBETRA_USER = syncConfig.str_parameter5;
                this.VALBETRA_PASSWORD = syncConfig.str_parameter6;
                this.COMPANY_CODE = syncConfig.str_parameter9;
                this.MESSAGE_CULTURE = syncConfig.str_parameter10.ToInt(1053); // Swedish
            }
        }
    }
}
