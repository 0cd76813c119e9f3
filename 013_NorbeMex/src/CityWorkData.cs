/*
 * Fetches work orders and their related data through an IntegrationHelper when the object is
 * constructed, and exposes the results in public lists. The constructor chooses how work orders
 * are found. It either searches every domain and keeps the listed statuses, or it asks for the
 * external references held in the caller's records. It then runs the other loads in a fixed order.
 * Instructions, attachments, service requests and comments are all fetched for, or filtered
 * against, WorkorderList, so that list must be filled first. Id lists are sent in slices of batch
 * ids, and FindConnectedRequest reads the filled lists afterwards.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ValbeTra;
using ValbeTra.IntegrationHelper;
using NorbeMex.Models;
using NorbeMex.Enums;
using MelroroLibrary.Extensions;
using JalraTor.EntityFramework;

namespace NorbeMex
{
    public class CityWorkData
    {
        #region Constants

        /// <summary>
        /// Number of ids sent per call; for example, 230 ids go out as Skip/Take slices of 100, 100
        /// and 30.
        /// </summary>
        private const int batch = 100;

        #endregion
        #region Private Instance Variables

        /// <summary>
        /// One helper is built from the url and credentials and used by every load method.
        /// </summary>
        private IntegrationHelper Instance;

        /// <summary>
        /// Parsed by splitting on commas only, so each entry must match a work order Status
        /// exactly, spaces included.
        /// </summary>
        private List<string> statusList;

        /// <summary>
        /// The caller's local records; their str_external_reference values drive by-reference
        /// loading and let LoadComments turn remote activity ids into local ids.
        /// </summary>
        private List<workorder> melroro_workorderList;

        #endregion
        #region Public Class Fields

        /// <summary>
        /// Filled first; later loads look up items here by WorkOrderId and add instructions and
        /// attachments to them.
        /// </summary>
        public List<WorkOrderImport> WorkorderList;

        /// <summary>
        /// Holds work order attachments plus copies of request attachments that LoadServiceRequests
        /// tied to a loaded work order.
        /// </summary>
        public List<AttachmentBase> AttachmentList;

        public List<RequestWorkOrder> RequestWorkOrderList;

        public List<RequestBase> RequestList;

        public List<RequestAttachment> RequestAttachmentList;

        public List<CommentRecord> CommentList;

        public List<EmployeeBase> EmployeeList;

		#endregion

		#region Constructors

		/// <summary>
		/// Every remote call happens here, so a new instance is either fully loaded or the
		/// constructor throws the exception from whichever load failed.
		/// </summary>
		public CityWorkData(string api_url, string api_username, string api_password,string fetch_workorder_with_status,List<workorder> workorderList, bool loadWorkordersByReference = false, bool loadInstructions=true)
        {
            Instance = IntegrationHelper.Instance(api_url, api_username, api_password);
            statusList = fetch_workorder_with_status.Split(',').ToList();
            melroro_workorderList = workorderList;
            WorkorderList = new List<WorkOrderImport>();
            AttachmentList = new List<AttachmentBase>();
            RequestWorkOrderList = new List<RequestWorkOrder>();
            RequestList = new List<RequestBase>();
            RequestAttachmentList = new List<RequestAttachment>();
            CommentList = new List<CommentRecord>();
            EmployeeList = new List<EmployeeBase>();

			if (loadWorkordersByReference)
            {
                LoadWorkordersByReference();
            }
            else
            {
                LoadWorkorders();
            }

			// Instructions are the only optional step; attachments, requests, comments and
			// employees always load, in this order.
			if (loadInstructions)
            {
                LoadInstructions();
            }

			LoadAttachments();

			LoadServiceRequests();

			LoadComments();

			LoadEmployees();
		}

		#endregion


		/// <summary>
		/// Gets all domains, searches work orders in all of them with no result cap, then fetches
		/// full records slice by slice and keeps only those whose Status is in statusList.
		/// </summary>
		private void LoadWorkorders()
        {
            var response1 = Instance.GetJson<NorbeMex.Models.Response.Authentication.Domains>("/Authentication/Domains", null);
            var response2 = Instance.GetJson<NorbeMex.Models.Response.Ams.WorkOrder.Search>("/Ams/WorkOrder/Search",
                new NorbeMex.Models.Request.Ams.WorkOrder.Search
                {
                    DomainIds = response1.Value.Select(x => x.DomainId).ToList(),
                    MaxResults = int.MaxValue
                });
            int n = batch;
            for (int i = 0; i < (int)response2.Value.Count; i += n)
            {
                var response3 = Instance.GetJson<NorbeMex.Models.Response.Ams.WorkOrder.ByIds>("/Ams/WorkOrder/ByIds",
                            new NorbeMex.Models.Request.Ams.WorkOrder.ByIds
                            {
                                WorkOrderIds = response2.Value.Skip(i).Take(n).ToList()
                            });
				foreach (var workorder in response3.Value.Where(x => statusList.Contains(x.Status)))
				{
					WorkorderList.Add(workorder.As<WorkOrderImport>());
				}
            }
        }

        /// <summary>
        /// Makes one call with every non-empty external reference, with no slicing and no status
        /// filter; local records without a reference are skipped.
        /// </summary>
        private void LoadWorkordersByReference()
        {

            var response = Instance.GetJson<NorbeMex.Models.Response.Ams.WorkOrder.ByIds>("/Ams/WorkOrder/ByIds",
                new NorbeMex.Models.Request.Ams.WorkOrder.ByIds
                {
                    WorkOrderIds = melroro_workorderList.Where(x => !string.IsNullOrEmpty(x.str_external_reference)).Select(x => x.str_external_reference).ToList()
                });

            WorkorderList.AddRange(response.Value.Select(x => x.As<WorkOrderImport>()));
        }

        /// <summary>
        /// The response maps a work order id to instruction text; each key must be an id in
        /// WorkorderList, because FirstOrDefault otherwise gives null and the assignment throws.
        /// </summary>
        private void LoadInstructions()
        {
            for (int i = 0; i < WorkorderList.Count; i += batch)
            {
                var response = Instance.GetJson<NorbeMex.Models.Response.Ams.WorkOrder.InstructionsByWorkOrderIds>("/Ams/WorkOrder/InstructionsByWorkOrderIds",
                    new NorbeMex.Models.Request.Ams.WorkOrder.InstructionsByWorkOrderIds
                    {
                        WorkOrderIds = WorkorderList.Skip(i).Take(batch).Select(x => x.WorkOrderId).ToList()
                    });
                foreach (string key in response.Value.Keys)
                {
                    WorkorderList.FirstOrDefault(x => x.WorkOrderId == key).Instruction = response.Value[key];
                }
            }
        }

        /// <summary>
        /// Each returned attachment goes onto its work order's WorkOrderAttachments and into the
        /// flat AttachmentList, so that collection must already exist on every loaded work order.
        /// </summary>
        private void LoadAttachments()
        {
            for (int i = 0; i < WorkorderList.Count; i += batch)
            {
                var response = Instance.GetJson<NorbeMex.Models.Response.Ams.Attachments.WorkOrderAttachments>("/Ams/Attachments/WorkOrderAttachments",
                    new NorbeMex.Models.Request.Ams.Attachments.WorkOrderAttachments
                    {
                        WorkOrderIds = WorkorderList.Skip(i).Take(batch).Select(x => x.WorkOrderId).ToList()
                    });
                foreach (var attachment in response.Value)
                {
                    WorkorderList.FirstOrDefault(x => x.WorkOrderId == attachment.WorkOrderId).WorkOrderAttachments.Add(attachment);
                }
                AttachmentList.AddRange(response.Value);
            }
        }

        /// <summary>
        /// Finds requests that have a work order and keeps only the links whose work order was
        /// loaded. It then fetches details and attachments for the kept requests and adds copies of
        /// those attachments to the linked work orders.
        /// </summary>
        private void LoadServiceRequests()
        {
            var response1 = Instance.GetJson<NorbeMex.Models.Response.Ams.ServiceRequest.Search>("/Ams/ServiceRequest/Search",
                new NorbeMex.Models.Request.Ams.ServiceRequest.Search
                {
                    HasWorkOrder = true,
                    MaxResults = int.MaxValue
                });
            for (int i = 0; i < (int)response1.Value.Count; i += batch)
            {
				// A manual enumerator with try/finally disposal, equivalent to a foreach over the
				// links returned for this slice.
				IEnumerator<RequestWorkOrder> enumerator = Instance.GetJson<NorbeMex.Models.Response.Ams.ServiceRequest.RequestWorkOrder>("/Ams/ServiceRequest/RequestWorkOrders",
							new NorbeMex.Models.Request.Ams.ServiceRequest.RequestWorkOrders
							{
								RequestIds = response1.Value.Skip(i).Take(batch).ToList()
							}).Value.GetEnumerator();

                try
                {
                    while (enumerator.MoveNext())
                    {
                        RequestWorkOrder requestWorkOrder = enumerator.Current;
                        // Links to work orders outside WorkorderList are dropped here, so later
                        // steps see only loaded work orders.
                        if (!WorkorderList.Any(x => x.WorkOrderId == requestWorkOrder.WorkOrderId))
                        {
                            continue;
                        }
                        RequestWorkOrderList.Add(requestWorkOrder);
                    }
                }
                finally
                {
                    if (enumerator != null)
                    {
                        enumerator.Dispose();
                    }
                }
            }
            // Both calls use the same slice of kept links, so request details and request
            // attachments cover the same request ids; a request with two kept links appears twice
            // in that id list.
            for (int i = 0; i < (int)RequestWorkOrderList.Count; i += batch)
            {
                var response2 = Instance.GetJson<NorbeMex.Models.Response.Ams.ServiceRequest.ByIds>("/Ams/ServiceRequest/ByIds",
                    new NorbeMex.Models.Request.Ams.ServiceRequest.ByIds
                    {
                        RequestIds = RequestWorkOrderList.Skip(i).Take(batch).Select(x => x.RequestId).ToList()
                    });
                RequestList.AddRange(response2.Value);
                var response3 = Instance.GetJson<NorbeMex.Models.Response.Ams.Attachments.RequestAttachments>("/Ams/Attachments/RequestAttachments",
                    new NorbeMex.Models.Request.Ams.Attachments.RequestAttachments
                    {
                        RequestIds = RequestWorkOrderList.Skip(i).Take(batch).Select(x => x.RequestId).ToList()
                    });
                RequestAttachmentList.AddRange(response3.Value);
            }
            foreach (RequestAttachment attachment in RequestAttachmentList)
            {
                // A request linked to several work orders matches only its first kept link, so its
                // attachments go to that one work order.
                RequestWorkOrder request = RequestWorkOrderList.FirstOrDefault(x => x.RequestId == attachment.RequestId);
                WorkOrderImport workorder = WorkorderList.FirstOrDefault(x => x.WorkOrderId == request.WorkOrderId);
                if (workorder == null)
                {
                    continue;
                }
                // The copy carries WorkOrderId so it can sit beside work order attachments;
                // RequestId is not copied onto it.
                RequestAttachment requestAttachment = new RequestAttachment()
                {
                    Id = attachment.Id,
                    Attachment = attachment.Attachment,
                    AttachedBy = attachment.AttachedBy,
                    AttachedBySid = attachment.AttachedBySid,
                    Comments = attachment.Comments,
                    DateTimeAttached = attachment.DateTimeAttached,
                    WorkOrderId = workorder.WorkOrderId
                };
                workorder.WorkOrderAttachments.Add(requestAttachment);
                AttachmentList.Add(requestAttachment);
            }
        }

        /// <summary>
        /// Fetches comments for each slice of work order ids; the response groups them by activity
        /// id.
        /// </summary>
        private void LoadComments()
        {
            for (int i = 0; i < WorkorderList.Count; i += batch)
            {
                var commentList = Instance.GetJson<NorbeMex.Models.Response.Ams.Comment.ByActivityIds>(
                        "/Ams/Comment/ByActivityIds",
                        new NorbeMex.Models.Request.Ams.Comment.ByActivityIds
                        {
                            ActivityType = CommentActivityType.WorkOrder,
                            ActivityIds = WorkorderList.Skip(i).Take(batch).Select(x => x.WorkOrderId).ToList()
                        });

                foreach (string key in commentList.Value.Keys)
                {
                    foreach (CommentRecord comment in commentList.Value[key])
                    {
                        // A comment is kept only if a local record has this activity id as its
                        // str_external_reference; a work order found by the status search with no
                        // local record loses its comments.
                        workorder melroroWorkorder = melroro_workorderList.FirstOrDefault(x => x.str_external_reference == comment.ActivityId);
                        if (melroroWorkorder == null)
                        {
                            continue;
                        }
                        // ActivityId now holds the local id as text; for example, a match on local
                        // id 12 gives "12".
                        comment.ActivityId = melroroWorkorder.id.ToString();
                        CommentList.Add(comment);
                    }
                }
            }
        }

        /// <summary>
        /// A single call for every employee, inactive ones included.
        /// </summary>
        private void LoadEmployees()
        {
            var response = Instance.GetJson<NorbeMex.Models.Response.Ams.Employee.All>("/Ams/Employee/All",
                    new NorbeMex.Models.Request.Ams.Employee.All
                    {
                        IncludeInactive = true
                    });
            EmployeeList.AddRange(response.Value);
        }

        /// <summary>
        /// Returns the loaded requests linked to the given work order id through
        /// RequestWorkOrderList, or an empty list when there are none; only data loaded at
        /// construction is searched.
        /// </summary>
        public List<RequestBase> FindConnectedRequest(string workorderId)
        {
            List<int> connectedRequestIDList = RequestWorkOrderList.Where(x => x.WorkOrderId == workorderId).Select(x => x.RequestId).ToList();
            return RequestList.Where(x => connectedRequestIDList.Contains(x.RequestId)).ToList();
        }
	}
}
