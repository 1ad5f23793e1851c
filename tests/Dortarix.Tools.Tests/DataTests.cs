/*
 * Covers the CXML string builder, the two-key ComplexTable and IDataReader getter extensions that
 * take defaults. XML output is parsed back with XmlDocument so that escaping is checked by a real
 * parser, and the reader tests run against an in-memory DataTable.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using System.Xml;
using Dortarix.Tools.ExtensionMethods;
using Dortarix.Tools.Xml;
using Xunit;

namespace Dortarix.Tools.Tests
{
    public class DataTests
    {
        [Fact]
        public void CxmlBuildsAWellFormedDocument()
        {
            var xml = new CXML();
            // The attribute value holds an apostrophe and an ampersand; the document must still
            // parse and GetAttribute must give the original text back.
            xml.BegTag("call", new NameValueCollection { { "id", "7" }, { "from", "O'Neil & Co" } });
            xml.Tag("note", "a < b", true);
            xml.Tag("agent", "ann", false);
            xml.Tag("queue", "Sales & <Support>", false);
            xml.EndTag("call");
            XmlDocument document = xml.XMLasDOM();
            Assert.Equal("7", document.DocumentElement.GetAttribute("id"));
            Assert.Equal("O'Neil & Co", document.DocumentElement.GetAttribute("from"));
            Assert.Equal("a < b", document.DocumentElement["note"].InnerText);
            Assert.Equal("Sales & <Support>", document.DocumentElement["queue"].InnerText);
            Assert.StartsWith("<?xml", xml.XMLWithHeader());
            // With true, child elements start on new lines indented by two spaces; carriage
            // returns are removed so the check holds with either line ending.
            Assert.Contains("\n  <agent>ann</agent>", xml.XMLWithHeader(true).Replace("\r", ""));
        }

        [Fact]
        public void ComplexTableIndexesByTwoKeys()
        {
            var table = new ComplexTable<int, string, string>();
            table.Add(1, "a", "one-a");
            table.Add(1, "b", "one-b");
            table.Add(2, "a", "two-a");
            Assert.Equal("one-b", table.GetObject(1, "b"));
            // An outer key that was never added gives null rather than an exception.
            Assert.Null(table.GetObject(3, "a"));
            // Count(1) counts only the inner entries under key 1, while CountTotal counts all
            // three.
            Assert.Equal(2, table.Count(1));
            Assert.Equal(3, table.CountTotal());
            table.Remove(1, "a");
            Assert.False(table.Contains(1, "a"));
            // Removing (1, "a") leaves (1, "b"), so key 1 is still present.
            Assert.True(table.Contains(1));
            Assert.Contains("one-b", table.ToXml());
        }

        [Fact]
        public void DataReaderGettersFallBackToDefaultsForNullAndMissingColumns()
        {
            var table = new DataTable();
            table.Columns.Add("n", typeof(int));
            table.Columns.Add("s", typeof(string));
            table.Columns.Add("d", typeof(DateTime));
            // The string and DateTime columns hold DBNull.
            table.Rows.Add(5, DBNull.Value, DBNull.Value);
            using (IDataReader reader = table.CreateDataReader())
            {
                Assert.True(reader.Read());
                Assert.Equal(5, reader.GetInt32(0, -1));
                Assert.Equal("none", reader.GetString(1, "none"));
                Assert.Null(reader.GetNullableDateTime(2));
                // Ordinal 9 lies past the three columns, yet the default -1 comes back instead of
                // an exception.
                Assert.Equal(-1, reader.GetInt32(9, -1));
            }
        }
    }
}
