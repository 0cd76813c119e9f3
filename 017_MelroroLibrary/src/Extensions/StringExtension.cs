using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace MelroroLibrary.Extensions
{
    public static class StringExtension
    {
        /// <summary>The number in the text, or <paramref name="def"/> when it is empty or not a whole number.</summary>
        public static int ToInt(this string s, int def = 0)
        {
            return s.ToNullableInt() ?? def;
        }

        public static int? ToNullableInt(this string s)
        {
            int value;
            return int.TryParse(s?.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out value) ? value : (int?)null;
        }

        /// <summary>True for "true" (any case) and for any non-zero number; false otherwise.</summary>
        public static bool ToBoolean(this string s)
        {
            s = s?.Trim() ?? string.Empty;
            bool flag;
            if (bool.TryParse(s, out flag))
                return flag;
            return s.ToInt(0) != 0;
        }

        /// <summary>
        /// Turns tabs, line breaks, non-breaking and other special spaces into plain spaces and
        /// drops zero-width characters, so texts typed in different places compare equal.
        /// </summary>
        public static string RemoveSpecialWhitespaces(this string s)
        {
            if (s == null)
                return null;
            var sb = new StringBuilder(s.Length);
            foreach (char c in s)
            {
                if (c == '\u200B' || c == '\u200C' || c == '\u200D' || c == '\uFEFF')
                    continue;
                sb.Append(char.IsWhiteSpace(c) ? ' ' : c);
            }
            return sb.ToString();
        }

        /// <summary>The first <paramref name="maxLength"/> characters; null stays null.</summary>
        public static string Truncate(this string s, int maxLength)
        {
            if (s == null || s.Length <= maxLength)
                return s;
            return s.Substring(0, maxLength);
        }

        /// <summary>
        /// The path itself when no file has it, else the first free "name (n).ext" beside it.
        /// </summary>
        public static string UniqueFilename(this string path)
        {
            if (!File.Exists(path))
                return path;
            string folder = Path.GetDirectoryName(path);
            string name = Path.GetFileNameWithoutExtension(path);
            string extension = Path.GetExtension(path);
            for (int n = 1; ; n++)
            {
                string candidate = Path.Combine(folder, $"{name} ({n}){extension}");
                if (!File.Exists(candidate))
                    return candidate;
            }
        }

        /// <summary>
        /// Parses "key=value" pairs split by <paramref name="separator"/> (default ";"), e.g.
        /// "valleraId=12&amp;valleraAdministratorCode=AB" with "&amp;". Keys and values are trimmed,
        /// empty entries skipped, a later key replaces an earlier one. Null gives an empty dictionary.
        /// </summary>
        public static Dictionary<string, string> ToKeyValuePair(this string s, string separator = ";")
        {
            var result = new Dictionary<string, string>();
            if (string.IsNullOrEmpty(s))
                return result;
            foreach (string entry in s.Split(new[] { separator }, StringSplitOptions.RemoveEmptyEntries))
            {
                int index = entry.IndexOf('=');
                string key = (index < 0 ? entry : entry.Substring(0, index)).Trim();
                if (key.Length == 0)
                    continue;
                result[key] = index < 0 ? string.Empty : entry.Substring(index + 1).Trim();
            }
            return result;
        }
    }

    public static class DateTimeExtension
    {
        /// <summary>The date with the time of day set to midnight.</summary>
        public static DateTime RemoveTimestamp(this DateTime date)
        {
            return date.Date;
        }
    }
}
