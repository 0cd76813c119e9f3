/*
 * Work order tagged EntityName("workorder") with its salesman, manager and project attached.
 */
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.Project.RequestModels;
using ValbeTra.Models.v1.Salesman.RequestModels;
using MelroroLibrary.Enums;

namespace ValbeTra.Models.v1.Workorder.RequestModels
{
    [EntityName("workorder")]
    public class WorkorderGraph : WorkorderBase
    {
        /// <summary>
        /// Salesman and Manager are both SalesmanGraph, joined from SalesmanId and ManagerId to Id.
        /// </summary>
        [Relationship("SalesmanId", "Id")]
        [Access("salesmanlist")]
        public SalesmanGraph Salesman { get; set; }

        [Relationship("ManagerId", "Id")]
        [Access("salesmanlist")]
        public SalesmanGraph Manager { get; set; }

        /// <summary>
        /// Uses the same three keys as ProjectGraph.WorkorderList, so the two graphs reference each
        /// other.
        /// </summary>
        [Relationship("Project0", "Project0")]
        [Relationship("Project1", "Project1")]
        [Relationship("Project2", "Project2")]
        [Access("projectlist")]
        public ProjectGraph Project { get; set; }
    }
}
