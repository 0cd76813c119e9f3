/*
 * Holds the integer ids of scales to delete.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Bookmark
{
    public class DeleteScales
    {
        public List<int> ScaleIds { get; set; }
    }
}
