/*
 * Imports work orders, their attachments and their comments from Cityworks into the local
 * database. The lazily opened `db` context loads local projects, work orders, salesmen, settings
 * and comments. A `CityWorkData` instance supplies the Cityworks side. `Comparer.CompareList`
 * decides which Cityworks work orders and comments are new. New work orders are mapped to a
 * project by asset group, saved one by one, mirrored as a writeback `external_sync` row, and their
 * files are uploaded through the second API client. `Run` fixes the order of the steps, and the
 * shared `anyUpdates` flag decides whether the sync time is advanced.
 */
using MightyLittleGeodesy.Positions;
using Newtonsoft.Json;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Common;
using JalraTor.EntityFramework.Comparing;
using JalraTor.EntityFramework.Mapping;
using ValbeTra.IntegrationHelper;
using ValbeTra.IntegrationHelper.Extensions.Webclient;
using ValbeTra.Models.v1.Db.RequestModels.Query;
using ValbeTra.Models.v1.FileManager.RequestModels;
using NorbeMex.Models;
using NorbeMex.Models.Request;
using NorbeMex.Models.Request.Ams.Attachments;
using MelroroLibrary.Extensions;
using MelroroLibrary.Logging;
using MelroroLibrary.Serialization;
using MelroroEnums;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;

namespace NorbeMex.Import
{
    public class WorkOrder
    {
        /// <summary>
        /// Set by ImportWorkorder when the comparison found added work orders, by ImportAttachments
        /// after each upload, and by ImportComments when new comments exist. Run moves time_sync
        /// forward only when it is true.
        /// </summary>
        private bool anyUpdates = false;
        private external_sync_config syncConfig;
        private IntegrationHelper CityWorksAPI;
        private ValbeTra.IntegrationHelper.v1.IntegrationHelper ValbeTra;
        private Entities _db;
        /// <summary>
        /// Creates the context and opens its connection on first access, and every later access
        /// reuses it. All steps share this one context, so an entity saved by one step is tracked
        /// for the rest of the run. CloseConnection closes the connection in Run's finally block.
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

        internal ConfigClass Config { get; }

        /// <summary>
        /// A coordinate equal to this value is treated as absent. If either X or Y holds it,
        /// ImportWorkorder stores zero latitude and longitude instead of converting.
        /// </summary>
        const double NULL_WOXCOORDINATE = -9999d;
        const double NULL_WOYCOORDINATE = -9999d;

        /// <summary>
        /// Names of the object_property rows loaded into CustomValueMap: nine integer fields and
        /// nine text fields, matching the names passed to FindValue and GetModelValue in
        /// ImportWorkorder.
        /// </summary>
        private List<string> customfields = new List<string>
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
            "workorder_customtext9"
        };

        /// <summary>
        /// Gives names to the numbered string slots of the external_sync_config row, so the rest of
        /// the class reads settings by name.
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
            public string ASSETGROUPMAPPING { get; private set; }
            public string FETCH_WORKORDER_WITH_STATUS { get; private set; }
            public int? DEFAULT_ORDERTYPE { get; private set; }
            public int? DEFAULT_USER_ID { get; private set; }
            public int? DEFAULT_GROUP_ID { get; private set; }
            public int? DEFAULT_DEBIT_METHOD { get; private set; }

