using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using System.Xml.Serialization;

namespace MelroroLibrary.Serialization
{
    /// <summary>
    /// XmlSerializer to and from LINQ to XML: the class name (or its XmlRoot) is the root element and
    /// each public property an element, null members with xsi:nil. Stored mapping rules are matched
    /// against exactly this shape.
    /// </summary>
    public static class XSerialization
    {
        public static XDocument Serialize<T>(this T obj, XmlSerializerNamespaces namespaces = null)
        {
            var serializer = new XmlSerializer(obj.GetType());
            var doc = new XDocument();
            using (var writer = doc.CreateWriter())
            {
                if (namespaces == null)
                    serializer.Serialize(writer, obj);
                else
                    serializer.Serialize(writer, obj, namespaces);
            }
            return doc;
        }

        public static T Deserialize<T>(this XElement element)
        {
            using (var reader = element.CreateReader())
                return (T)new XmlSerializer(typeof(T)).Deserialize(reader);
        }

        public static List<T> Deserialize<T>(this IEnumerable<XElement> elements)
        {
            var serializer = new XmlSerializer(typeof(T));
            return elements.Select(element =>
            {
                using (var reader = element.CreateReader())
                    return (T)serializer.Deserialize(reader);
            }).ToList();
        }
    }
}
