/*
 * Tests private members of the email sender through reflection. The first test checks how text
 * fields of a sync config row become body paragraphs, attachment URLs and receivers. The second
 * checks how a downloaded attachment gets its file name, content type and data, with a local HTTP
 * server serving the files.
 */
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Text;
using JalraTor.EntityFramework;
using Melroro.Tools.Email.Models;
using TestSupport;
using Xunit;

namespace Melroro.EmailSender.Tests
{
    public class EmailSenderTests
    {
        /// <summary>
        /// Call returns the value of a non-public instance property when one has that name and
        /// ignores args in that case; otherwise it invokes the non-public method with args.
        /// </summary>
        private static object Call(SyncProviders.EmailSender sender, string member, params object[] args)
        {
            var type = typeof(SyncProviders.EmailSender);
            var property = type.GetProperty(member, BindingFlags.NonPublic | BindingFlags.Instance);
            if (property != null) return property.GetValue(sender);
            return type.GetMethod(member, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(sender, args);
        }

        [Fact]
        public void ConfigRow_SplitsParagraphsAndUrlsOnLineEndsAndReceiversOnSemicolons()
        {
            // The receiver list has a blank entry and a trailing semicolon, and both give no
            // address.
            var sender = new SyncProviders.EmailSender("", new external_sync_config
            {
                str_parameter3 = "a@x.se; ;b@x.se;",
                str_parameter7 = "Hej!\r\n\r\nRapporten bifogas.\r\n",
                str_parameter8 = "http://127.0.0.1/a.pdf\r\nhttp://127.0.0.1/b.pdf"
            });

            // The blank line between paragraphs and the trailing line end produce no empty
            // paragraphs.
            Assert.Equal(new[] { "Hej!", "Rapporten bifogas." }, ((IEnumerable<string>)Call(sender, "BodyParagraphs")).ToArray());
            Assert.Equal(new[] { "http://127.0.0.1/a.pdf", "http://127.0.0.1/b.pdf" }, ((IEnumerable<string>)Call(sender, "AttachmentUrls")).ToArray());
            Assert.Equal(new[] { "a@x.se", "b@x.se" }, ((IEnumerable<string>)Call(sender, "To")).ToArray());
            // With no Cc parameter set, Cc is an empty sequence.
            Assert.Empty((IEnumerable<string>)Call(sender, "Cc"));
        }

        [Fact]
        public void DownloadAttachment_NamesTheFileFromContentDispositionElseFromTheUrl()
        {
            using (var web = new LocalHttpServer(r =>
            {
                // Only /report sends Content-Disposition, so the other file must take its name
                // from the last URL segment.
                if (r.Path == "/report")
                    r.Response.AddHeader("Content-Disposition", "attachment; filename=\"rapport.pdf\"");
                r.Response.ContentType = "application/pdf";
                // The body echoes the path, so the data shows which request served it.
                return LocalHttpServer.Text("%PDF" + r.Path);
            }))
            {
                var sender = new SyncProviders.EmailSender("", new external_sync_config());

                var named = (Attachment)Call(sender, "DownloadAttachment", web.Url + "report");
                var fromUrl = (Attachment)Call(sender, "DownloadAttachment", web.Url + "files/lista.pdf");

                Assert.Equal("rapport.pdf", named.FileName);
                Assert.Equal("application/pdf", named.ContentType);
                Assert.Equal("%PDF/report", Encoding.UTF8.GetString(named.Data));
                Assert.Equal("lista.pdf", fromUrl.FileName);
            }
        }
    }
}
