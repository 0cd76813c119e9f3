using System;
using System.IO;
using iTextSharp.text;
using iTextSharp.text.pdf;
using Melroro.Tools.Pdf.Exceptions;
using Newtonsoft.Json.Linq;
using TestSupport;
using Xunit;

namespace Melroro.Tools.Pdf.Tests
{
    public class PdfMergerTests
    {
        private static byte[] OnePagePdf(Rectangle size, string text)
        {
            using (var output = new MemoryStream())
            {
                var document = new Document(size);
                PdfWriter.GetInstance(document, output);
                document.Open();
                document.Add(new Paragraph(text));
                document.Close();
                return output.ToArray();
            }
        }

        [Fact]
        public void TwoPdfsMergeIntoOneDocumentWithBothPages()
        {
            var merger = new PdfMerger("http://127.0.0.1:9", "key");
            merger.AddDocument(OnePagePdf(PageSize.A4, "invoice"), "invoice.pdf");
            merger.AddDocument(OnePagePdf(PageSize.A5, "appendix"), "appendix.PDF");

            var reader = new PdfReader(merger.MergeDocuments());

            Assert.Equal(2, reader.NumberOfPages);
            Assert.Equal(PageSize.A4.Height, reader.GetPageSize(1).Height);
            Assert.Equal(PageSize.A5.Height, reader.GetPageSize(2).Height);
        }

        [Fact]
        public void ANonPdfIsConvertedThroughCloudConvert()
        {
            byte[] converted = OnePagePdf(PageSize.A3, "scan");
            using (var server = new LocalServer(r => r.Path == "/user"
                ? LocalServer.Answer(200, "application/json", "{\"minutes\": 12}")
                : Tuple.Create(200, "application/pdf", converted)))
            {
                var merger = new PdfMerger(server.Url.TrimEnd('/'), "key-1");
                merger.AddDocument(OnePagePdf(PageSize.A4, "invoice"), "invoice.pdf");
                merger.AddDocument(new byte[] { 1, 2, 3 }, "scan.png");

                var reader = new PdfReader(merger.MergeDocuments());

                Assert.Equal(2, reader.NumberOfPages);
                Assert.Equal(PageSize.A3.Height, reader.GetPageSize(2).Height);
                Assert.Equal("apikey=key-1", server.Requests[0].Text);
                var convert = JObject.Parse(server.Requests[1].Text);
                Assert.Equal("/convert", server.Requests[1].Path);
                Assert.Equal("png", (string)convert["inputformat"]);
                Assert.Equal("pdf", (string)convert["outputformat"]);
                Assert.Equal("AQID", (string)convert["file"]);
                Assert.Equal("key-1", (string)convert["apikey"]);
            }
        }

        [Fact]
        public void UsedUpMinutesThrowAndTheNextMergeStartsEmpty()
        {
            using (var server = new LocalServer(r => LocalServer.Answer(200, "application/json", "{\"minutes\": 0}")))
            {
                var merger = new PdfMerger(server.Url.TrimEnd('/'), "key");
                merger.AddDocument(new byte[] { 1 }, "scan.tiff");

                Assert.Throws<CloudConvertMinutesUsedUpException>(() => merger.MergeDocuments());
                Assert.Single(server.Requests);

                merger.AddDocument(OnePagePdf(PageSize.A4, "next invoice"), "next.pdf");
                Assert.Equal(1, new PdfReader(merger.MergeDocuments()).NumberOfPages);
            }
        }
    }
}