            public ConfigClass(string dsn, external_sync_config syncConfig)
            {
                DSN = dsn;
                CITYWORKS_API_ENDPOINT = syncConfig.str_parameter1;
                CITYWORKS_API_USER = syncConfig.str_parameter2;
                CITYWORKS_API_PASSWORD = syncConfig.str_parameter3;
                VALBETRA_ENDPOINT = syncConfig.str_parameter4;
                VALBETRA_USER = syncConfig.str_parameter5;
                VALBETRA_PASSWORD = syncConfig.str_parameter6;
                ASSETGROUPMAPPING = syncConfig.str_parameter7;
                FETCH_WORKORDER_WITH_STATUS = syncConfig.str_parameter9;
                // The four defaults are nullable, and a null is copied as is into the work order's
                // order type and debit method, the salesman's group, or the writeback row's
                // salesman.
                DEFAULT_ORDERTYPE = syncConfig.str_parameter10.ToNullableInt();
                DEFAULT_USER_ID = syncConfig.str_parameter11.ToNullableInt();
                DEFAULT_GROUP_ID = syncConfig.str_parameter12.ToNullableInt();
                DEFAULT_DEBIT_METHOD = syncConfig.str_parameter13.ToNullableInt();
            }
        }

        /// <summary>
        /// Loaded once per run by InitData. WorkorderList and SalesmenList are appended to as rows
        /// are created, so lookups later in the same run see them.
        /// </summary>
        private List<project> ProjectList { get; set; }
        private List<workorder> WorkorderList { get; set; }
        private List<salesman> SalesmenList { get; set; }
        private List<comment> CommentList { get; set; }
        private List<meta_setting> MetaSettingList { get; set; }
        private CustomValueMap CustomValueMap { get; set; }
        private CityWorkData CityWorkData { get; set; }
        /// <summary>
        /// Result of comparing local work orders with the Cityworks ones. Only its Added set is
        /// read, both to create work orders and to exclude them in ImportAttachments.
        /// </summary>
        private CompareResult<workorder, WorkOrderImport> WorkorderChanges { get; set; }
        /// <summary>
        /// Only stores the configuration. No connection is opened and no API is called until Run.
        /// </summary>
        public WorkOrder(string dsn, external_sync_config syncConfig)
        {
            this.syncConfig = syncConfig;
            Config = new ConfigClass(dsn, syncConfig);
        }

          

        /// <summary>
        /// The steps depend on this order: the API clients and data must be loaded before any
        /// import, and ImportAttachments relies on WorkorderChanges and on work orders already
        /// saved. A failure in any step skips the later steps and is recorded instead of thrown.
        /// </summary>
        public void Run()
        {
            try
            {
                Log.Write("Start workOrder import from Cityworks", "rekylservice", true, true);
                InitAPIInstance();
                var dtmRunStart = DateTime.Now;
                InitData();
                ImportWorkorder();
                ImportAttachments();
                ImportComments();
                if (anyUpdates)
                {
                    // The sync time is written only when something was added. A run that finds
                    // nothing new leaves the previous time_sync in place, so the attachment cutoff
                    // does not move forward. It is the time before Cityworks was read, so an
                    // attachment added while the run goes on is not left behind the cutoff.
                    db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = dtmRunStart;
                    db.SaveChanges();
                }
            }
            catch (Exception exc)
            {
                // Entities still marked Added belong to the step that failed. Detaching them keeps
                // the SaveChanges below, which writes the error, from inserting them. Rows saved
                // earlier in the run stay in the database, because every record is saved on its
                // own.
                foreach (var entry in db.ChangeTracker.Entries().Where(x => x.State == System.Data.Entity.EntityState.Added).ToList())
                {
                    entry.State = System.Data.Entity.EntityState.Detached;
                }
                // The exception message is kept on the sync configuration row. The stack trace and
                // inner message go only to the log.
                db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).str_syncerror = exc.Message;
                db.SaveChanges();
                Log.Write(exc.Message, "rekylservice", true, true);
                Log.Write(exc.StackTrace, "rekylservice", true, true);
                if (exc.InnerException != null)
                {
                    Log.Write(exc.InnerException.Message, "rekylservice", true, true);
                }
            }
            finally
            {
                CloseConnection();
            }
        }

        /// <summary>
        /// Two clients are set up. CityWorksAPI downloads attachment contents, and ValbeTra checks
        /// for files and uploads them.
        /// </summary>
        private void InitAPIInstance()
        {
            CityWorksAPI = IntegrationHelper.Instance(
                Config.CITYWORKS_API_ENDPOINT,
                Config.CITYWORKS_API_USER,
                Config.CITYWORKS_API_PASSWORD
            );

            this.ValbeTra = global::ValbeTra.IntegrationHelper.v1.IntegrationHelper.Instance(
                    Config.VALBETRA_ENDPOINT,
                    Config.VALBETRA_USER,
                    Config.VALBETRA_PASSWORD
            );
        }

        private void InitData()
        {
            ProjectList = db.project.ToList();
            // Only work orders with no external system, or with "Cityworks", take part. Rows from
            // other systems are neither compared nor found by external reference in
            // ImportAttachments.
            WorkorderList = db.workorder.Where(x => (x.str_external_system ?? "") == "" || x.str_external_system == "Cityworks").ToList();
            SalesmenList = db.salesman.ToList();
            MetaSettingList = db.meta_setting.ToList();
            // Limited to the same comment type that ImportComments gives to imported comments, so
            // comments imported before are in the comparison set.
            int commentTypeWorkorder = (int)Comment_Types.ARBETSORDER;
            CommentList = db.comment.Where(x => x.int_type == commentTypeWorkorder).ToList();

            // Receives the Cityworks credentials, the status filter and the local work orders. Its
            // WorkorderList, AttachmentList, CommentList and EmployeeList are the Cityworks data
            // that every later step reads.
            CityWorkData = new CityWorkData(
                Config.CITYWORKS_API_ENDPOINT,
                Config.CITYWORKS_API_USER,
                Config.CITYWORKS_API_PASSWORD,
                Config.FETCH_WORKORDER_WITH_STATUS,
                WorkorderList,
                false,
                true
            );

            // Writes the fetched Cityworks work orders as JSON to their own log.
            Log.Write(JsonConvert.SerializeObject(CityWorkData.WorkorderList), "cw-workorder-list", false, false);

            CustomValueMap = new CustomValueMap
            {
                PropertyList = db.object_property.Where(x => customfields.Contains(x.str_name)).ToList()
            };
            // PropertyIdList is read from the map, so PropertyList has to be assigned first, as in
            // the initializer above. Only values that belong to the custom field properties are
            // loaded.
            CustomValueMap.ValueList = db.object_value.Where(x => CustomValueMap.PropertyIdList.Contains(x.int_property.Value)).ToList();

            // Must run after WorkorderList is loaded. Its Added set drives all work order
            // creation.
            WorkorderChanges = Comparer.CompareList<workorder, WorkOrderImport>(WorkorderList, CityWorkData.WorkorderList);
        }

        private void ImportWorkorder()
        {

            // Keys are lower-cased, so an asset group matches the mapping whatever its case, while
            // the project is found by an exact str_project match. For example, key "Water" with
            // value "P100" becomes "water" and points to the project named "P100", or to null if
            // no project has that name. Two keys that differ only by case make Add throw, and Run
            // then records the error.
            Dictionary<string, project> assetgroupProject = new Dictionary<string, project>();
            var assetGroupKeyValuePair = Config.ASSETGROUPMAPPING.ToKeyValuePair();
            foreach (string key in assetGroupKeyValuePair.Keys)
            {
                assetgroupProject.Add(key.ToLower(), ProjectList.FirstOrDefault(x => x.str_project == assetGroupKeyValuePair[key]));
            }

            foreach (WorkOrderImport cwWorkorder in WorkorderChanges.Added)
            {
                // A work order whose asset group has no mapping is only logged. No row or file is
                // created for it.
                if (!assetgroupProject.ContainsKey(cwWorkorder.AssetGroup.ToLower()))
                {
                    Log.Write($"Project for { cwWorkorder.AssetGroup } does not exists!", "rekylservice", true, true);
                    continue;
                }

                // Copies the mapped fields from the Cityworks model. The assignments below then
                // set or override the fields that the mapping does not supply.
                var workorder = Mapping.MapToDbObject<workorder>(new workorder(), cwWorkorder);
                project project = assetgroupProject[cwWorkorder.AssetGroup.ToLower()];
                workorder.str_external_system = "Cityworks";
                workorder.int_company = syncConfig.int_company;
                workorder.int_project0 = project.int_project0;
                workorder.int_project1 = project.int_project1;
                workorder.int_project2 = project.int_project2;
                workorder.str_project = project.str_project;
                // Status 6 is stamped with time_status6 at the same moment the row is created.
                workorder.int_status = 6;
                workorder.time_created = DateTime.Now;
                workorder.time_modified = DateTime.Now;
                workorder.time_status6 = DateTime.Now;
                workorder.int_debitmethod = Config.DEFAULT_DEBIT_METHOD;
                // DateTime.MinValue stands for "no date". Start then becomes null and end becomes
                // an empty string. Otherwise start keeps only the date, and end is the short date
                // text.
                workorder.time_start = cwWorkorder.ProjStartDate == DateTime.MinValue ? (DateTime?)null : cwWorkorder.ProjStartDate.RemoveTimestamp();
                workorder.time_end = cwWorkorder.ProjFinishDate == DateTime.MinValue ? String.Empty : cwWorkorder.ProjFinishDate.ToShortDateString();
                // The same default price list from meta settings fills both the main and the
                // separate price list fields.
                workorder.str_pricelist = workorder.str_pricelist_separate = MetaSetting.GetSetting(MetaSettingList, "customer_default_pricelist", string.Empty);
                List<string> worders = new List<string>
                {
                    cwWorkorder.Location,
                    cwWorkorder.Instruction
                };
                // Location and instruction are joined on two lines. string.Join treats a null part
                // as empty, so a missing location leaves an empty first line.
                workorder.str_description = string.Join(Environment.NewLine, worders.ToArray());

                // The requester is looked up among the Cityworks employees by SID to get name,
                // phone and email. If no employee matches, only the free-text requester name is
                // used and phone and email are not set here.
                EmployeeBase requestedBy = CityWorkData.EmployeeList.FirstOrDefault(x => x.EmployeeSid == cwWorkorder.RequestedBySid);

                if (requestedBy != null)
                {
                    workorder.str_contactperson = string.Format("{0} {1}", requestedBy.FirstName, requestedBy.LastName);
                    workorder.str_contactphone = requestedBy.WorkPhone;
                    workorder.str_contactemail = requestedBy.Email;
                }
                else
                {
                    workorder.str_contactperson = cwWorkorder.RequestedBy;
                }

                workorder.str_workingsite = cwWorkorder.WOAddress;
                workorder.int_ordertype = Config.DEFAULT_ORDERTYPE;
                workorder.int_manager = 0;

                //custom fields
                workorder.int_custom1 = CustomValueMap.FindValue("cityworks", "workorder_custom1", cwWorkorder);
                workorder.int_custom2 = CustomValueMap.FindValue("cityworks", "workorder_custom2", cwWorkorder);
                workorder.int_custom3 = CustomValueMap.FindValue("cityworks", "workorder_custom3", cwWorkorder);
                workorder.int_custom4 = CustomValueMap.FindValue("cityworks", "workorder_custom4", cwWorkorder);
                workorder.int_custom5 = CustomValueMap.FindValue("cityworks", "workorder_custom5", cwWorkorder);
                workorder.int_custom6 = CustomValueMap.FindValue("cityworks", "workorder_custom6", cwWorkorder);
                workorder.int_custom7 = CustomValueMap.FindValue("cityworks", "workorder_custom7", cwWorkorder);
                workorder.int_custom8 = CustomValueMap.FindValue("cityworks", "workorder_custom8", cwWorkorder);
                workorder.int_custom9 = CustomValueMap.FindValue("cityworks", "workorder_custom9", cwWorkorder);
                workorder.str_customtext1 = CustomValueMap.GetModelValue("cityworks", "workorder_customtext1", cwWorkorder);
                workorder.str_customtext2 = CustomValueMap.GetModelValue("cityworks", "workorder_customtext2", cwWorkorder);
                workorder.str_customtext3 = CustomValueMap.GetModelValue("cityworks", "workorder_customtext3", cwWorkorder);
                workorder.str_customtext4 = CustomValueMap.GetModelValue("cityworks", "workorder_customtext4", cwWorkorder);
                workorder.str_customtext5 = CustomValueMap.GetModelValue("cityworks", "workorder_customtext5", cwWorkorder);
                workorder.str_customtext6 = CustomValueMap.GetModelValue("cityworks", "workorder_customtext6", cwWorkorder);
                workorder.str_customtext7 = CustomValueMap.GetModelValue("cityworks", "workorder_customtext7", cwWorkorder);
                workorder.str_customtext8 = CustomValueMap.GetModelValue("cityworks", "workorder_customtext8", cwWorkorder);
                workorder.str_customtext9 = CustomValueMap.GetModelValue("cityworks", "workorder_customtext9", cwWorkorder);

                //Address project fields
                workorder.str_corporateno = project.str_corporateno;
                workorder.str_assigner = project.str_assigner;
                workorder.str_invoice_address1 = project.str_invoice_address1;
                workorder.str_invoice_address2 = project.str_invoice_address2;
                workorder.str_invoice_city = project.str_invoice_city;
                workorder.str_invoice_email = project.str_invoice_email;
                workorder.str_invoice_fax = project.str_invoice_fax;
                workorder.str_invoice_mobile = project.str_invoice_mobile;
                workorder.str_invoice_name = project.str_invoice_name;
                workorder.str_invoice_phone = project.str_invoice_phone;
                workorder.str_invoice_postcode = project.str_invoice_postcode;

                //Separate address fields
                workorder.str_no_separate = project.str_no;
                workorder.str_assigner_separate = project.str_assigner;
                workorder.str_invoice_address1_separate = project.str_invoice_address1;
                workorder.str_invoice_address2_separate = project.str_invoice_address2;
                workorder.str_invoice_city_separate = project.str_invoice_city;
                workorder.str_invoice_email_separate = project.str_invoice_email;
                workorder.str_invoice_fax_separate = project.str_invoice_fax;
                workorder.str_invoice_mobile_separate = project.str_invoice_mobile;
                workorder.str_invoice_name_separate = workorder.str_contactperson;

                //Buyer project fields
                workorder.str_buyername_separate = workorder.str_contactperson;
                workorder.str_buyerphone_separate = workorder.str_contactphone;
                workorder.str_buyeremail_separate = workorder.str_contactemail;
                workorder.str_invoice_phone_separate = project.str_invoice_phone;
                workorder.str_invoice_postcode_separate = project.str_invoice_postcode;

                workorder.str_invoicemarking_separate = cwWorkorder.Shop;

                

                // Both coordinates must be present. In the SWEREF 99 16 30 projection, Y is passed
                // as the northing and X as the easting, and the position is then converted to
                // WGS84 degrees.
                if (cwWorkorder.WOYCoordinate != NULL_WOYCOORDINATE && cwWorkorder.WOXCoordinate != NULL_WOXCOORDINATE)
                {
                    SWEREF99Position swref99 = new SWEREF99Position(cwWorkorder.WOYCoordinate, cwWorkorder.WOXCoordinate, SWEREF99Position.SWEREFProjection.sweref_99_16_30);
                    var wgs84 = swref99.ToWGS84();
                    workorder.dec_latitude = (decimal?)wgs84.Latitude;
                    workorder.dec_longitude = (decimal?)wgs84.Longitude;
                }
                else
                {
                    // A missing position is stored as zero latitude and longitude, not as null.
                    workorder.dec_latitude = new decimal?(new decimal());
                    workorder.dec_longitude = new decimal?(new decimal());
                }

                // Saved right away so the database assigns the id. The view lookup, the writeback
                // row and the upload path below all need it.
                db.Entry<workorder>(workorder).State = System.Data.Entity.EntityState.Added;
                db.SaveChanges();

                // The new row is read back through workorderview, and the view's serialized XML
                // elements become the writeback data.
                var workorderview = db.workorderview.FirstOrDefault(x => x.id == workorder.id);
                if (workorderview != null)
                {
                    workorderview.Serialize();
                    StringBuilder data = new StringBuilder();
                    var Elements = workorderview.Serialize().Root.Elements().ToList();
                    foreach (var element in Elements)
                    {
                        // Removes the nil attribute text and then expands a self-closing element
                        // into an open and close pair. For example, `<str_note xsi:nil="true"
                        // xmlns:xsi="…" />` first becomes `<str_note/>`. Substring(0, len-2) then
                        // gives "<str_note" and Substring(1, len-3) gives "str_note", so the
                        // result is `<str_note></str_note>`.
                        string str = element.ToString().Replace(" xsi:nil=\"true\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" ", string.Empty);
                        if (str.EndsWith("/>"))
                        {
                            str = str.Substring(0, str.Length - 2) + "></" + str.Substring(1, str.Length - 3) + ">";
                        }
                        data.AppendLine(str);
                    }

                    // The writeback row is created already executed and completed, with one
                    // attempt and the default user as salesman.
                    external_sync externalSync = new external_sync
                    {
                        int_company = workorderview.int_company,
                        int_objecttype = (int)Data_Objects.ARBETSORDER,
                        int_task = (int)Sync_Task.WRITEBACK,
                        str_data = data.ToString(),
                        time_created = DateTime.Now,
                        str_updateid = null,
                        int_salesman = Config.DEFAULT_USER_ID,
                        int_writebackid = workorderview.id.ToString(),
                        int_noretry = 0,
                        time_executed = DateTime.Now,
                        int_attempts = 1,
                        time_completed = DateTime.Now,
                        str_debugdata = "Automatisk skapad synkpost som aldrig kommer köras"
                    };
                    db.Entry<external_sync>(externalSync).State = System.Data.Entity.EntityState.Added;
                    db.SaveChanges();
                }

                // Keeps the in-memory list in step with the table for the rest of the run.
                WorkorderList.Add(workorder);

                // Attachments of the new work order are downloaded by type: work order and request
                // attachments use different endpoints, and any other type is skipped. Each file is
                // held fully in memory.
                List<UploadFile> files = new List<UploadFile>();
                foreach (AttachmentBase cwAttachment in cwWorkorder.WorkOrderAttachments)
                {
                    string method = string.Empty;
                    object obj = null;

                    if(cwAttachment is WOAttachment )
                    {
                        method = "/Ams/Attachments/DownloadWorkOrderAttachment";
                        obj = new DownloadWorkOrderAttachment { AttachmentId = cwAttachment.Id };
                    } else if (cwAttachment is RequestAttachment)
                    {
                        method = "/Ams/Attachments/DownloadRequestAttachment";
                        obj = new DownloadRequestAttachment { AttachmentId = cwAttachment.Id };
                    }

                    if (!String.IsNullOrEmpty(method) && obj != null)
                    {
                        byte[] fileStream = CityWorksAPI.DownloadData(method, obj);

                        files.Add(new UploadFile
                        {
                            Name = Path.GetFileNameWithoutExtension(cwAttachment.Attachment),
                            Filename = Path.GetFileName(cwAttachment.Attachment),
                            ContentType = MimeMapping.GetMimeMapping(cwAttachment.Attachment),
                            Stream = new MemoryStream(fileStream)
                        });
                    }
                }

                // All files of the work order go up in one call to its own folder, without
                // overwriting.
                if (files.Any())
                {
                    this.ValbeTra.UploadFiles<string>("FileManager/Upload",
                        files,
                        new Upload
                        {
                            Path = String.Format("workorder/{0}/filer", workorder.id),
                            Overwrite = false
                        });
                }
            }

            // True whenever the comparison found added work orders, even if every one of them was
            // skipped for an unmapped asset group.
            anyUpdates = anyUpdates || (WorkorderChanges.Added.Any());
        }

        /// <summary>
        /// Uploads attachments that are new in Cityworks for work orders that already existed. Work
        /// orders added in this run are skipped, since ImportWorkorder already uploaded their
        /// files.
        /// </summary>
        private void ImportAttachments()
        {

            List<string> addedWorkorders = WorkorderChanges.Added.Select(x => x.WorkOrderId).ToList();
            foreach (AttachmentBase attachment in CityWorkData.AttachmentList.Where(x => !addedWorkorders.Contains(x.WorkOrderId)))
            {
                // time_sync is the value loaded with the configuration, not refreshed during the
                // run. Attachments attached strictly before it are skipped: with time_sync 10:00,
                // one from 09:59 is skipped and one from 10:00 is processed. Without a time_sync,
                // every attachment is considered.
                if(syncConfig.time_sync.HasValue)
                {
                    if (syncConfig.time_sync.Value > attachment.DateTimeAttached)
                    {
                        continue;
                    }
                }

                // Found by external reference. An attachment whose work order is not in the local
                // list is skipped without logging.
                workorder wo = WorkorderList.FirstOrDefault(x => x.str_external_reference == attachment.WorkOrderId);
                if (wo != null)
                {
                    string remoteFilePath = String.Format("workorder/{0}/filer", wo.id);

                    // The check uses the file name in the work order's folder. A file already
                    // there is logged and not downloaded, and the upload itself also refuses to
                    // overwrite.
                    if (!this.ValbeTra.GetJson<bool>("FileManager/FileExists", new FileExists { Path = remoteFilePath + "/" + Path.GetFileName(attachment.Attachment) }))
                    {
                        string method = string.Empty;
                        object obj = null;

                        if (attachment is WOAttachment)
                        {
                            method = "/Ams/Attachments/DownloadWorkOrderAttachment";
                            obj = new DownloadWorkOrderAttachment { AttachmentId = attachment.Id };
                        }
                        else if (attachment is RequestAttachment)
                        {
                            method = "/Ams/Attachments/DownloadRequestAttachment";
                            obj = new DownloadRequestAttachment { AttachmentId = attachment.Id };
                        }

                        if (!String.IsNullOrEmpty(method) && obj != null)
                        {
                            byte[] fileStream = CityWorksAPI.DownloadData(method, obj);

                            this.ValbeTra.UploadFiles<string>("FileManager/Upload",
                                new List<UploadFile>
                                {
                                    new UploadFile
                                    {
                                        Name = Path.GetFileNameWithoutExtension(attachment.Attachment),
                                        Filename = Path.GetFileName(attachment.Attachment),
                                        ContentType = MimeMapping.GetMimeMapping(attachment.Attachment),
                                        Stream = new MemoryStream(fileStream)
                                    }
                                },
                                new Upload
                                {
                                    Path = String.Format("workorder/{0}/filer", wo.id),
                                    Overwrite = false
                                });

                            // Set only after an actual upload, so a run where every file already
                            // exists does not advance time_sync.
                            anyUpdates = true;
                        }
                    }
                    else
                    {
                        Log.Write("File exists: " + remoteFilePath + "/" + Path.GetFileName(attachment.Attachment), "rekylservice", true, true);
                    }
                }
            }
        }

        private void ImportComments()
        {
            // The local comments of the work order type are compared with the Cityworks comments,
            // and only the Added set is imported.
            var commentresult = Comparer.CompareList<comment, CommentRecord>(this.CommentList, this.CityWorkData.CommentList);
            foreach (CommentRecord cwComment in commentresult.Added)
            {
                comment comment = Mapping.MapToDbObject<comment>(new comment(), cwComment);
                // The author must resolve to a salesman before the comment is saved. This may
                // insert a new salesman first.
                salesman newOwner = FindOrCreateSalesman(cwComment.AuthorSid);
                comment.int_system = 0;
                comment.int_salesman = newOwner.id;
                comment.int_type = (int)Comment_Types.ARBETSORDER;

                // Each comment is saved on its own, so comments saved before a later failure
                // remain in the database.
                db.Entry<comment>(comment).State = System.Data.Entity.EntityState.Added;
                db.SaveChanges();
            }

            anyUpdates = anyUpdates || (commentresult.Added.Any());
        }

        /// <summary>
        /// Runs from Run's finally block. Accessing db here opens a connection if none was created
        /// yet, and that connection is closed straight away.
        /// </summary>
        private void CloseConnection()
        {
            if (db.Database.Connection.State == ConnectionState.Open)
            {
                db.Database.Connection.Close();
            }
        }

        /// <summary>
        /// Maps a Cityworks employee SID to a local salesman. An unknown SID falls back to the
        /// salesman whose id is DEFAULT_USER_ID. A known employee is matched by email or by name,
        /// or else created.
        /// </summary>
        private salesman FindOrCreateSalesman(int employeeId)
        {
            EmployeeBase employee = this.CityWorkData.EmployeeList.FirstOrDefault(x => x.EmployeeSid == employeeId);
            if (employee == null)
            {
                return SalesmenList.FirstOrDefault(x => x.id == Config.DEFAULT_USER_ID);
            }

            salesman salesman = null;
            // With an email, the match is an exact, case-sensitive email comparison. Without one,
            // the trimmed "First Last" name is compared case-insensitively, and Trim keeps a
            // missing last name from leaving a trailing space.
            if (!String.IsNullOrEmpty(employee.Email))
            {
                salesman = SalesmenList.FirstOrDefault(x => x.str_email == employee.Email);
            } else
            {
                string fullName = String.Format("{0} {1}", employee.FirstName, employee.LastName).Trim().ToLower();
                salesman = SalesmenList.FirstOrDefault(x => x.str_name.ToLower() == fullName);
            }

            if (salesman == null)
            {
                // New salesmen get the default group and the sync company and are saved at once,
                // so the id is available for the comment.
                salesman = new salesman
                {
                    str_email = employee.Email,
                    str_name = String.Format("{0} {1}", employee.FirstName, employee.LastName).Trim(),
                    int_group = Config.DEFAULT_GROUP_ID,
                    int_company = syncConfig.int_company,
                    time_created = DateTime.Now,
                    time_modified = DateTime.Now,
                    int_deleted = 0,
                    int_status = 0
                };
                db.Entry(salesman).State = System.Data.Entity.EntityState.Added;
                db.SaveChanges();

                // Added to the cached list so later comments by the same employee reuse this
                // salesman instead of creating another.
                SalesmenList.Add(salesman);
            }

            return salesman;
        }

        /// <summary>
        /// Builds an importer for one configuration row and runs it once. Every call gets a fresh
        /// instance with its own context and lists.
        /// </summary>
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            WorkOrder workOrder = new WorkOrder(dsn, syncConfig);
            workOrder.Run();
        }
    }
}
