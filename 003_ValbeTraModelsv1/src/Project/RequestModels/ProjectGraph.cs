/*
 * Project record tagged EntityName("project", "projectview"), plus its related work orders.
 */
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.Workorder.RequestModels;
using System.Collections.Generic;

namespace ValbeTra.Models.v1.Project.RequestModels
{
    [EntityName("project", "projectview")]
    public class ProjectGraph : ProjectBase
    {
        /// <summary>
        /// Work orders are matched on all three keys, Project0, Project1 and Project2, just as
        /// WorkorderGraph.Project matches back.
        /// </summary>
        [Relationship("Project0", "Project0")]
        [Relationship("Project1", "Project1")]
        [Relationship("Project2", "Project2")]
        [Access("workorderlist")]
        public List<WorkorderGraph> WorkorderList { get; set; }
    }
}
