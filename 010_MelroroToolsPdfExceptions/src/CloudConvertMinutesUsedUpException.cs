/*
 * Declares an exception type that adds no data to Exception, so callers can catch this specific
 * failure by type.
 */
#region

using System;
using System.Runtime.Serialization;

#endregion

namespace Melroro.Tools.Pdf.Exceptions {
    public class CloudConvertMinutesUsedUpException : Exception {
        public CloudConvertMinutesUsedUpException() { }
        /// <summary>
        /// Lets the base Exception rebuild the message and inner exception during deserialization.
        /// </summary>
        protected CloudConvertMinutesUsedUpException(SerializationInfo info, StreamingContext context) : base(info, context) { }
        public CloudConvertMinutesUsedUpException(string message) : base(message) { }
        public CloudConvertMinutesUsedUpException(string message, Exception innerException) : base(message, innerException) { }
    }
}
