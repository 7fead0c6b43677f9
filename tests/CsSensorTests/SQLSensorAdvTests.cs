/*
 * Calls the sensor's CommandLine.Run in-process with default arguments followed by each test's
 * own, capturing what it writes to Console and parsing that as one XML element. Tests that read or
 * change rows first call Reset, which recreates the readings table with alpha 10, beta 20 and
 * gamma 30. Alpha reads alpha's amount back to show whether a change stayed. Theories fed from
 * Servers run once per server type; the rest use PostgreSQL only.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Xml.Linq;
using SQLSensorAdv;
using Xunit;

namespace CsSensorTests
{
    /// <summary>
    /// Runs the sensor's start against the PostgreSQL and MariaDB databases that .ci/run makes
    /// (database, user and password "sensors" on 127.0.0.1). What follows the query is the same
    /// code for both, so only the transactions are tried on both.
    /// </summary>
    public class SQLSensorAdvTests
    {
        /// <summary>
        /// Each array is one theory case, and its value is passed as -server=.
        /// </summary>
        public static IEnumerable<object[]> Servers = new[] { new object[] { "PostgreSQL" }, new object[] { "MySQL" } };

        /// <summary>
        /// The defaults describe one channel named A with one unit and one difference flag. A test
        /// with more channels must give each per-channel option as a list split by |, one entry per
        /// channel.
        /// </summary>
        private static readonly string[] Defaults = { "-host=127.0.0.1", "-database=sensors", "-dbuser=sensors", "-dbpass=sensors", "-dbauth=1", "-sslmode=Disable", "-transaction=None", "-querytype=PullData", "-handledbnull=0", "-selectvalue=ColumnName", "-channelnames=A", "-units=Count", "-customunits=", "-isdif=0" };

        /// <summary>
        /// Runs the start with the defaults, then the given arguments (a later one wins).
        /// </summary>
        private static (int ExitCode, XElement Prtg) Run(params string[] arguments)
        {
            var output = new StringWriter();
            var saved = Console.Out;
            // Output is swapped in here and restored in finally, so a run that throws doesn't
            // leave Console writing to the buffer.
            Console.SetOut(output);
            int exitCode;
            try { exitCode = CommandLine.Run(Defaults.Concat(arguments)); }
            finally { Console.SetOut(saved); }
            return (exitCode, XElement.Parse(output.ToString()));
        }

        /// <summary>
        /// The values of the user channels, after the three timing and count results.
        /// </summary>
        private static string[] Values(XElement prtg)
        {
            return prtg.Elements("result").Skip(3).Select(r => r.Element("value").Value).ToArray();
        }

        private static string Error(XElement prtg)
        {
            Assert.Equal("1", prtg.Element("error").Value);
            return prtg.Element("text").Value;
        }

        private static void Reset(string server)
        {
            // A ChangeDB run of three statements split by semicolons; DROP TABLE IF EXISTS lets it
            // also run when the table does not exist yet.
            var run = Run("-server=" + server, "-querytype=ChangeDB", "-query=DROP TABLE IF EXISTS readings; CREATE TABLE readings (name varchar(20), amount int); INSERT INTO readings VALUES ('alpha', 10), ('beta', 20), ('gamma', 30)", "-selectors=");
            Assert.Equal(0, run.ExitCode);
        }

        private static string Alpha(string server)
        {
            return Values(Run("-server=" + server, "-query=SELECT amount FROM readings WHERE name = 'alpha'", "-selectors=amount").Prtg)[0];
        }

        [Theory, InlineData("PostgreSQL")]
        public void ReadsChannelsByEverySelectorMode(string server)
        {
            Reset(server);
            // ColumnID 1 picks the second column of the first row, alpha's 10. Message selector 0
            // picks that row's name, and the third fixed result counts the 3 rows.
            var run = Run("-server=" + server, "-selectvalue=ColumnID", "-query=SELECT name, amount FROM readings ORDER BY name", "-selectors=1", "-msgselector=0", "-msgtemplate=first: {0}");
            Assert.Equal(0, run.ExitCode);
            Assert.Equal(new[] { "10" }, Values(run.Prtg));
            Assert.Equal("3", run.Prtg.Elements("result").ElementAt(2).Element("value").Value);
            Assert.Equal("first: alpha", run.Prtg.Element("text").Value);
            // The ampersand and angle brackets come back whole from the parsed XML, so the message
            // text is escaped when written.
            Assert.Equal("R&D <lab>", Run("-server=" + server, "-query=SELECT 'R&D <lab>' AS name, 1 AS one", "-selectors=one", "-msgselector=name").Prtg.Element("text").Value);

            Assert.Equal(new[] { "10" }, Values(Run("-server=" + server, "-query=SELECT name, amount FROM readings ORDER BY name", "-selectors=amount").Prtg));
            // Row numbers count from 0: rows 0 and 2 in name order are alpha 10 and gamma 30.
            Assert.Equal(new[] { "10", "30" }, Values(Run("-server=" + server, "-selectvalue=RowNumber", "-query=SELECT amount FROM readings ORDER BY name", "-channelnames=A|B", "-selectors=0|2", "-units=Count|Count", "-customunits=|", "-isdif=0|1").Prtg));
            // KeyValue matches each selector against the first column and takes the second: beta
            // gives 20 and gamma 30. An isdif of 1 gives Mode Difference.
            var keyValue = Run("-server=" + server, "-selectvalue=KeyValue", "-query=SELECT name, amount FROM readings", "-channelnames=B|G", "-selectors=beta|gamma", "-units=Count|Custom", "-customunits=|pcs", "-isdif=0|1").Prtg;
            Assert.Equal(new[] { "20", "30" }, Values(keyValue));
            Assert.Equal("pcs", keyValue.Elements("result").Last().Element("CustomUnit").Value);
            Assert.Equal("Difference", keyValue.Elements("result").Last().Element("Mode").Value);
        }

        [Theory, MemberData(nameof(Servers))]
        public void CommitsOrRollsBackTheChanges(string server)
        {
            Reset(server);
            // The update touches alpha and beta, so the count is 2. After the rollback alpha is
            // still 10, and after the commit below it becomes 11.
            var run = Run("-server=" + server, "-querytype=ChangeDB", "-transaction=Rollback", "-query=UPDATE readings SET amount = amount + 1 WHERE name <> 'gamma'", "-selectors=");
            Assert.Equal("2", run.Prtg.Elements("result").ElementAt(2).Element("value").Value);
            Assert.Equal("10", Alpha(server));

            run = Run("-server=" + server, "-querytype=ChangeDB", "-transaction=Commit", "-query=UPDATE readings SET amount = amount + 1 WHERE name <> 'gamma'", "-selectors=");
            Assert.Equal("2", run.Prtg.Elements("result").ElementAt(2).Element("value").Value);
            Assert.Equal("11", Alpha(server));

            // The second statement fails, so the first one's change is rolled back.
            run = Run("-server=" + server, "-transaction=Commit", "-query=UPDATE readings SET amount = 0; SELECT amount FROM no_such_table", "-selectors=amount");
            // The failure gives exit code 2 and an error text naming the missing table.
            Assert.Equal(2, run.ExitCode);
            Assert.Contains("no_such_table", Error(run.Prtg));
            Assert.Equal("11", Alpha(server));
        }

        [Theory, InlineData("PostgreSQL")]
        public void ConvertsNullsStringsTimesDatesAndBooleans(string server)
        {
            // With handledbnull 0 a NULL reads as 0; with 1 it is an error naming the channel.
            Assert.Equal(new[] { "0" }, Values(Run("-server=" + server, "-query=SELECT NULL AS n", "-selectors=n").Prtg));
            Assert.Equal("A is [DBNull].", Error(Run("-server=" + server, "-query=SELECT NULL AS n", "-selectors=n", "-handledbnull=1").Prtg));

            // Strings are parsed as numbers: '01:30:00' becomes 5400 seconds (1.5 × 3600), and the
            // booleans become 1 and 0.
            var run = Run("-server=" + server, "-query=SELECT '12' AS i, '12.5' AS d, '01:30:00' AS t, '01/02/1900' AS s, true AS y, false AS n", "-channelnames=I|D|T|S|Y|N", "-selectors=i|d|t|s|y|n", "-units=Count|Count|Count|Count|Count|Count", "-customunits=|||||", "-isdif=0|0|0|0|0|0");
            Assert.Equal(new[] { "12", "12.5", "5400", "86400", "1", "0" }, Values(run.Prtg));
            Assert.Equal("1", run.Prtg.Elements("result").ElementAt(4).Element("Float").Value);
            Assert.Null(run.Prtg.Elements("result").ElementAt(3).Element("Float"));
            Assert.StartsWith("I: \"later\" [System.String] value can not be parsed.", Error(Run("-server=" + server, "-query=SELECT 'later' AS i", "-channelnames=I", "-selectors=i").Prtg));
        }

        [Fact]
        public void SkipsAStatementWithAnOddApostropheAtOnce()
        {
            // The trailing comment holds one apostrophe. The run goes on a task with a 30-second
            // wait, so a run that doesn't finish fails the test instead of blocking it.
            var run = Task.Run(() => Run("-server=PostgreSQL", "-query=SELECT 1 AS one; SELECT 2 AS two -- the second query's comment", "-selectors=one"));
            Assert.True(run.Wait(TimeSpan.FromSeconds(30)), "the query was not split");
            Assert.Equal(new[] { "1" }, Values(run.Result.Prtg));
            // The third fixed result counts the one row the first statement returns.
            Assert.Equal("1", run.Result.Prtg.Elements("result").ElementAt(2).Element("value").Value);
        }

        [Fact]
        public void ReportsMissingParametersAndUnknownNames()
        {
            var output = new StringWriter();
            var saved = Console.Out;
            Console.SetOut(output);
            // This run gets only -handledbnull, without the defaults, and exits with 2;
            // -channelnames is the missing parameter it reports.
            try { Assert.Equal(2, CommandLine.Run(new[] { "-handledbnull=0" })); }
            finally { Console.SetOut(saved); }
            Assert.Equal("Parameter -channelnames is missing", Error(XElement.Parse(output.ToString())));

            Assert.Equal("\"Sybase\" is not a known Servertype", Error(Run("-server=Sybase", "-query=SELECT 1 AS a", "-selectors=a").Prtg));
            Assert.Equal("\"Cells\" is not a valid SelectValue", Error(Run("-server=PostgreSQL", "-selectvalue=Cells", "-query=SELECT 1 AS a", "-selectors=a").Prtg));
            Assert.Equal("Column \"b\" could not be found in the returned 1 datatables", Error(Run("-server=PostgreSQL", "-query=SELECT 1 AS a", "-selectors=b").Prtg));
        }
    }
}
