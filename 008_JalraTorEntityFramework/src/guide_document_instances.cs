/*
 * Holds a file key, data-structure text and a nullable byte template flag in the range 0 to 255.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class guide_document_instances
    {
        public int id { get; set; }
        public string filekey { get; set; }
        public string datastructure { get; set; }
        public Nullable<byte> istemplate { get; set; }
    }
}
