/*
 * Checks Common's XML cleanup and its daily file writers. SanitizeXmlString must escape a bare '&'
 * and leave a real entity reference alone, drop characters XML forbids, and handle an '&' that
 * falls at the end of a 64K chunk. The chunk cases are covered both by the string overload, which
 * returns an XDocument, and by the reader-to-writer overload. The last test switches the thread
 * culture to one whose short date has slashes, then checks that both daily files are named with
 * dashes.
 */
using Xunit;

namespace GalleVik.Tests
{
    public class CommonTests
    {
        /// <summary>
        /// Only the last case holds a complete entity, so it reads back as a single '&amp;'.
        /// "R&amp;am" looks like the start of one but is cut short, so it must be escaped like the
        /// others and read back exactly as written.
        /// </summary>
        [Theory]
        [InlineData("A & B", "A & B")]
        [InlineData("Smith&anderson", "Smith&anderson")]
        [InlineData("R&am", "R&am")]
        [InlineData("Bygg &amp; Rör", "Bygg & Rör")]
        public void SanitizeXmlString_escapes_bare_ampersands_and_keeps_escaped_ones(string text, string expected)
        {
            var doc = Common.SanitizeXmlString("<Agresso><AgressoQE><title>" + text + "</title></AgressoQE></Agresso>");

            Assert.Equal(expected, doc.Root.Element("AgressoQE").Element("title").Value);
        }

        [Fact]
        public void SanitizeXmlString_drops_characters_XML_forbids()
        {
            var doc = Common.SanitizeXmlString("<Agresso><AgressoQE><title>Faktura\u0001\u000B 12</title></AgressoQE></Agresso>");

            Assert.Equal("Faktura 12", doc.Root.Element("AgressoQE").Element("title").Value);
        }

        [Fact]
        public void SanitizeXmlString_escapes_an_ampersand_at_the_end_of_a_64K_chunk()
        {
            const string start = "<Agresso><AgressoQE><title>";
            // The '&' is the last character of the first 64K chunk.
            string text = new string('x', 65535 - start.Length) + "& B";

            var doc = Common.SanitizeXmlString(start + text + "</title></AgressoQE></Agresso>");

            // The expected value is the input text unchanged, so the '&' must have been escaped
            // even though its following " B" lies in the next chunk.
            Assert.Equal(text, doc.Root.Element("AgressoQE").Element("title").Value);
        }

        [Fact]
        public void SanitizeXmlString_escapes_an_ampersand_at_the_end_of_a_shorter_last_chunk()
        {
            // The second chunk is the lone '&'; the first chunk's "&amp;" is still in the buffer after it.
            var output = new System.IO.MemoryStream();
            using (var writer = new System.IO.StreamWriter(output))
                Common.SanitizeXmlString(writer, new System.IO.StringReader("&amp;" + new string('x', 65531) + "&"));

            Assert.EndsWith("x&amp;", System.Text.Encoding.UTF8.GetString(output.ToArray()));
        }

        [Fact]
        public void SaveAsFile_and_Log_write_their_daily_files_under_a_culture_whose_date_has_slashes()
        {
            var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
            // Under en-US, the culture's short date contains '/', which cannot appear in a file
            // name.
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("en-US");
            try
            {
                Common.SaveAsFile("line", "slashtest");
                Common.Log(new System.Xml.Linq.XDocument(new System.Xml.Linq.XElement("view")), "slashtest");
                // SaveAsFile's .txt name joins the prefix straight to the day, while Log's .xml
                // name puts a dash between them.
                string day = System.DateTime.Now.ToString("M-d-yyyy");
                Assert.True(System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory + "logs/slashtest" + day + ".txt"));
                Assert.True(System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory + "logs/slashtest-" + day + ".xml"));
            }
            finally
            {
                // Restores the thread's culture so that later tests on the same thread do not run
                // under en-US.
                System.Threading.Thread.CurrentThread.CurrentCulture = culture;
            }
        }
    }
}
