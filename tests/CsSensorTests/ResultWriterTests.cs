/*
 * Fills XmlResultSet objects in memory, prints each one through captured standard output and
 * parses the XML. The tests check how each reading type is written, which message is kept, and
 * what an error reading does to the output.
 */
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Xml.Linq;
using ResultWriter;
using Xunit;

namespace CsSensorTests
{
    public class ResultWriterTests
    {
        private static XElement Print(XmlResultSet set)
        {
            // Capture runs the print method and returns what it wrote, which must parse as one XML
            // document.
            return XDocument.Parse(StandardOutput.Capture(set.print)).Root;
        }

        [Fact]
        public void PrintsEachReadingType()
        {
            var set = new XmlResultSet { HasChanged = true };
            set.Add(new Result(3) { Type = ResultType.Integer, ValueI = 42, HasChanged = false });
            set.Add(new Result("Load") { Type = ResultType.Float, ValueF = 0.755 });
            set.Add(new Result("Packets") { Type = ResultType.Counter, ValueI = 1200 });

            // On a machine whose culture writes a comma, the value keeps its point and decimals.
            var culture = Thread.CurrentThread.CurrentCulture;
            // This culture writes a comma as its decimal separator; it is restored in finally so
            // that later tests on this thread keep their own culture.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            List<XElement> results;
            try { results = Print(set).Elements("result").ToList(); }
            finally { Thread.CurrentThread.CurrentCulture = culture; }
            // A result made with a number is written with ChannelId and one made with a name with
            // Channel. Integer gives float 0, Float gives float 1 and Absolute, and Counter gives
            // Difference.
            Assert.Equal("3", results[0].Element("ChannelId").Value);
            Assert.Equal("42", results[0].Element("Value").Value);
            Assert.Equal("0", results[0].Element("float").Value);
            Assert.Equal("true", results[0].Element("notifyChanged").Value);
            Assert.Equal("Load", results[1].Element("Channel").Value);
            Assert.Equal("0.755", results[1].Element("Value").Value);
            Assert.Equal("1", results[1].Element("float").Value);
            Assert.Equal("Absolute", results[1].Element("mode").Value);
            Assert.Null(results[1].Element("notifyChanged"));
            Assert.Equal("1200", results[2].Element("Value").Value);
            Assert.Equal("Difference", results[2].Element("mode").Value);
        }

        [Fact]
        public void KeepsTheFirstMessageSetAfterOk()
        {
            var set = new XmlResultSet();
            set.Message = "disk almost full";
            // A second assignment leaves the first message in place.
            set.Message = "later text";
            Assert.Equal("disk almost full", Print(set).Element("text").Value);
        }

        [Fact]
        public void AnErrorReadingLeavesTheResultsOut()
        {
            var set = new XmlResultSet();
            set.Add(new Result("Load") { Type = ResultType.Float, ValueF = 1, State = ResultState.Warning });
            set.Add(new Result("Disk") { Type = ResultType.Integer, ValueI = 0, State = ResultState.Error });
            set.Message = "Disk missing";

            var prtg = Print(set);
            // One Error reading sets the error flag and drops every result, the Warning one too,
            // while the message becomes the text.
            Assert.Equal("1", prtg.Element("error").Value);
            Assert.Empty(prtg.Elements("result"));
            Assert.Equal("Disk missing", prtg.Element("text").Value);
        }
    }
}
