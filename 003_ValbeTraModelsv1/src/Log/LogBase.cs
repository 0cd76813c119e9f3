/*
 * One log entry: the session and Salesman ids, ScriptName, free-text Details, a SubjectTable name
 * paired with an int SubjectId, and a TimeStamp.
 */
using System;

namespace ValbeTra.Models.v1.Log
{
    public class LogBase
    {
        public int Id { get; set; }

        public int? SessionId { get; set; }

        public int? Salesman { get; set; }

        public string ScriptName { get; set; }

        public string Details { get; set; }

        public string SubjectTable { get; set; }

        public int? SubjectId { get; set; }

        public DateTime? TimeStamp { get; set; }
    }
}
