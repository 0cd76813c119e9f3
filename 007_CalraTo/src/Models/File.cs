/*
 * JSON shape of a file record returned in a FileList, with upload details and links to a client,
 * user or order. activity, appointment and contact are typed object, so Json.NET keeps whatever
 * JSON value arrives there.
 */
using System;

namespace CalraTo.Models
{
    public class File
    {
        public Int32 id { get; set; }
        /// <summary>
        /// The @ prefix lets private and public serve as property names because both are C#
        /// keywords; on extension it has no effect, since that is not a keyword.
        /// </summary>
        public Int32 @private { get; set; }
        public string @extension { get; set; }
        public string type { get; set; }
        public string entity { get; set; }
        public string mimetype { get; set; }
        public string filename { get; set; }
        public Int32 size { get; set; }
        public Int32 @public { get; set; }
        public string encryptedCustomerId { get; set; }
        public Int32 entityId { get; set; }
        public DateTime uploadDate { get; set; }
        public object activity { get; set; }
        public object appointment { get; set; }
        public object contact { get; set; }
        public Client client { get; set; }
        public User user { get; set; }
        public Order order { get; set; }
        public DateTime indexDate { get; set; }
        public bool userRemovable { get; set; }
        public bool userEditable { get; set; }

    }
}
