using Xunit;

namespace GalleVik.Tests
{
    public class CommonTests
    {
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
    }
}
