using System;
using System.Collections.Generic;
using System.Linq;
using JalraTor.EntityFramework.Mapping;
using System.Reflection;
using System.Text.RegularExpressions;


namespace JalraTor.EntityFramework.Comparing
{
    public class Comparer
    {

        /// <summary>
        /// Compares list by convertion on properties with MapTo annotation
        /// </summary>
        /// <typeparam name="T">Database entity</typeparam>
        /// <typeparam name="M">Model</typeparam>
        /// <param name="dbObjectList"></param>
        /// <param name="modelList"></param>
        /// <returns>Lists of changes</returns>
        public static CompareResult<T, M> CompareList<T, M>(List<T> dbObjectList, List<M> modelList)
        {
            // An empty import returns an empty result before any comparison, so no stored row is
            // reported as removed in that case.
            if (!modelList.Any())
            {
                return new CompareResult<T, M>();
            }

            //get all properties in model
            M modelFirstObj = modelList.FirstOrDefault();
            // Mapping is read from the runtime type of the first model and used for every item;
            // GetValue throws for a later item that lacks one of those properties.
            PropertyInfo[] props = modelFirstObj.GetType().GetProperties();
            List<PropertyMap> mapping = new List<PropertyMap>();

            //loop over all properties if there is mapping attribute and put it in map 
            foreach (PropertyInfo prop in props)
            {
                // Inherited attributes are not looked at (inherit is false). Properties without
                // MapTo take no part in the comparison.
                MapToAttribute map = prop.GetCustomAttributes(typeof(MapToAttribute), false).Cast<MapToAttribute>().FirstOrDefault();
                if (map != null)
                {
                    mapping.Add(new PropertyMap
                    {
                        DbObjectProperty = map.Property,
                        ExternalObjectPropery = prop.Name,
                        IsIdentity = map.IsIdentity,
                        RegexPattern = map.RegexPattern,
                        RegexReplaceWith = map.RegexReplaceWith,
                        DecimalScale = map.DecimalScale,
                        MaxLength = map.MaxLength
                    });
                }
            }

            return CompareList(dbObjectList, modelList, mapping);
        }

        /// <summary>
        /// Compare list
        /// </summary>
        /// <typeparam name="T">Database entity</typeparam>
        /// <typeparam name="M">Model</typeparam>
        /// <param name="dbObjectList"></param>
        /// <param name="modelList"></param>
        /// <param name="mapping">Mapping list, all properties is checked to be equal</param>
        /// <returns>Lists of changes, only properties in mapping is taken in account when comparing</returns>
        public static CompareResult<T, M> CompareList<T, M>(List<T> dbObjectList, List<M> modelList, List<PropertyMap> mapping)
        {
            // Same early return as above: an empty import reports nothing, not even removals.
            if (!modelList.Any())
            {
                return new CompareResult<T, M>();
            }

            List<CompareObject> dbCompareObjectList = new List<CompareObject>();
            List<CompareObject> modelCompareObjectList = new List<CompareObject>();

            // dictionaries to make it easy to get the right objects after compare.
            // key = CompareObject.Identity
            Dictionary<string, List<T>> dbObjectListIdentity = new Dictionary<string, List<T>>();
            Dictionary<string, List<M>> modelListIdentity = new Dictionary<string, List<M>>();

            //create and the hashes from db list and store it in dbCompareObjectList
            foreach (T dbObject in dbObjectList)
            {
                // Stored rows are kept even with an empty identity; they are grouped under the
                // empty key.
                CompareObject compareObject = new CompareObject();

                foreach (PropertyMap map in mapping)
                {
                    string value = GetValue(dbObject, map.DbObjectProperty, map);
                    compareObject.Hash += Encode(value);

                    if (map.IsIdentity)
                    {
                        compareObject.Identity += Encode(value);
                    }
                }
                dbCompareObjectList.Add(compareObject);

                //add or update to dictionary
                if (dbObjectListIdentity.ContainsKey(compareObject.Identity))
                {
                    dbObjectListIdentity[compareObject.Identity].Add(dbObject);
                }
                else
                {
                    dbObjectListIdentity.Add(compareObject.Identity, new List<T>() { dbObject });
                }

            }

            //create and the hashes from model list and store it in modelCompareObjectList
            foreach (M modelObject in modelList)
            {
                CompareObject compareObject = new CompareObject();
                bool hasIdentity = false;

                foreach (PropertyMap map in mapping)
                {
                    string value = GetValue(modelObject, map.ExternalObjectPropery, map);
                    compareObject.Hash += Encode(value);

                    if (map.IsIdentity)
                    {
                        compareObject.Identity += Encode(value);
                        hasIdentity |= value.Length > 0;
                    }
                }

                //do not compair rows with no identity, they will always fail
                if (hasIdentity)
                {
                    // Imported rows with an empty identity are dropped, so they are never added or
                    // changed, and any stored row with an empty identity is then always reported
                    // as removed.
                    modelCompareObjectList.Add(compareObject);

                    //add or update to dictionary
                    if (modelListIdentity.ContainsKey(compareObject.Identity))
                    {
                        modelListIdentity[compareObject.Identity].Add(modelObject);
                    }
                    else
                    {
                        modelListIdentity.Add(compareObject.Identity, new List<M>() { modelObject });
                    }
                }

            }

            // Example with id as identity: stored {1,A},{2,B} and imported {1,A2},{3,C} give Added
            // {3,C}, Removed {2,B} and one change pairing {1,A} with {1,A2}.
            CompareResult<T, M> compareResult = new CompareResult<T, M>();

            //Created rows, exist in modelList but not in dbCompareObjectList
            List<string> created = modelCompareObjectList.Select(x => x.Identity).ToList().Except(dbCompareObjectList.Select(x => x.Identity).ToList()).ToList();
            // Except yields distinct identities, so each is visited once and every model sharing
            // it is added.
            foreach (string i in created)
            {       
                foreach (M modelObject in modelListIdentity[i])
                {
                    compareResult.Added.Add(modelObject);
                }
            }

            //Removed rows, exist in compareObjectList but not in modelList
            List<string> removed = dbCompareObjectList.Select(x => x.Identity).ToList().Except(modelCompareObjectList.Select(x => x.Identity).ToList()).ToList();
            // Every stored row under a vanished identity is reported, duplicates included.
            foreach (string i in removed)
            {
                foreach (T dbObject in dbObjectListIdentity[i])
                {
                    compareResult.Removed.Add(dbObject);
                }
            }

            //Changed rows, exist in both compareObjectList and modelList but have differen hashes
            List<string> changed = modelCompareObjectList.Except(dbCompareObjectList, new CompareObjectEqualityComparer()).Select(x => x.Identity).ToList().Except(removed).Except(created).ToList();
            // An imported hash that matches no stored hash marks its identity as changed. Created
            // identities must be removed because a new row's hash also matches nothing. Every
            // stored row under a changed identity is paired with every imported one, so 2 stored
            // and 3 imported duplicates give 6 changes.
            foreach (string i in changed)
            {
                foreach (T dbObject2 in dbObjectListIdentity[i])
                {
                    foreach (M modelObject2 in modelListIdentity[i])
                    {
                        compareResult.Changes.Add(new CompareChange<T, M>
                            {
                                DbObject = dbObject2,
                                Model = modelObject2
                            });
                    }
                }
            }

            return compareResult;
        }

