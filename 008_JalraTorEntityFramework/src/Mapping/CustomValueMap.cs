/*
 * Picks a stored number, or reads a text value, for a model by testing the model's XML form
 * against XML mapping rules kept per property. The caller fills PropertyList and ValueList. The
 * overloads that take a property name find its id, wrap the XML of its value rows in ValueMapping
 * objects and pass them on. FindValue returns the number of the first mapping whose entries for
 * the integration all match the model, and otherwise one flagged as default. GetModelValue reads a
 * node named by a dotted path from the model, once that entry's conditions hold. Both serialize
 * the model again on every call.
 */
using JalraTor.EntityFramework;
using MelroroLibrary;
using MelroroLibrary.Extensions;
using MelroroLibrary.Serialization;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using System.Xml.XPath;

namespace JalraTor.EntityFramework.Mapping
{
    public class CustomValueMap
    {
        /// <summary>
        /// Property rows searched by str_name with case-sensitive ==. When two rows share a name,
        /// the first one's id is used.
        /// </summary>
        public List<object_property> PropertyList { get; set; }
        /// <summary>
        /// Builds a new list on every read, so adding to it does not change PropertyList.
        /// </summary>
        public List<int> PropertyIdList
        {
            get
            {
                return PropertyList.Select(x => x.id).ToList();
            }
        }
        /// <summary>
        /// Value rows tied to a property through int_property. str_xmldata holds the mapping XML
        /// and int_no holds the number FindValue can return.
        /// </summary>
        public List<object_value> ValueList { get; set; }

        /// <summary>
        /// Both lists start empty, so lookups made before they are filled return null.
        /// </summary>
        public CustomValueMap()
        {
            PropertyList = new List<object_property>();
            ValueList = new List<object_value>();
        }

        /// <summary>
        /// Returns null when no property has this name. A property whose id is 0 is treated the
        /// same way.
        /// </summary>
        public int? FindValue<T>(string integration, string property, T model)
        {
            int propertyId = PropertyList.FirstOrDefault(x => x.str_name == property)?.id ?? 0;

            if (propertyId == 0)
            {
                return null;
            }

            var mappings = new List<ValueMapping>();
            // Rows keep their ValueList order, which decides which mapping is tried first and so
            // which one wins.
            foreach (var value in ValueList.Where(x => x.int_property == propertyId))
            {
                // Rows without XML are left out, so they can neither match nor supply a default.
                if (string.IsNullOrEmpty(value.str_xmldata))
                {
                    continue;
                }

                // Value carries int_no, the number returned when this mapping matches or is
                // flagged as default.
                mappings.Add(new ValueMapping { XML = value.str_xmldata, Value = value.int_no });
            }

            return FindValue<T>(integration, mappings, model);
        }


        /// <summary>
        /// Find the corresponding value of a property based on the corresponding integration
        /// </summary>
        public string GetModelValue<T>(string integration, string property, T model)
        {
            int propertyId = PropertyList.FirstOrDefault(x => x.str_name == property)?.id ?? 0;

            if (propertyId == 0)
            {
                return null;
            }

            var mappings = new List<ValueMapping>();
            foreach (var value in ValueList.Where(x => x.int_property == propertyId))
            {
                if (string.IsNullOrEmpty(value.str_xmldata))
                {
                    continue;
                }

                // Value stays null here because the result is text read from the model, not the
                // row's number.
                mappings.Add(new ValueMapping { XML = value.str_xmldata});
            }

            return GetModelValue<T>(integration, mappings, model);
        }

