/*
 * Builds emails with the default layout and checks the plain text, the HTML and the attachments
 * they produce.
 */
using System.Linq;
using Melroro.Tools.Email;
using Melroro.Tools.Email.Enums;
using Melroro.Tools.Email.Models;
using Melroro.Tools.Email.Templates.Components;
using Xunit;

namespace Melroro.Tools.Email.Tests
{
    public class EmailBuilderTests
    {
        [Fact]
        public void Build_RendersParagraphAndTableInsideTheLayoutWithTheLogo()
        {
            var table = new Table
            {
                Header = new[] { "Order", "Customer" },
                Rows = new[] { new[] { "17", "A & B" }, new[] { "18", "C" } }
            };
            var email = new EmailBuilder(Layouts.DefaultLayout)
                .AddParagraph("Missing <orders>")
                .AddTemplate(new TableTemplate(table))
                .Build();

            // Line endings are normalized so the expected text holds with either newline. The text
            // is the paragraph, a blank line, then the header and rows joined by tabs, unescaped.
            Assert.Equal("Missing <orders>\n\nOrder\tCustomer\n17\tA & B\n18\tC\n\n", email.CleanText.Replace("\r\n", "\n"));
            // The HTML escapes the same text that the plain version keeps as it is.
            Assert.Contains("<p>Missing &lt;orders&gt;</p>", email.Html);
            Assert.Contains("<th>Order</th>", email.Html);
            Assert.Contains("<td>A &amp; B</td>", email.Html);
            Assert.Contains("src=\"cid:melroro_logga\"", email.Html);
            Assert.True(email.Html.IndexOf("<body>") < email.Html.IndexOf("<table>"));

            // Only the logo is attached. The HTML refers to it by its cid, and its data begins
            // with the PNG signature.
            var logo = Assert.Single(email.Attachments);
            Assert.Equal("cid:melroro_logga", logo.Cid);
            Assert.Equal("image/png", logo.ContentType);
            Assert.Equal(new byte[] { 0x89, (byte)'P', (byte)'N', (byte)'G' }, logo.Data.Take(4).ToArray());
        }

        [Fact]
        public void Build_KeepsAddedAttachmentsBesideTheLogo()
        {
            var file = new Attachment { Data = new byte[] { 1 }, FileName = "a.pdf", ContentType = "application/pdf" };
            var email = new EmailBuilder(Layouts.DefaultLayout).AddAttachment(file).Build();

            // Added files come before the logo.
            Assert.Equal(new[] { "a.pdf", "melroro_big.png" }, email.Attachments.Select(a => a.FileName).ToArray());
        }
    }
}