        /// <summary>
        /// Get the object value as a design string
        /// - convert decimal and date to designated format
        /// - reformat the value based on a regex
        /// - truncates value based on max length
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="propName"></param>
        /// <param name="map"></param>
        /// <returns></returns>
        private static string GetValue(object obj, string propName, PropertyMap map)
        {
            // Only public properties of the runtime type are found; a mapped name missing there
            // throws.
            PropertyInfo prop = obj.GetType().GetProperty(propName);
            if (prop == null)
            {
                throw new Exception(string.Format("Bad mapping, {0} does not exists in {1}",propName, obj.GetType().Name));
            }
            object value = prop.GetValue(obj);

            #region Return empty if value is not set
            // Null becomes empty, so a null and an empty string compare equal.
            if (value == null) return string.Empty;
            #endregion

            #region Convert value to the type specified in class property
            Type propType = Nullable.GetUnderlyingType(prop.PropertyType) ?? prop.PropertyType;
            // Unwraps nullable values to the underlying type so the decimal and double checks
            // below apply to them.
            value = Convert.ChangeType(value, propType);
            #endregion

            #region Default format on decimal
            // Formatting runs before the regex and truncation, so patterns and MaxLength see the
            // formatted text, group separators included.
            if (propType == typeof(decimal))
            {
                value = DecimalOperations((decimal)value, map.DecimalScale);
            }
            #endregion

            #region Default format on double
            if (propType == typeof(double))
            {
                value = DoubleOperations((double)value, map.DecimalScale);
            }
            #endregion

            #region Reformat the value based on regex
            if (!string.IsNullOrEmpty(map.RegexPattern))
            {
                value = RegexOperations(Convert.ToString(value), map.RegexPattern, map.RegexReplaceWith);
            }
            #endregion

            #region truncate the value based on the max lenght of the value
            // A MaxLength of zero or less means no truncation.
            if (map.MaxLength > 0)
            {
                string tmp = Convert.ToString(value);
                if (tmp.Length > map.MaxLength)
                {
                    tmp = tmp.Substring(0, map.MaxLength);
                }
                value = tmp;
            }
            #endregion

            return Convert.ToString(value);
        }

        private static string DecimalOperations(decimal value, int decimalScale)
        {
            if (decimalScale > -1)
            {
                // The N format uses the current culture, adds group separators and rounds to the
                // scale: 1234.5 with scale 2 gives "1,234.50" under en-US. Any scale below zero
                // falls back to plain ToString.
                return value.ToString("N" + decimalScale);
            }
            return value.ToString();
        }


        private static string DoubleOperations(double value, int decimalScale)
        {
            if (decimalScale > -1)
            {
                return value.ToString("N" + decimalScale);
            }
            return value.ToString();
        }

        private static string RegexOperations(string value, string pattern, string replaceWith)
        {
            return Regex.Replace(value, pattern, replaceWith);
        }

        private static string Encode(string value)
        {
            value = value ?? string.Empty;
            return value.Length + ":" + value;
        }


    }
}
