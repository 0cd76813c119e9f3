/*
 * Error block of an API response, with key, codes and message.
 */
using System;

namespace CalraTo.Models
{
    public class Error
    {
        public string key { get; set; }
        public Int32 code { get; set; }
        public Int32 errorCode { get; set; }
        public string msg { get; set; }
    }
}
