using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace MelroroLibrary.Formatting
{
    public static class Formater
    {
        private static readonly object padlock = new object();

        /// <summary>
        /// Formats the current time with a date pattern, then fills each run of '#' with a running
        /// number of that many digits: "'K58'yyMMdd'##'" gives K5826121501, then K5826121502, and
        /// starts at 01 again the next day; "'80'######" counts 80000001, 80000002, ... The last
        /// number for each text is kept in sequences.txt in the program folder, so a restart does
        /// not hand out a number twice.
        /// </summary>
        public static string DateAndSequenceFormat(string pattern)
        {
            string text = DateTime.Now.ToString(pattern, CultureInfo.InvariantCulture);
            if (!text.Contains("#"))
                return text;

            lock (padlock)
            {
                string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sequences.txt");
                var last = new Dictionary<string, int>();
                if (File.Exists(file))
                    foreach (var parts in File.ReadAllLines(file).Select(x => x.Split('\t')).Where(x => x.Length == 2))
                        last[parts[0]] = int.Parse(parts[1], CultureInfo.InvariantCulture);

                int next;
                last.TryGetValue(text, out next);
                last[text] = ++next;
                File.WriteAllLines(file, last.Select(x => x.Key + "\t" + x.Value.ToString(CultureInfo.InvariantCulture)));

                return Regex.Replace(text, "#+", m => next.ToString(CultureInfo.InvariantCulture).PadLeft(m.Length, '0'));
            }
        }
    }
}
