/*
 * Base for Razor-backed templates, where the full name of T serves as both the Razor template key
 * and the embedded .cshtml resource name. Subclasses supply the plain text. HTML is rendered on
 * every GetHtml call by parsing that resource with the stored model. Attachments start from the
 * constructor's array and grow through AddAttachment, which copies an embedded resource's bytes
 * into a new attachment.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using RazorEngine.Configuration;
using RazorEngine.Templating;
using Melroro.Tools.Email.Images;
using Melroro.Tools.Email.Interfaces;
using Melroro.Tools.Email.Models;
using Melroro.Tools.Email.RazorEngine;

namespace Melroro.Tools.Email.Templates
{
    public abstract class BaseTemplate<T> : Interfaces.ITemplate
    {
        private readonly  object _model;
        private readonly string _templateKey;
        protected readonly List<Models.Attachment> _attachments;

        public abstract string GetCleanText();

        protected BaseTemplate(object model) : this(model, new Models.Attachment[0])
        {
        }

        protected BaseTemplate(object model, Models.Attachment[] attachments)
        {
            _attachments = new List<Models.Attachment>();
            // AddRange throws on a null array; the single-argument constructor passes an empty
            // one.
            _attachments.AddRange(attachments);

            _model = model;
            _templateKey = typeof (T).FullName;
        }

        public Models.Attachment[] GetAttachments()
        {
            return _attachments.ToArray();
        }

        public virtual string GetHtml()
        {
            // A new resolver and TemplateService are created on each call and the service is
            // disposed afterwards, so nothing is reused between calls.
            var resolver = new EmbeddedTemplateResolver(typeof (T));
            using (var service = new TemplateService(new TemplateServiceConfiguration { CompilerServiceFactory = new TemplateCompilerServiceFactory() }))
            {
                return service.Parse(resolver.Resolve(_templateKey), _model, null, _templateKey);
            }
        }

        protected void AddAttachment(Type rooType, string cid, string resource, string contentType)
        {
            var assembly = Assembly.GetExecutingAssembly();
            // The resource is looked up in the assembly containing this class, prefixed by the
            // root type's namespace, for example Melroro.Tools.Email.Images.melroro_big.png.
            var resourceLocation = string.Format("{0}.{1}", rooType.Namespace, resource);

            // Gives exactly one prefix: "logo" becomes "cid:logo", while "cid:logo" is kept.
            if (!cid.StartsWith("cid:")) cid = string.Format("cid:{0}", cid);

            using (var imageResource = assembly.GetManifestResourceStream(resourceLocation))
            {
                if (imageResource == null)
                {
                    throw new ArgumentException("EmbeddedResourceNotFound");
                }

                var data = new MemoryStream();
                imageResource.CopyTo(data);
                _attachments.Add(new Models.Attachment
                {
                    Data = data.ToArray(),
                    Cid = cid,
                    FileName = resource,
                    ContentType = contentType
                });
            }
        }
    }
}
