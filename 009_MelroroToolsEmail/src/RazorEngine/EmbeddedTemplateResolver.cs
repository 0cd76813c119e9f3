using System;
using System.IO;
using System.Reflection;
using RazorEngine.Templating;

namespace Melroro.Tools.Email.RazorEngine
{
    /// <summary>
    /// Resolves templates from an embedded resource named "&lt;type full name&gt;.cshtml" in the
    /// assembly of that type, unless a dynamic source is registered under the key.
    /// </summary>
    public class EmbeddedTemplateResolver : ITemplateManager
    {
        private readonly Assembly _assembly;
        private readonly Type _type;
        private readonly System.Collections.Concurrent.ConcurrentDictionary<ITemplateKey, ITemplateSource> _dynamicTemplates;

        public EmbeddedTemplateResolver(Type type)
        {
            if (type == null)
            {
                throw new ArgumentNullException("type");
            }
            _assembly = Assembly.GetAssembly(type);
            _type = type;
            _dynamicTemplates = new System.Collections.Concurrent.ConcurrentDictionary<ITemplateKey, ITemplateSource>();
        }

        public void AddDynamic(ITemplateKey key, ITemplateSource source)
        {
            // Re-adding a key is allowed only when the template text is identical; different text
            // under the same key throws.
            _dynamicTemplates.AddOrUpdate(key, source, (k, oldSource) =>
            {
                if (oldSource.Template != source.Template)
                    throw new InvalidOperationException("The same key was used for another template!");

                return source;
            });
        }

        /// <summary>
        /// Gets a template key.
        /// </summary>
        /// <param name="name">The name of the template.</param>
        /// <param name="resolveType">Identifies how the name should be resolved.</param>
        /// <param name="context">The context in which the name is being resolved.</param>
        /// <returns>The <see cref="ITemplateKey"/> instance.</returns>
        public ITemplateKey GetKey(string name, ResolveType resolveType, ITemplateKey context)
        {
            return new NameOnlyTemplateKey(name, resolveType, context);
        }
        /// <summary>
        /// Resolves the template.
        /// </summary>
        /// <param name="key">The key of the template.</param>
        /// <returns>The template.</returns>
        public ITemplateSource Resolve(ITemplateKey key)
        {
            ITemplateSource source;
            if (_dynamicTemplates.TryGetValue(key, out source))
            {
                return source;
            }
            // Every key that isn't dynamic resolves to the same embedded template of _type,
            // whatever its name.
            return new LoadedTemplateSource(GetTemplateString(), null);
        }

        private string GetTemplateString()
        {
            var resourceLocation = string.Format("{0}.cshtml", _type.FullName);
            using (var stream = _assembly.GetManifestResourceStream(resourceLocation))
            {
                if (stream == null)
                {
                    // Thrown when the assembly contains no matching .cshtml resource.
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
