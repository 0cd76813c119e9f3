/*
 * A named Content string per Ordertype and Salesman; Created and Modified are strings, unlike the
 * DateTime? stamps on the other models.
 */
namespace ValbeTra.Models.v1.WorkOrderTemplates
{
    public class WorkOrderTemplatesBase
    {
        public int Id { get; set; }

        public int? Ordertype { get; set; }

        public int? Salesman { get; set; }

        public string Content { get; set; }

        public string Name { get; set; }

        public string Created { get; set; }

        public string Modified { get; set; }
    }
}
