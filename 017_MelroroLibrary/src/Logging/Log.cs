using System;
using System.IO;

namespace MelroroLibrary.Logging
{
    /// <summary>
    /// Appends lines to a log file named after <c>file</c> in the program's logs folder, one file per
    /// day ("rekylservice-MM-dd-yyyy.log"), as the program's own log does. A name with a
    /// backslash (e.g. "Vallera\\123") writes into a subfolder. Logging never throws.
    /// </summary>
    public static class Log
    {
        private static readonly object padlock = new object();

        /// <param name="timestamp">Starts the line with the current time and " - ".</param>
        /// <param name="daily">Adds the date to the file name; without it one file holds every day.</param>
        public static void Write(string text, string file = "rekylservice", bool timestamp = true, bool daily = true)
        {
            try
            {
                lock (padlock)
                {
                    string folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "logs");
                    string path = Path.Combine(folder, (file ?? "rekylservice").Replace('\\', Path.DirectorySeparatorChar)
                        + (daily ? "-" + DateTime.Now.ToString("MM-dd-yyyy") : string.Empty) + ".log");
                    Directory.CreateDirectory(Path.GetDirectoryName(path));
                    File.AppendAllText(path, (timestamp ? DateTime.Now + " - " : string.Empty) + text + Environment.NewLine);
                }
            }
            catch (Exception)
            {
            }
        }

        public static void Error(Exception exception, string file = "rekylservice", bool timestamp = true, bool daily = true)
        {
            Write(exception?.ToString(), file, timestamp, daily);
        }
    }
}