        /// <summary>
        /// Each mapping's XML may hold several mapping elements. Inside each one, every element
        /// named after the integration, at any depth, is an entry whose property and value
        /// attributes become one condition. For example, a mapping element holding an erp element
        /// with property Invoice.Type and value B gives, for integration erp, the condition
        /// Invoice.Type = B. That condition matches when the model has a Type element with text B
        /// whose parent is named Invoice.
        /// </summary>
        public int? FindValue<T>(string integration, List<ValueMapping> mappings, T model)
        {
            // Serialized once per call and shared by every mapping tested below.
            var modelDoc = XSerialization.Serialize(model);
            int? defaultValue = null;

            foreach (var mapping in mappings)
            {
                // Mapping elements are found at any depth, and their names are compared without
                // case. XMLDocument parses the XML anew here, and malformed XML throws from
                // XDocument.Parse.
                foreach (XElement mappingElement in mapping.XMLDocument.Descendants().Where(x => x.Name.ToString().Equals("mapping", System.StringComparison.OrdinalIgnoreCase)))
                {
                    var integrations = mappingElement.Descendants().Where(x => x.Name.ToString().Equals(integration, System.StringComparison.OrdinalIgnoreCase)).ToList();
                    
                    // A mapping element with no entry for this integration is skipped, so it never
                    // matches, even though its empty dictionary would.
                    if (integrations.Any())
                    {
                        // There is one dictionary per mapping element, so all of its entries for
                        // the integration must hold together.
                        var dict = new Dictionary<string, string>();
                        foreach (var nested in integrations)
                        {
                            // The default flag is read before the property and value checks, so an
                            // entry carrying only the flag still counts. A later flagged mapping
                            // overwrites an earlier one.
                            if (StringExtension.ToBoolean((nested.Attribute("default")?.Value ?? string.Empty)))
                            {
                                defaultValue = mapping.Value;
                            }

                            string property = nested.Attribute("property")?.Value ?? string.Empty;
                            string value = nested.Attribute("value")?.Value ?? string.Empty;

                            // An entry missing property or value, such as a default-only marker,
                            // adds no condition; the mapping's other entries are still collected.
                            if (string.IsNullOrEmpty(property))
                            {
                                continue;
                            }

                            if (string.IsNullOrEmpty(value))
                            {
                                continue;
                            }

                            // A repeated property keeps its first value. Later values for it are
                            // ignored, not tried as alternatives.
                            if (!dict.ContainsKey(property))
                            {
                                dict.Add(property, value);
                            }
                        }

                        // An empty dict matches every model, so a mapping without a complete
                        // entry returns its value immediately.
                        if (IsMappingAMatch(dict, modelDoc))
                        {
                            // The first match in ValueList order, then in document order, wins
                            // even over a default seen earlier.
                            return mapping.Value;
                        }
                    }
                }
            }

            // Reached only when nothing matched. The result is null if no scanned entry carried a
            // default flag.
            return defaultValue;

        }

        /// <summary>
        /// Returns true only when every pair finds a matching element in modelDoc, and an empty
        /// dictionary returns true. Each key is a dotted path whose last segment names the element
        /// and whose earlier segments name its ancestors.
        /// </summary>
        private bool IsMappingAMatch(Dictionary<string, string> mapping, XDocument modelDoc)
        {

            // Splits each key once. For Invoice.Receiver.Type, ParentPath is Invoice.Receiver and
            // Property is Type. A key without a dot uses itself for both.
            var mappings = mapping.Select(pair => new
            {
                Value = pair.Value.RemoveSpecialWhitespaces().Trim(),
                Paths = pair.Key.Split('.'),
                ParentPath = pair.Key.Contains(".") ? pair.Key.Substring(0, pair.Key.LastIndexOf(".")) : pair.Key,
                Property = pair.Key.Contains(".") ? pair.Key.Substring(pair.Key.LastIndexOf(".")+1) : pair.Key,
            });

            foreach (var mappedPath in mappings)
            {
                // Candidates are all elements, the root included, whose trimmed name and trimmed
                // text equal the property and the value, compared without case.
                var descendants = modelDoc.Root?
                                    .DescendantsAndSelf()
                                    .Where(x => x.Name.ToString().RemoveSpecialWhitespaces().Trim().Equals(mappedPath.Property, System.StringComparison.OrdinalIgnoreCase)
                                                && x.Value.RemoveSpecialWhitespaces().Trim().Equals(mappedPath.Value, System.StringComparison.OrdinalIgnoreCase));

                // Pairs with the same ParentPath, this one included, must all hold on one parent
                // element. For example, Receiver.Name and Receiver.City cannot be met by two
                // different Receiver elements.
                var sameParentPaths = mappings
                                        .Where(x => x.ParentPath == mappedPath.ParentPath);

                foreach (var item in sameParentPaths)
                {
                    // The sibling is found by name without case, like the other checks here; a
                    // missing sibling (or parent) is no match.
                    descendants = descendants.Where(x => x.Parent?.Elements().FirstOrDefault(sibling => sibling.Name.ToString().Equals(item.Property, System.StringComparison.OrdinalIgnoreCase))?.Value.RemoveSpecialWhitespaces().Trim().Equals(item.Value, System.StringComparison.OrdinalIgnoreCase) == true);
                }

                if (!descendants.Any())
                {
                    return false;
                }

                // Walks the path right to left, one ancestor up at each step.
                for (int i = mappedPath.Paths.Length - 2; i >= 0; i--)
                {
                    // For Paths A.B.C, i=1 checks Skip(0), the parent, for B, and i=0 checks
                    // Skip(1), the grandparent, for A. ToList runs the filter now because the
                    // lambda captures i, which the loop keeps changing.
                    descendants = descendants.Where(x => x.Ancestors().Skip(mappedPath.Paths.Length - 2 - i).FirstOrDefault()?.Name.ToString().Equals(mappedPath.Paths[i], System.StringComparison.OrdinalIgnoreCase) == true).ToList();

                    if (!descendants.Any())
                    {
                        return false;
                    }
                }
            }

            // Pairs with different parent paths are checked separately and may be met in different
            // parts of the model.
            return true;
        }

