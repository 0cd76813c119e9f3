/*
 * Holds the integer ids of bookmarks to delete.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Bookmark
{
    public class DeleteBookmarks
    {
        public List<int> BookmarkIds { get; set; }
    }
}
