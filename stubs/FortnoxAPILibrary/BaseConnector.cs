// Stand-in for the Fortnox client library (not served by any registry): what every connector
// shares. Each call is one HTTP request to the Fortnox REST API, in XML (the callers always set
// RequestXml and ResponseXml; this stand-in speaks no other form), with the Access-Token and
// Client-Secret headers from ConnectionCredentials. An answer other than 2xx sets HasError and
// Error (read from its ErrorInformation element) and the call returns Nothing; a request that gets
// no answer throws the WebException. The base URL is the appSettings key "FortnoxApiBaseUrl" of
// the program's config file, by default the real service.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text;
using System.Xml.Linq;

namespace FortnoxAPILibrary.Connectors
{
    public abstract class BaseConnector
    {
        /// <summary>The appSettings key that holds the API's base URL.</summary>
        public const string BaseUrlSetting = "FortnoxApiBaseUrl";
        private const string DefaultBaseUrl = "https://api.fortnox.se/3/";

        protected readonly string Resource;

        protected BaseConnector(string resource)
        {
            Resource = resource;
        }

        public bool RequestXml { get; set; }
        public bool ResponseXml { get; set; }
        public bool HasError { get; private set; }
        public ErrorInformation Error { get; private set; }

        private static string BaseUrl()
        {
            var url = ConfigurationManager.AppSettings[BaseUrlSetting];
            if (string.IsNullOrEmpty(url)) url = DefaultBaseUrl;
            return url.EndsWith("/") ? url : url + "/";
        }

        protected static string Query(params string[] pairs)
        {
            var parts = new List<string>();
            for (var i = 0; i + 1 < pairs.Length; i += 2)
                if (!string.IsNullOrEmpty(pairs[i + 1]))
                    parts.Add(pairs[i] + "=" + Uri.EscapeDataString(pairs[i + 1]));
            return string.Join("&", parts);
        }

        protected static string Path(params string[] segments)
        {
            return string.Join("/", segments.Select(s => Uri.EscapeDataString(s ?? "")));
        }

        /// <summary>Sends one request and returns the answer's root element (Nothing on an error or an empty answer).</summary>
        protected XElement Send(string method, string path, string query, byte[] body = null, string contentType = "application/xml")
        {
            HasError = false;
            Error = null;
            var request = (HttpWebRequest)WebRequest.Create(BaseUrl() + path + (string.IsNullOrEmpty(query) ? "" : "?" + query));
            request.Method = method;
            request.Accept = "application/xml";
            request.Headers["Access-Token"] = ConnectionCredentials.AccessToken ?? "";
            request.Headers["Client-Secret"] = ConnectionCredentials.ClientSecret ?? "";
            if (body != null)
            {
                request.ContentType = contentType;
                request.ContentLength = body.Length;
                using (var stream = request.GetRequestStream()) stream.Write(body, 0, body.Length);
            }

            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (WebException e) when (e.Response is HttpWebResponse failed)
            {
                response = failed;
                HasError = true;
            }

            using (response)
            {
                string text;
                using (var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8)) text = reader.ReadToEnd();
                XElement xml = null;
                try
                {
                    if (text.Trim().Length > 0) xml = XElement.Parse(text);
                }
                catch (System.Xml.XmlException)
                {
                    if (!HasError) throw;
                }

                if (!HasError) return xml;
                Error = xml == null ? new ErrorInformation() : FortnoxXml.Read<ErrorInformation>(xml);
                if (string.IsNullOrEmpty(Error.Code)) Error.Code = ((int)response.StatusCode).ToString(CultureInfo.InvariantCulture);
                if (string.IsNullOrEmpty(Error.Message)) Error.Message = text.Trim().Length > 0 ? text : response.StatusDescription;
                if (string.IsNullOrEmpty(Error.Error)) Error.Error = "1";
                return null;
            }
        }

