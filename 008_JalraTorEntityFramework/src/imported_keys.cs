/*
 * Pairs a key_id string with an rfid string, a required int id and an optional Guid.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class imported_keys
    {
        public int id { get; set; }
        public string key_id { get; set; }
        public string rfid { get; set; }
        public Guid? guid_id { get; set; }
    }
}
