/*
 * Pushes local work order status changes, comments and files to Cityworks, one sync run per
 * external_sync_config row. Run sets the lower time bound dtmFetchFrom from time_sync, or
 * DateTime.MinValue when time_sync is empty. It then creates the two API helpers and loads local
 * and Cityworks data into lists. ExportWorkorder, ExportComments and ExportFiles read those shared
 * lists, so InitAPIInstance and InitData must run first. Each export step sets anyUpdates when it
 * sends something, and only then is time_sync moved to the run start. Any exception is stored in
 * str_syncerror, and the connection is closed in every case.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Newtonsoft.Json;
using MelroroLibrary.Logging;
using System.Xml.Serialization;
using MelroroLibrary.Extensions;
using System.IO;
using System.Web;
using NorbeMex.Extensions.Webclient;
using NorbeMex.Models;

namespace NorbeMex.Export
{
    using JalraTor.EntityFramework;
    using NorbeMex.Models.Request.Ams.Attachments;
    using NorbeMex.Models.Request.Ams.Comment;
    using NorbeMex.Models.Request.Ams.WorkOrder;
    using NorbeMex.Models.Response.Ams.Attachments;
    using NorbeMex.Models.Response.Ams.Comment;
    using NorbeMex.Models.Response.Ams.WorkOrder;
    using MelroroLibrary.Enums;
    using Entities = JalraTor.EntityFramework.Entities;

    /// <summary>
    /// An instance holds state for a single run, and anyUpdates is never reset inside Run. The
    /// static Run therefore builds a new instance for each call.
    /// </summary>
    public class WorkOrder
    {
        #region fields
        /// <summary>
        /// The row as passed in. Its id is used to look up the tracked copy through db whenever
        /// time_sync or str_syncerror is written.
        /// </summary>
        private external_sync_config syncConfig;
        #endregion fields

        #region properties
        internal ConfigClass Config { get; }
        /// <summary>
        /// Lower bound for local changes: work orders, comments and files newer than this are
        /// exported. DateTime.MinValue makes every dated record qualify.
        /// </summary>
        private DateTime dtmFetchFrom;
        /// <summary>
        /// Set by each export step that sends a request or saves a comment. Run advances time_sync
        /// only when this is true.
        /// </summary>
        bool anyUpdates;

        private IntegrationHelper CityWorksAPI;
        private ValbeTra.IntegrationHelper.v1.IntegrationHelper ValbeTra;
        private Entities _db;
        /// <summary>
        /// Connects lazily on first access and opens the connection explicitly, so it stays open
        /// across all queries of the run until CloseConnection.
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

        private List<project> ProjectList { get; set; }
        /// <summary>
        /// Filled by InitData from two queries. A work order that was both modified and commented
        /// on since dtmFetchFrom appears twice.
        /// </summary>
        private List<workorder> WorkorderList { get; set; }
        private List<salesman> SalesmenList { get; set; }
        private List<comment> CommentList { get; set; }

        /// <summary>
        /// Cityworks-side snapshot whose WorkorderList, EmployeeList, CommentList and
        /// AttachmentList are used to match local records by external reference, email, name or
        /// file name.
        /// </summary>
        private CityWorkData CityWorkData { get; set; }
        #endregion properties

        #region constructors.
        /// <summary>
        /// Only stores settings. No connection or API call is made until Run.
        /// </summary>
        public WorkOrder(string dsn, external_sync_config syncConfig)
        {
            this.syncConfig = syncConfig;
            Config = new ConfigClass(dsn, syncConfig);
        }
        #endregion constructors

        #region public methods.
        public void Run()
        {
            try
            {
                // Reset status for new workorders to SKICKA.
                if (syncConfig.int_status == (int)SyncConfigStatus.Sending)
                {
                    db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = null;
                    db.SaveChanges();
                    syncConfig.time_sync = null;
                }

                dtmFetchFrom = syncConfig.time_sync ?? DateTime.MinValue;

                InitAPIInstance();
                // Taken before InitData, so a record changed while the run is in progress has a
                // later timestamp and is picked up again next run instead of being skipped.
                var dtmRunStart = DateTime.Now;
                InitData();
                ExportWorkorder();
                ExportComments();
                ExportFiles();

                // When nothing was sent, time_sync stays put and the next run scans the same
                // window again.
                if (anyUpdates)
                {
                    // Uses local DateTime.Now taken before the data was loaded, the same clock as
                    // the comparisons against time_modified and time_date.
                    db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = dtmRunStart;
                    db.SaveChanges();
                }
            }
            catch (Exception ex)
            {
                db.DiscardPendingChanges();
                // time_sync is not advanced on failure, so the next run starts from the same
                // point. Comments already saved by ExportComments keep their new dates.
                db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).str_syncerror = ex.Message;
                db.SaveChanges();
                Log.Write(ex.Message, "rekylservice", true, true);
                Log.Write(ex.StackTrace, "rekylservice", true, true);
            }
            finally
            {
                // Runs on success and on failure alike.
                CloseConnection();
            }
        }

        /// <summary>
        /// Maps the generic parameter columns to named settings: 1 to 3 for Cityworks, 4 to 6 for
        /// ValbeTra, and 9 for the status filter handed to CityWorkData. Values are copied as they
        /// are, without checks.
        /// </summary>
        internal class ConfigClass
        {
            public string DSN { get; private set; }
            public string CITYWORKS_API_ENDPOINT { get; private set; }
            public string CITYWORKS_API_USER { get; private set; }
            public string CITYWORKS_API_PASSWORD { get; private set; }
            public string VALBETRA_ENDPOINT { get; private set; }
            public string VALBETRA_USER { get; private set; }
            public string VALBETRA_PASSWORD { get; private set; }
            public string FETCH_WORKORDER_WITH_STATUS { get; private set; }

            public ConfigClass(string dsn, external_sync_config syncConfig)
            {
                DSN = dsn;
                CITYWORKS_API_ENDPOINT = syncConfig.str_parameter1;
                CITYWORKS_API_USER = syncConfig.str_parameter2;
                CITYWORKS_API_PASSWORD = syncConfig.str_parameter3;
                VALBETRA_ENDPOINT = syncConfig.str_parameter4;
                VALBETRA_USER = syncConfig.str_parameter5;
                VALBETRA_PASSWORD = syncConfig.str_parameter6;
                FETCH_WORKORDER_WITH_STATUS = syncConfig.str_parameter9;
            }
        }
        #endregion public methods.

        #region private methods.
        /// <summary>
        /// Must run before the export steps, which call CityWorksAPI and ValbeTra.
        /// </summary>
        private void InitAPIInstance()
        {
            CityWorksAPI = IntegrationHelper.Instance(Config.CITYWORKS_API_ENDPOINT, Config.CITYWORKS_API_USER, Config.CITYWORKS_API_PASSWORD);
            ValbeTra = global::ValbeTra.IntegrationHelper.v1.IntegrationHelper.Instance(
                Config.VALBETRA_ENDPOINT, 
                Config.VALBETRA_USER, 
                Config.VALBETRA_PASSWORD
            );
        }

        private void InitData()
        {
            // Get melroro data.
            var workorderStatusNew = (int)WorkorderStatus.New;

            ProjectList = db.project.ToList();
            WorkorderList = db.workorder.Where(
                x =>
                    x.str_external_system == "Cityworks" &&
                    x.time_modified > dtmFetchFrom &&
                    x.int_status != workorderStatusNew).ToList();
            SalesmenList = db.salesman.ToList();

            // Workorder with new comments where comment time_data > dtmFetchFrom.
            var commentTypeWorkorder = (int)CommentType.Workorder;
            // time_date is compared with dtmFetchFrom, and int_reference holds the local work
            // order id.
            CommentList = db.comment.Where(x => x.time_date > dtmFetchFrom && x.int_type == commentTypeWorkorder).ToList();
            var commentWorkorderId = CommentList.Select(x => x.int_reference).ToList();
            // Adds the commented work orders with no system, status or date filter.
            // ExportWorkorder filters them again, but ExportComments and ExportFiles use them as
            // they are.
            WorkorderList.AddRange(db.workorder.Where(x => commentWorkorderId.Contains(x.id)));

            // Get CityWork data.
            CityWorkData = new CityWorkData(Config.CITYWORKS_API_ENDPOINT, Config.CITYWORKS_API_USER,
                Config.CITYWORKS_API_PASSWORD, Config.FETCH_WORKORDER_WITH_STATUS, WorkorderList, true, false);

            // The local list is logged by external reference only, and the Cityworks list in full,
            // each under its own log name.
            Log.Write(JsonConvert.SerializeObject(WorkorderList.Select(x => x.str_external_reference)), "melroro-workorderlist-export", false, false);
            Log.Write(JsonConvert.SerializeObject(CityWorkData.WorkorderList), "cw-workorderlist-export", false, false);
        }

        private void ExportWorkorder()
        {
            // Kolla bara pĺ ändringsdatum i Melroro.
            var workorderList = WorkorderList.Where(x =>
                x.time_modified > dtmFetchFrom &&
                x.int_status != (int)WorkorderStatus.New).ToList();

            if (workorderList.Any())
            {
                foreach (var workorder in workorderList)
                {
                    if (workorder.int_status != null)
                    {

                        // An empty external system is accepted as Cityworks. Such rows arrive only
                        // through the comment query.
                        if (string.IsNullOrEmpty(workorder.str_external_system) || workorder.str_external_system == "Cityworks")
                        {
                            // Matching uses the local external reference against the Cityworks
                            // WorkOrderId. An unmatched work order is logged and gets no request.
                            var cityworkWorkorder = CityWorkData.WorkorderList.FirstOrDefault(x => x.WorkOrderId == workorder.str_external_reference);
                            if (cityworkWorkorder == null)
                            {
                                Log.Write(string.Format("Workorder not found in Cityworks: {0}", workorder.str_external_reference), "rekylservice", true, true);
                            }
                            else
                            {
                                var updateStatus = new Models.Request.Ams.WorkOrder.UpdateStatus
                                {
                                    WorkOrderId = cityworkWorkorder.WorkOrderId
                                };

                                // The supervisor is the salesman whose id equals int_manager. If
                                // there is none, the request goes out without SupervisorSid.
                                var supervisor = SalesmenList.FirstOrDefault(x => x.id == workorder.int_manager);
                                if (supervisor != null)
                                {
                                    int? supervisorSid = null;
                                    // First try is an exact, case-sensitive email match against
                                    // Cityworks employees.
                                    if (!string.IsNullOrEmpty(supervisor.str_email))
                                        supervisorSid = CityWorkData.EmployeeList
                                            .FirstOrDefault(x => x.Email == supervisor.str_email)?.EmployeeSid;

                                    if (!supervisorSid.HasValue)
                                    {
                                        // Fallback by full name, compared without regard to case.
                                        // The name is split at the first space only, so "A B C" is
                                        // searched as "A B C" and as "B C, A". str_name must be
                                        // non-null here, because Contains is called on it.
                                        var nameSearchList = new List<string>();
                                        nameSearchList.Add(supervisor.str_name);
                                        if (supervisor.str_name.Contains(" "))
                                            nameSearchList.Add(string.Join(", ",
                                                Enumerable.Reverse(supervisor.str_name.Split(new char[] { ' ' }, 2))));
                                        supervisorSid = CityWorkData.EmployeeList.FirstOrDefault(x => nameSearchList.Contains(x.FullName, StringComparer.OrdinalIgnoreCase))?.EmployeeSid;
                                    }

                                    if (supervisorSid.HasValue)
                                        updateStatus.SupervisorSid = supervisorSid;
                                }

                                // The five statuses that continue are skipped without any request,
                                // so they never set anyUpdates.
                                switch ((WorkorderStatus)workorder.int_status.Value)
                                {
                                    // Dessa statusar behöver inte skickas till Cityworks.
                                    case WorkorderStatus.New:
                                        continue;
                                    case WorkorderStatus.Canceled:
                                        continue;
                                    case WorkorderStatus.PreStudy:
                                        continue;
                                    case WorkorderStatus.Verified:
                                        continue;
                                    case WorkorderStatus.Information:
                                        continue;
                                    case WorkorderStatus.Ongoing:
                                        // Ongoing sends both actual dates as null.
                                        updateStatus.Status = "PÅGÅR";
                                        updateStatus.ActualStartDate = null;
                                        updateStatus.ActualFinishDate = null;
                                        break;
                                    case WorkorderStatus.Completed:
                                        // Completed uses time_status2 as the finish date. The
                                        // start date is the earliest time report date, else
                                        // time_status0, else time_status2. For example, with no
                                        // time reports and time_status0 empty, start equals
                                        // finish.
                                        updateStatus.Status = "KLAR";
                                        updateStatus.ActualFinishDate = workorder.time_status2;
                                        var timesheetStartDate = db.timereport
                                            .Where(x => x.int_workorder == workorder.id)
                                            .Select(x => x.time_date)
                                            .OrderBy(x => x).FirstOrDefault();
                                        updateStatus.ActualStartDate = timesheetStartDate ?? (workorder.time_status0 ?? workorder.time_status2);
                                        break;
                                }

                                // The flag is set before the call. If the call throws, Run's catch
                                // keeps time_sync unchanged anyway.
                                anyUpdates = true;
                                // The response is not read, so a rejected update that does not
                                // throw goes unnoticed here.
                                CityWorksAPI.GetJson<Models.Response.Ams.WorkOrder.Update>("/Ams/WorkOrder/Update", updateStatus);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Posts each new comment whose work order is loaded locally and exists in Cityworks.
        /// Comments for other work orders are skipped without a log entry.
        /// </summary>
        private void ExportComments()
        {
            if (CommentList.Any())
            {
                foreach (var comment in CommentList)
                {
                    var workorder = WorkorderList.FirstOrDefault(x => x.id == comment.int_reference);


                    if (workorder != null && CityWorkData.WorkorderList.FirstOrDefault(x => x.WorkOrderId == workorder.str_external_reference) != null)
                    {
                        // A comment counts as already sent when Cityworks has one with ActivityId
                        // equal to the local id and DateCreated equal to time_date. time_date is
                        // non-null here, because the query compared it with dtmFetchFrom.
                        if (!CityWorkData.CommentList.Any(x => x.ActivityId == workorder.id.ToString() && x.DateCreated == comment.time_date.Value))
                        {
                            var message = comment.str_comment;
                            var salesman = SalesmenList.FirstOrDefault(x => x.id == comment.int_salesman);
                            if (salesman != null)
                            {
                                // With a known salesman the text becomes "name: comment".
                                // Otherwise it is sent as it is.
                                message = string.Format("{0}: {1}", salesman.str_name, message);
                            }
                            var cwComment = CityWorksAPI.GetJson<Models.Response.Ams.Comment.Add>("/Ams/Comment/Add", new Models.Request.Ams.Comment.Add
                            {
                                ActivityId = workorder.str_external_reference,
                                ActivityType = Enums.CommentActivityType.WorkOrder,
                                Comments = message
                            });

                            comment.time_date = cwComment.Value.DateCreated;
                            db.Entry(comment).State = System.Data.Entity.EntityState.Modified;
                            // Saved per comment, so earlier comments keep their new date even if a
                            // later step fails.
                            db.SaveChanges();
                            anyUpdates = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Asks ValbeTra for paths under "workorder" changed since dtmFetchFrom. Each path is split
        /// on backslashes: segment 1 is the work order id and segment 3 the file name. For example,
        /// "workorder\123\x\a.pdf" gives id 123 and "a.pdf". A path with fewer than four segments
        /// throws, which ends the run through Run's catch.
        /// </summary>
        private void ExportFiles()
        {
            //Get updated files and extract Workorders update id and filenames
            List<string> updatedFiles = ValbeTra.GetJson<List<string>>("FileManager/UpdatedFiles", new ValbeTra.Models.v1.FileManager.RequestModels.UpdatedFiles()
            {
                path = "workorder",
                date = dtmFetchFrom
            });

            foreach (var updatedFile in updatedFiles)
            {
                var splitArray = updatedFile.Split('\\');
                var workorderId = splitArray[1].ToInt(0);
                var fileName = splitArray[3];
                // An id of 0 from ToInt(0) is logged as invalid.
                if (!(workorderId == 0))
                {
                    // Only work orders loaded this run are candidates. A file for a work order not
                    // modified or commented on since dtmFetchFrom is logged as not found, even
                    // when the work order exists locally.
                    var workorder = WorkorderList.FirstOrDefault(x => x.id == workorderId);
                    if (!(workorder == null))
                    {
                        if (string.IsNullOrEmpty(workorder.str_external_system) || workorder.str_external_system == "Cityworks")
                        {
                            // When the Cityworks work order exists, a file is uploaded only if no
                            // attachment of that work order has the same file name
                            // (case-sensitive). A changed file under an existing name is therefore
                            // not sent again.
                            if (CityWorkData.WorkorderList.FirstOrDefault(x =>
                                    x.WorkOrderId == workorder.str_external_reference) == null)
                            {
                                Log.Write(string.Format(
                                        "Workorder not found in Cityworks: {0}",
                                        workorder.str_external_reference), "rekylservice", true,
                                    true);
                            }
                            else if (!CityWorkData.AttachmentList
                                .Where(x => x.WorkOrderId == workorder.str_external_reference)
                                .Select(x => Path.GetFileName(x.Attachment))
                                .ToList()
                                .Contains(fileName))
                            {
                                Log.Write(string.Format("Upload file {0} to workorder {1}", fileName, workorder.str_external_reference), "rekylservice", true, true);
                                // The whole file is downloaded into memory, then sent as the
                                // multipart part "file", with the MIME type taken from its
                                // extension.
                                var fileUpdated = ValbeTra.DownloadFile("FileManager/Download", new ValbeTra.Models.v1.FileManager.RequestModels.Download()
                                    {
                                        path = updatedFile
                                    });

                                // The upload response is only logged.
                                Log.Write(JsonConvert.SerializeObject(CityWorksAPI.UploadFiles<Models.Response.Ams.Attachments.AddWorkOrderAttachment>("/Ams/Attachments/AddWorkOrderAttachment", new List<UploadFile> {
                                    new UploadFile()
                                    {
                                        Filename = fileName,
                                        Name = "file",
                                        ContentType = MimeMapping.GetMimeMapping(fileName),
                                        Stream = new MemoryStream(fileUpdated)
                                    }
                                }, new Models.Request.Ams.Attachments.AddWorkOrderAttachment()
                                {
                                    Comments = string.Empty,
                                    Filename = fileName,
                                    WorkOrderId = workorder.str_external_reference
                                })), "rekylservice", true, true);

                                anyUpdates = true;
                            }
                        }
                    }
                    else
                    {
                        Log.Write(string.Format("Workorder not found: {0} ", workorderId), "rekylservice", true, true);
                    }
                }
                else
                {
                    Log.Write(string.Format("Unvalid workorder id for file{0}", updatedFile), "rekylservice", true, true);
                }
            }
        }

        /// <summary>
        /// Closes the connection opened by the db property, checking its state first.
        /// </summary>
        private void CloseConnection()
        {
            if (db.Database.Connection.State == System.Data.ConnectionState.Open)
            {
                db.Database.Connection.Close();
            }
        }
        #endregion private methods.

        #region static methods.
        /// <summary>
        /// Builds a new instance for each call, so no state carries over between runs.
        /// </summary>
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            var module = new WorkOrder(dsn, syncConfig);
            module.Run();
        }
        #endregion static methods.
    }
}
