/*
 * Holds the shared batch size that caps rows written per import run.
 */
using System;

namespace CalraTo
{
    public class GlobalSettings
    {
        public const Int32 BATCH = 100;
    }
}
