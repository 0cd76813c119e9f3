/*
 * Supplies Razor template source to RazorEngine by key. Keys registered through AddDynamic are
 * served from an in-memory concurrent map. Any other key falls back to a single embedded resource
 * named after the type given at construction, so every unregistered key yields the same text.
 */
using System;
using System.IO;
using System.Reflection;
using RazorEngine.Templating;

namespace Melroro.Tools.Email.RazorEngine
{
    public class EmbeddedTemplateResolver : ITemplateResolver
    {
        private readonly Assembly _assembly;
        private readonly Type _type;
        private readonly System.Collections.Concurrent.ConcurrentDictionary<string, string> _dynamicTemplates;

        public EmbeddedTemplateResolver(Type type)
        {
            if (type == null)
            {
                throw new ArgumentNullException("type");
            }
            _assembly = Assembly.GetAssembly(type);
            _type = type;
            _dynamicTemplates = new System.Collections.Concurrent.ConcurrentDictionary<string, string>();
        }

        public void AddDynamic(string key, string source)
        {
            // Adding a key again with identical source changes nothing; a different source for an
            // existing key throws, so each key keeps one text.
            _dynamicTemplates.AddOrUpdate(key, source, (k, oldSource) =>
            {
                if (oldSource != source)
                    throw new InvalidOperationException("The same key was used for another template!");

                return source;
            });
        }

        /// <summary>
        /// Resolves the template.
        /// </summary>
        /// <param name="key">The name of the template.</param>
        /// <returns>The template text.</returns>
        public string Resolve(string key)
        {
            string source;
            if (_dynamicTemplates.TryGetValue(key, out source))
            {
                return source;
            }
            return GetTemplateString();
        }

        private string GetTemplateString()
        {
            // For example, type Melroro.Tools.Email.Templates.Components.TableTemplate resolves to
            // the resource Melroro.Tools.Email.Templates.Components.TableTemplate.cshtml in that
            // type's assembly.
            var resourceLocation = string.Format("{0}.cshtml", _type.FullName);
            using (var stream = _assembly.GetManifestResourceStream(resourceLocation))
            {
                if (stream == null)
                {
                    throw new ArgumentException("EmbeddedResourceNotFound");
                }
                using (var reader = new StreamReader(stream))
                {
                    return reader.ReadToEnd();
                }
            }
        }
    }
}