        /// <summary>
        /// Within each mapping element, each entry named after the integration gives, in its
        /// property attribute, a dotted path to read from the model, and it may hold condition
        /// elements with property and value attributes. The first entry whose conditions all equal
        /// the model's values returns the trimmed text at its path. If no entry qualifies, the
        /// result is null.
        /// </summary>
        public string GetModelValue<T>(string integration, List<ValueMapping> mappings, T model)
        {
            var modelDoc = XSerialization.Serialize(model);
            foreach (var mapping in mappings)
            {
                foreach (XElement mappingElement in mapping.XMLDocument.Descendants().Where(x => x.Name.ToString().Equals("mapping", System.StringComparison.OrdinalIgnoreCase)))
                {
                    var integrations = mappingElement.Descendants().Where(x => x.Name.ToString().Equals(integration, System.StringComparison.OrdinalIgnoreCase)).ToList();
                    if (integrations.Any())
                    {
                        foreach (var nested in integrations)
                        {
                            // Conditions are collected per entry here, whereas FindValue gathers
                            // them per mapping element.
                            var dict = new Dictionary<string, string>();

                            string property = nested.Attribute("property")?.Value ?? string.Empty;

                            if (string.IsNullOrEmpty(property))
                            {
                                continue;
                            }

                            // An incomplete condition stops the collection.
                            foreach (var condition in nested.Descendants("condition"))
                            {
                                // Only elements named exactly condition, at any depth under the
                                // entry, are read. Unlike the mapping and integration names, this
                                // name match is case-sensitive.
                                string key = condition.Attribute("property")?.Value ?? string.Empty;
                                string value = condition.Attribute("value")?.Value ?? string.Empty;

                                if (string.IsNullOrEmpty(key))
                                {
                                    break;
                                }

                                if (string.IsNullOrEmpty(value))
                                {
                                    break;
                                }

                                // A repeated condition property keeps its first value.
                                if (!dict.ContainsKey(key))
                                {
                                    dict.Add(key, value);
                                }
                            }

                            // An entry with no usable condition, either none at all or an
                            // incomplete first one, reads its path without any check.
                            if (dict.Any())
                            {
                                bool containsAll = true;
                                foreach (var pair in dict)
                                {
                                    // Uses an exact, case-sensitive comparison against the trimmed
                                    // model text. A path missing from the model gives null, which
                                    // fails any condition.
                                    containsAll = GetXmlNodeValue(modelDoc, pair.Key) == pair.Value;
                                    if (!containsAll)
                                    {
                                        break;
                                    }
                                }

                                if (!containsAll)
                                {
                                    continue;
                                }
                                else
                                {
                                    // Returns even when the path is missing, so a null here ends
                                    // the search without trying later entries.
                                    return GetXmlNodeValue(modelDoc, property);
                                }

                            }
                            else
                            {
                                return GetXmlNodeValue(modelDoc, property);
                            }
                        }

                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Turns a dotted path into an XPath evaluated from the root element. The first segment
        /// therefore names a child of the root, and element names match with case.
        /// </summary>
        private string GetXmlNodeValue(XDocument doc, string property)
        {
            //run relative query - Invoice/Receiver/addr/postcode
            var query = property.Replace(".", "/");
            var element = doc.Root.XPathSelectElement(query);

            if (element == null)
            {
                //if null then try a descendant query - Invoice//Receiver//addr//postcode
                query = property.Replace(".", "//");
                element = doc.Root.XPathSelectElement(query);
            }
            // Returns the trimmed text of the first element found, or null when neither query
            // finds one.
            return element?.Value.Trim();
        }

        /// <summary>
        /// Holds one value row's XML and its number for the matching methods.
        /// </summary>
        public class ValueMapping
        {
            private string xml;
            public string XML
            {
                get
                {
                    return xml;
                }
                set
                {
                    xml = value;
                }
            }

            public XDocument XMLDocument
            {
                get
                {
                    // Wrapped in a root element so that a fragment with several top-level elements
                    // still parses. Each read parses anew, so edits made to the returned document
                    // are not kept.
                    return XDocument.Parse("<root>"+xml+"</root>");
                }
            }

            private int? m_value;
            /// <summary>
            /// The number FindValue returns when this mapping matches. It is null for mappings
            /// built by GetModelValue.
            /// </summary>
            public int? Value
            {
                get
                {
                    return m_value;
                }
                set
                {
                    m_value = value;
                }
            }
        }
    }
}
