/*
 * Tests PdfMerger using real one-page PDFs built by iTextSharp and, for conversion, a
 * LocalHttpServer that records each request. The tests check page order after merging. They check
 * that only non-PDF names cause the minutes check and the convert call. They also check that a
 * failed merge leaves the list empty for the next one.
 */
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
        /// <summary>
        /// Builds a one-page PDF in the given size, so merged pages can be told apart by height.
        /// </summary>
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
            // Both names end in .pdf (in either case), so the endpoint is never called.
            var merger = new PdfMerger("http://127.0.0.1:9", "key");
            merger.AddDocument(OnePagePdf(PageSize.A4, "invoice"), "invoice.pdf");
            merger.AddDocument(OnePagePdf(PageSize.A5, "appendix"), "appendix.PDF");

            var reader = new PdfReader(merger.MergeDocuments());

            Assert.Equal(2, reader.NumberOfPages);
            // The page heights show that the documents kept the order they were added in.
            Assert.Equal(PageSize.A4.Height, reader.GetPageSize(1).Height);
            Assert.Equal(PageSize.A5.Height, reader.GetPageSize(2).Height);
        }

        [Fact]
        public void ANonPdfIsConvertedThroughCloudConvert()
        {
            byte[] converted = OnePagePdf(PageSize.A3, "scan");
            // The server answers /user with 12 minutes and every other path with the converted
            // PDF.
            using (var server = new LocalHttpServer(r => r.Path == "/user" ? LocalHttpServer.Text("{\"minutes\": 12}") : converted))
            {
                var merger = new PdfMerger(server.Url.TrimEnd('/'), "key-1");
                merger.AddDocument(OnePagePdf(PageSize.A4, "invoice"), "invoice.pdf");
                merger.AddDocument(new byte[] { 1, 2, 3 }, "scan.png");

                var reader = new PdfReader(merger.MergeDocuments());

                Assert.Equal(2, reader.NumberOfPages);
                Assert.Equal(PageSize.A3.Height, reader.GetPageSize(2).Height);
                // The minutes check comes first as a form post. The convert call follows with JSON
                // whose file is the base64 of bytes 1, 2, 3 and whose inputformat is the extension
                // without its dot.
                Assert.Equal("apikey=key-1", server.Requests[0].Body);
                var convert = JObject.Parse(server.Requests[1].Body);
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
            using (var server = new LocalHttpServer(r => LocalHttpServer.Text("{\"minutes\": 0}")))
            {
                var merger = new PdfMerger(server.Url.TrimEnd('/'), "key");
                merger.AddDocument(new byte[] { 1 }, "scan.tiff");

                // With 0 minutes the merge throws after the minutes check alone, before any
                // convert call.
                Assert.Throws<CloudConvertMinutesUsedUpException>(() => merger.MergeDocuments());
                Assert.Single(server.Requests);

                // The failed merge emptied the list, so this merge holds only the new page.
                merger.AddDocument(OnePagePdf(PageSize.A4, "next invoice"), "next.pdf");
                Assert.Equal(1, new PdfReader(merger.MergeDocuments()).NumberOfPages);
            }
        }
    }
}