        protected T Send<T>(string method, string path, string query, object entity = null) where T : class, new()
        {
            var body = entity == null ? null : Encoding.UTF8.GetBytes(FortnoxXml.Write(entity).ToString(SaveOptions.DisableFormatting));
            var xml = Send(method, path, query, body);
            return xml == null ? null : FortnoxXml.Read<T>(xml);
        }
    }

    /// <summary>A connector of a resource that is listed page by page and read one by one.</summary>
    public abstract class EntityConnector<TEntity, TCollection> : BaseConnector
        where TEntity : class, new()
        where TCollection : class, new()
    {
        protected object SortField;

        protected EntityConnector(string resource) : base(resource)
        {
        }

        /// <summary>Page to ask for (1 is the first); 0 leaves it to the service.</summary>
        public int Page { get; set; }

        /// <summary>Resources per page; 0 leaves it to the service.</summary>
        public int Limit { get; set; }

        /// <summary>When set, Find lists only resources changed since then.</summary>
        public DateTime? LastModified { get; set; }

        /// <summary>Direction of the sort; sent only with a sort field.</summary>
        public Sort.Order SortOrder { get; set; }

        protected virtual string ExtraQuery => null;

        public TCollection Find()
        {
            var query = Query(
                "page", Page > 0 ? Page.ToString(CultureInfo.InvariantCulture) : null,
                "limit", Limit > 0 ? Limit.ToString(CultureInfo.InvariantCulture) : null,
                "lastmodified", LastModified?.ToString("yyyy-MM-dd HH:mm", CultureInfo.InvariantCulture),
                "sortby", SortField?.ToString().ToLowerInvariant(),
                "sortorder", SortField == null ? null : SortOrder.ToString().ToLowerInvariant());
            var extra = ExtraQuery;
            if (!string.IsNullOrEmpty(extra)) query = query.Length == 0 ? extra : query + "&" + extra;
            return Send<TCollection>("GET", Resource, query);
        }

        /// <summary>Reads one resource by its key (some resources have a key of several parts).</summary>
        public TEntity Get(params string[] key)
        {
            return Send<TEntity>("GET", Resource + "/" + Path(key), ExtraQuery);
        }

        protected TEntity CreateEntity(TEntity entity)
        {
            return Send<TEntity>("POST", Resource, ExtraQuery, entity);
        }

        protected TEntity UpdateEntity(TEntity entity, string key)
        {
            return Send<TEntity>("PUT", Resource + "/" + Path(key), ExtraQuery, entity);
        }

        protected TEntity Action(string key, string action)
        {
            return Send<TEntity>("PUT", Resource + "/" + Path(key, action), ExtraQuery);
        }
    }

    /// <summary>Writes a resource as XML and reads answers back (see Entities.cs for the form).</summary>
    internal static class FortnoxXml
    {
        public static XElement Write(object entity)
        {
            var element = new XElement(entity.GetType().Name);
            foreach (var property in entity.GetType().GetProperties())
            {
                var value = property.GetValue(entity, null);
                if (value == null) continue;
                if (value is IList list)
                {
                    if (list.Count == 0) continue;
                    var wrapper = new XElement(property.Name);
                    foreach (var item in list) wrapper.Add(Write(item));
                    element.Add(wrapper);
                }
                else
                {
                    element.Add(new XElement(property.Name, value is Enum ? EnumName(value) : Convert.ToString(value, CultureInfo.InvariantCulture)));
                }
            }
            return element;
        }

        public static T Read<T>(XElement element) where T : new()
        {
            return (T)Read(typeof(T), element);
        }

        private static object Read(Type type, XElement element)
        {
            var result = Activator.CreateInstance(type);
            foreach (var attribute in element.Attributes()) Set(result, Property(type, attribute.Name.LocalName), attribute.Value);
            foreach (var child in element.Elements())
            {
                var property = Property(type, child.Name.LocalName);
                if (property == null) continue;
                if (typeof(IList).IsAssignableFrom(property.PropertyType))
                {
                    var itemType = property.PropertyType.GetGenericArguments()[0];
                    var list = (IList)property.GetValue(result, null);
                    if (list == null)
                    {
                        list = (IList)Activator.CreateInstance(property.PropertyType);
                        property.SetValue(result, list, null);
                    }
                    // A list answer repeats an element named like the list; a resource wraps its rows.
                    if (itemType.Name == property.Name) list.Add(Read(itemType, child));
                    else foreach (var item in child.Elements()) list.Add(Read(itemType, item));
                }
                else
                {
                    Set(result, property, child.Value);
                }
            }
            return result;
        }

        private static PropertyInfo Property(Type type, string name)
        {
            return type.GetProperty(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
        }

        private static void Set(object target, PropertyInfo property, string text)
        {
            if (property == null || !property.CanWrite) return;
            var type = Nullable.GetUnderlyingType(property.PropertyType) ?? property.PropertyType;
            if (type == typeof(string))
                property.SetValue(target, text, null);
            else if (type.IsEnum && Enum.GetNames(type).Any(n => string.Equals(n, text, StringComparison.OrdinalIgnoreCase)))
                property.SetValue(target, Enum.Parse(type, text, true), null);
            else if (type == typeof(int) && int.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out var number))
                property.SetValue(target, number, null);
            else if (type == typeof(double) && double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out var real))
                property.SetValue(target, real, null);
        }

        // The first name declared for the value (an enum may give one value two names).
        private static string EnumName(object value)
        {
            foreach (var field in value.GetType().GetFields(BindingFlags.Public | BindingFlags.Static))
                if (Equals(field.GetValue(null), value)) return field.Name;
            return Convert.ToInt64(value, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture);
        }
    }
}
