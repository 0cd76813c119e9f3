/*
 * Tests the library's helpers: XML serialization round trips, dated running numbers, log files and
 * string parsing. The sequence and log tests share the program folder's sequences.txt and logs
 * folder with any other caller, so each test deletes its files first to get known starting counts
 * and contents.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using MelroroLibrary.Extensions;
using MelroroLibrary.Formatting;
using MelroroLibrary.Logging;
using MelroroLibrary.Serialization;
using Xunit;

namespace MelroroLibrary.Tests
{
    /// <summary>
    /// Group is a nullable int so that leaving it unset gives an element marked xsi:nil instead of
    /// no element.
    /// </summary>
    public class Customer
    {
        public string Name { get; set; }
        public int? Group { get; set; }
        public Address Address { get; set; }
    }

    public class Address
    {
        public string City { get; set; }
    }

    public class MelroroLibraryTests
    {
        [Fact]
        public void SerializeGivesClassNameRootPropertyElementsAndNilForNull()
        {
            // Group stays null to exercise the nil case; Address checks that a nested object
            // becomes nested elements.
            var doc = new Customer { Name = "Acme", Address = new Address { City = "Umeå" } }.Serialize();

            Assert.Equal("Customer", doc.Root.Name.LocalName);
            Assert.Equal("Acme", doc.Root.Element("Name").Value);
            Assert.Equal("Umeå", doc.Root.Element("Address").Element("City").Value);
            XNamespace xsi = "http://www.w3.org/2001/XMLSchema-instance";
            Assert.Equal("true", doc.Root.Element("Group").Attribute(xsi + "nil").Value);

            var back = doc.Root.Deserialize<Customer>();
            Assert.Equal("Umeå", back.Address.City);
            Assert.Null(back.Group);
            // Two roots, one with a nil Group and one with Group 3, go through one shared
            // serializer and come back in order.
            var list = new List<XElement> { doc.Root, new Customer { Name = "B", Group = 3 }.Serialize().Root }.Deserialize<Customer>();
            Assert.Equal(new int?[] { null, 3 }, list.Select(x => x.Group));
        }

        [Fact]
        public void DateAndSequenceFormatCountsPerTextAndKeepsCountInFile()
        {
            // Removing the counter file resets every text's count, so each pattern's first call
            // gives 1.
            File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sequences.txt"));
            string day = DateTime.Now.ToString("yyMMdd", CultureInfo.InvariantCulture);

            // The date part is formatted first, so the counter key is K58, the day and "##"; the
            // first and second calls give 1 and 2, each padded to two digits.
            Assert.Equal($"K58{day}01", Formater.DateAndSequenceFormat("'K58'yyMMdd'##'"));
            Assert.Equal($"K58{day}02", Formater.DateAndSequenceFormat("'K58'yyMMdd'##'"));
            // A different text keeps its own count, so it starts at 1 again and is padded to six
            // digits.
            Assert.Equal("80000001", Formater.DateAndSequenceFormat("'80'######"));
            // Without '#' only the formatted date comes back and no count is kept.
            Assert.Equal(day, Formater.DateAndSequenceFormat("yyMMdd"));
        }

        [Fact]
        public void WriteAppendsToPerDayFileOrNamedFileInSubfolder()
        {
            string logs = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "logs");
            string daily = Path.Combine(logs, "test-" + DateTime.Now.ToString("MM-dd-yyyy") + ".log");
            string dump = Path.Combine(logs, "Vallera", "A-1.log");
            File.Delete(daily);
            File.Delete(dump);

            Log.Write("first", "test");
            Log.Error(new InvalidOperationException("broken"), "test", true, true);
            // No timestamp and no date, and the backslash puts A-1.log in a Vallera subfolder.
            Log.Write("{\"a\":1}", "Vallera\\A-1", false, false);

            string[] lines = File.ReadAllLines(daily);
            Assert.EndsWith(" - first", lines[0]);
            // Error writes exception.ToString(), which starts with the type name, a colon and the
            // message.
            Assert.Contains("InvalidOperationException: broken", lines[1]);
            Assert.Equal("{\"a\":1}" + Environment.NewLine, File.ReadAllText(dump));
        }

        [Fact]
        public void StringRulesTheJobsReadSettingsWith()
        {
            Assert.Equal(7, " 7 ".ToInt());
            Assert.Equal(1053, "sv".ToInt(1053));
            Assert.Null(((string)null).ToNullableInt());
            Assert.True("1".ToBoolean());
            Assert.True(StringExtension.ToBoolean("True"));
            Assert.False("0".ToBoolean());
            Assert.Equal("ACME AB x", "ACME\u00a0AB\tx\u200b".RemoveSpecialWhitespaces());
            Assert.Equal("abc", "abcdef".Truncate(3));
            Assert.Null(((string)null).Truncate(3));

            // The empty pieces from "&&" are dropped and the value " AB " comes back trimmed,
            // which leaves two pairs.
            var pairs = "valleraId=12&valleraAdministratorCode= AB &&".ToKeyValuePair("&");
            Assert.Equal("12", pairs["valleraId"]);
            Assert.Equal("AB", pairs["valleraAdministratorCode"]);
            Assert.Equal(2, pairs.Count);
            // Called with no separator, it splits these pairs on ';'.
            Assert.Equal("P-1", "Park=P-1;Road=P-2".ToKeyValuePair()["Park"]);
        }

        [Fact]
        public void UniqueFilenameNumbersAnExistingFile()
        {
            // A fresh folder makes sure no file already there changes the numbering.
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(folder);
            string file = Path.Combine(folder, "export.xml");
            Assert.Equal(file, file.UniqueFilename());
            File.WriteAllText(file, "");
            Assert.Equal(Path.Combine(folder, "export (1).xml"), StringExtension.UniqueFilename(file));
            Directory.Delete(folder, true);
        }
    }
}
