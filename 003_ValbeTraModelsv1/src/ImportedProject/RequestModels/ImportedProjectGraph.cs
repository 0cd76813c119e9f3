/*
 * Adds nothing to ImportedProjectBase beyond the EntityName attribute, whose value is
 * imported_project.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.ImportedProject;

namespace ValbeTra.Models.v1.ImportedProject.RequestModels
{
    [EntityName("imported_project")]
    public class ImportedProjectGraph : ImportedProjectBase
    {
    }
}
