/*
 * Extends WorkOrderBase with an Instruction string and a list of AttachmentBase items, which may
 * be WOAttachment or RequestAttachment.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace NorbeMex.Models
{
    /// <summary>
    /// XmlInclude lets XmlSerializer handle those two subclasses inside the AttachmentBase list.
    /// </summary>
    [XmlInclude(typeof(WOAttachment))]
    [XmlInclude(typeof(RequestAttachment))]
    public class WorkOrderImport : WorkOrderBase
    {
        public string Instruction { get; set; }
        public List<AttachmentBase> WorkOrderAttachments { get; set; }
        public WorkOrderImport()
        {
            WorkOrderAttachments = new List<AttachmentBase>();
        }
    }
}
