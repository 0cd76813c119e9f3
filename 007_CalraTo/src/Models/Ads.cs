/*
 * Holds click and impression counts as read from the API JSON.
 */
using System;

namespace CalraTo.Models
{
    public class Ads
    {
        public Int32 clicks { get; set; }
        public Int32 impressions { get; set; }
    }
}
