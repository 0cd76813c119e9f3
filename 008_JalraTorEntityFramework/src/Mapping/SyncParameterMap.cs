using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace JalraTor.EntityFramework.Mapping
{
    /// <summary>
    /// Reads a mapping held in a sync config parameter and fills it from the given objects.
    /// The mapping is a comma-separated list such as "Dim1=workorder.str_project,imported_customer.str_no".
    /// Each entry is "Key=Source" or a bare "Source", whose key is then "Dim" and its position (the
    /// second entry above gives Dim2). A source is a code from the codes dictionary, a value in
    /// single quotes, or "type.property" read from the first object of that type name. Names
    /// compare without case; entries whose object is missing (null) or whose value is null are
    /// left out of the result.
    /// </summary>
    public static class SyncParameterMap
    {
        public static Dictionary<string, string> GetMappedData(string mapping, params object[] sources)
        {
            return GetMappedData(mapping, new Dictionary<string, string>(), sources);
        }

        public static Dictionary<string, string> GetMappedData(string mapping, Dictionary<string, string> codes, params object[] sources)
        {
            var result = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            if (string.IsNullOrWhiteSpace(mapping))
            {
                return result;
            }

            var codeMap = new Dictionary<string, string>(codes ?? new Dictionary<string, string>(), StringComparer.OrdinalIgnoreCase);
            var objects = (sources ?? new object[0]).Where(x => x != null).ToList();
            string[] entries = mapping.Split(',');

            for (int i = 0; i < entries.Length; i++)
            {
                string entry = entries[i].Trim();
                if (entry.Length == 0)
                {
                    continue;
                }

                string key = "Dim" + (i + 1);
                string source = entry;
                int eq = entry.IndexOf('=');
                if (eq > 0)
                {
                    key = entry.Substring(0, eq).Trim();
                    source = entry.Substring(eq + 1).Trim();
                }

                string value = GetSourceValue(source, codeMap, objects);
                if (value != null)
                {
                    result[key] = value;
                }
            }

            return result;
        }

        private static string GetSourceValue(string source, Dictionary<string, string> codes, List<object> objects)
        {
            if (codes.TryGetValue(source, out string code))
            {
                return code;
            }

            if (source.Length >= 2 && source.StartsWith("'") && source.EndsWith("'"))
            {
                return source.Substring(1, source.Length - 2);
            }

            int dot = source.IndexOf('.');
            if (dot <= 0)
            {
                return null;
            }

            string typeName = source.Substring(0, dot);
            string propertyName = source.Substring(dot + 1);
            object obj = objects.FirstOrDefault(x => x.GetType().Name.Equals(typeName, StringComparison.OrdinalIgnoreCase));
            PropertyInfo prop = obj?.GetType().GetProperty(propertyName, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);

            object value = prop?.GetValue(obj);
            return value == null ? null : Convert.ToString(value);
        }
    }
}
