/*
 * Base request whose MetaData is never null when read.
 */
using System.Web;

namespace ValbeTra.Models.v1
{
    public class RequestBase
    {
        private MetaData _metadata;
        public MetaData MetaData
        {
            get
            {
                // A missing or null-assigned MetaData is replaced by a fresh one, with Take 1000,
                // on the next read.
                if (_metadata == null)
                {
                    _metadata = new MetaData();
                }
                return _metadata;
            }
            set
            {
                _metadata = value;
            }
        }
    }
}
