/*
 * Imports project rows for one company into imported_project, in runs of at most 100 new and 100
 * changed rows. A recreate request first deletes the company's projects and resets the sync time.
 * The view named by str_parameter5 is then fetched as XML, filtered by Last_update, compared with
 * the stored projects and saved in one call. New projects get creation and modification times, and
 * changed ones get a new modification time. The sync time is advanced to the run start only after
 * a run that fetched rows and stayed within both caps, and errors are recorded on the config row.
 */
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Comparing;
using JalraTor.EntityFramework.Mapping;
using MelroroLibrary.Logging;
using MelroroLibrary.Serialization;
using GalleVik.Import.Models;
using Status = Melroro.Enums.ExternalSync.Status;
using System;
using System.Collections.Generic;
using System.Linq;

namespace GalleVik.Import
{
    public class Project
    {
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            using (Entities db = Entities.ConnectToSqlServer(dsn))
            {
                try
                {
                    if (syncConfig.int_status == (int)Status.Recreate)
                    {
                        db.imported_project.RemoveRange(db.imported_project.Where(x => x.int_company == syncConfig.int_company));
                        db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = null;
                        db.SaveChanges();
                        // Resetting the passed config as well as the stored row keeps dtmFetchFrom
                        // at DateTime.MinValue for this run.
                        syncConfig.time_sync = null;
                    }

                    DateTime dtmFetchFrom = (syncConfig.time_sync == null) ? DateTime.MinValue : syncConfig.time_sync.Value;

                    bool done = false;
                    bool addedOk = false;
                    // Captured before the fetch even though it follows the flags, so edits made in
                    // the source while the run is in progress fall after the stored time.
                    DateTime dtmRunStart = DateTime.Now;

                    // Rows earlier than dtmFetchFrom are dropped, and an empty list leaves addedOk
                    // false, so time_sync is not moved.
                    List<Models.Project> agressoProjectList = XSerialization.Deserialize<Models.Project>(IntegrationHelper.Instance(syncConfig).GetViewDataAsXML(syncConfig.str_parameter5).Root.Elements("AgressoQE").ToList()).Where(x => Convert.ToDateTime(x.Last_update) >= dtmFetchFrom).ToList();
                    if (agressoProjectList.Any())
                    {
                        List<imported_project> ourProjectList = db.imported_project.Where(x => x.int_company == syncConfig.int_company).ToList();

                        CompareResult<imported_project, Models.Project> resultProjects = Comparer.CompareList(ourProjectList, agressoProjectList);

                        addedOk = true;
                        // Example: 120 new projects gives done false, so 100 are saved and the
                        // sync time stays the same for the next run.
                        done = resultProjects.Added.Count < 100;
                        foreach (var project in resultProjects.Added.Take(100))
                        {
                            imported_project importedProject = new imported_project().MapToDbObject(project);
                            importedProject.int_company = syncConfig.int_company;
                            // Both timestamps use the local clock at the moment each row is
                            // mapped.
                            importedProject.time_created = DateTime.Now;
                            importedProject.time_modified = DateTime.Now;
                            db.imported_project.Add(importedProject);
                        }

                        done = done && resultProjects.Changes.Count < 100;
                        foreach (var change in resultProjects.Changes.Take(100))
                        {
                            change.DbObject.MapToDbObject(change.Model);
                            // Set after mapping so the mapped values cannot overwrite it.
                            change.DbObject.time_modified = DateTime.Now;
                        }
                        db.SaveChanges();
                    }

                    // Update the sync time if we are 100% OK..
                    if (addedOk && done)
                    {
                        db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = dtmRunStart;
                        db.SaveChanges();
                    }

                    // Null for GC
                    agressoProjectList = null;
                    GC.Collect();
                }
                catch (Exception ex)
                {
                    // A second context records only ex.Message. The open context's unsaved changes
                    // are discarded when it is disposed.
                    using (Entities errorDb = Entities.ConnectToSqlServer(dsn))
                    {
                        errorDb.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).str_syncerror = ex.Message;
                        errorDb.SaveChanges();
                    }
                    return;
                }
            }
        }
    }
}
