/*
 * Builds str_project from the int_project0/1/2 parts, reading a null part as 0, through
 * ProjectString.Generate. The result overwrites the old value, and a project0 of 0 gives an empty
 * string (see CommonTests).
 */
using System.Collections.Generic;
using JalraTor.EntityFramework.Common;

namespace JalraTor.EntityFramework.Extensions
{
    /// <summary>
    /// Sets str_project from the int_project0/1/2 triple in the format the meta settings give.
    /// </summary>
    public static class ProjectStringExtension
    {
        public static void SetProjectString(this project project, List<meta_setting> settings)
        {
            project.str_project = ProjectString.Generate(project.int_project0 ?? 0, project.int_project1 ?? 0, project.int_project2 ?? 0, settings);
        }

        public static void SetProjectString(this workorder workorder, List<meta_setting> settings)
        {
            workorder.str_project = ProjectString.Generate(workorder.int_project0 ?? 0, workorder.int_project1 ?? 0, workorder.int_project2 ?? 0, settings);
        }
    }
}
