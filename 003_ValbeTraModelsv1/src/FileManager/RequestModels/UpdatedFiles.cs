/*
 * Carries path, searchPattern and a non-nullable date that reads DateTime.MinValue when unset.
 */
using System;

namespace ValbeTra.Models.v1.FileManager.RequestModels
{
    public class UpdatedFiles
    {
        public string path { get; set; }
        public DateTime date { get; set; }
        public string searchPattern { get; set; }
    }
}
