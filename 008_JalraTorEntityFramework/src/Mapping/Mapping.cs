using System;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;

namespace JalraTor.EntityFramework.Mapping
{
    /// <summary>
    /// Copies imported models into entity rows by their MapTo attributes.
    /// </summary>
    public static class Mapping
    {
        /// <summary>
        /// Sets every entity property named by a MapTo attribute on the model, treating the value
        /// as Comparer does: decimals rounded half away from zero to the scale, then the regex,
        /// then MaxLength. The result is converted to the entity property's type; empty text gives
        /// null there, and a missing value gives "" to a text property (as Comparer reads it).
        /// </summary>
        public static T MapToDbObject<T>(this T dbObject, object model)
        {
            foreach (PropertyInfo prop in model.GetType().GetProperties())
            {
                MapToAttribute map = prop.GetCustomAttributes(typeof(MapToAttribute), false).Cast<MapToAttribute>().FirstOrDefault();
                if (map == null)
                {
                    continue;
                }

                PropertyInfo dbProp = dbObject.GetType().GetProperty(map.Property);
                if (dbProp == null)
                {
                    throw new Exception(string.Format("Bad mapping, {0} does not exists in {1}", map.Property, dbObject.GetType().Name));
                }
                Type dbType = Nullable.GetUnderlyingType(dbProp.PropertyType) ?? dbProp.PropertyType;

                object value = prop.GetValue(model);
                if (value is decimal dec && map.DecimalScale > -1)
                {
                    value = Math.Round(dec, map.DecimalScale, MidpointRounding.AwayFromZero);
                }
                if (value is double dbl && map.DecimalScale > -1)
                {
                    value = Math.Round(dbl, map.DecimalScale, MidpointRounding.AwayFromZero);
                }

                if ((value != null || dbType == typeof(string)) && (dbType == typeof(string) || !string.IsNullOrEmpty(map.RegexPattern) || map.MaxLength > 0))
                {
                    string text = Convert.ToString(value);
                    if (!string.IsNullOrEmpty(map.RegexPattern))
                    {
                        text = Regex.Replace(text, map.RegexPattern, map.RegexReplaceWith);
                    }
                    if (map.MaxLength > 0 && text.Length > map.MaxLength)
                    {
                        text = text.Substring(0, map.MaxLength);
                    }
                    value = text;
                }

                if (value is string str && dbType != typeof(string))
                {
                    value = string.IsNullOrWhiteSpace(str) ? null : Convert.ChangeType(str, dbType);
                }
                else if (value != null)
                {
                    value = Convert.ChangeType(value, dbType);
                }

                dbProp.SetValue(dbObject, value);
            }

            return dbObject;
        }
    }
}
