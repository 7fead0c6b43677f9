/*
 * A class fixture copies the built GAnalyticsXML program to a temporary folder and points its
 * config at a local HTTP service on port 8086. It then writes nine days of figures for one profile
 * and starts that service on them. xUnit shares this one fixture among all the class's tests and
 * disposes of it after them. Every line the service prints lands in Requests, so a test counts the
 * data queries it causes by comparing the count before and after its runs. The tests cover the
 * metric list, the profile list, totals, averages and the error messages.
 */
using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Xml.Linq;
using Xunit;

namespace CsSensorTests
{
    /// <summary>
    /// The stand-in service with its data, started once for the tests, and a copy of the program
    /// whose settings point at it.
    /// </summary>
    public class AnalyticsService : IDisposable
    {
        private readonly string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ga-" + Guid.NewGuid().ToString("N"))).FullName;
        public readonly string Program;
        private readonly Process service;
        public readonly ConcurrentQueue<string> Requests = new ConcurrentQueue<string>();

        public AnalyticsService()
        {
            // A copy of the program whose settings point at the stand-in.
            string built = Path.GetDirectoryName(Sensor.ProgramPath("GAnalyticsXML", "GAnalyticsXML.exe"));
            // The whole build output is copied, so the copy runs beside its own config and the
            // built config stays as it was.
            foreach (string file in Directory.GetFiles(built))
                File.Copy(file, Path.Combine(folder, Path.GetFileName(file)));
            Program = Path.Combine(folder, "GAnalyticsXML.exe");
            string config = Program + ".config";
            // Both remote base addresses become the local service's, so sign-in and data requests
            // reach port 8086.
            File.WriteAllText(config, File.ReadAllText(config).Replace("https://www.googleapis.com/", "http://127.0.0.1:8086/").Replace("https://www.google.com/", "http://127.0.0.1:8086/"));

            // Days 1 to 7 before today have 10 visits, 3 pageviews, 8 visitors and 5 new visits a day
            // for each day back; today and day 8 have 1000 of each, which no 7-day run may count.
            string data = Path.Combine(folder, "analytics.csv");
            // For k from 1 to 7, visits are 10k, so seven days total 10×28 = 280; pageviews total
            // 84, visitors 224 and new visits 140.
            File.WriteAllLines(data, new[] { "profile,name,date,visits,pageviews,visitors,newVisits" }.Concat(Enumerable.Range(0, 9).Select(k =>
                string.Format("1001,www.example.org,{0:yyyy-MM-dd},{1},{2},{3},{4}", DateTime.Today.AddDays(-k), k % 8 == 0 ? 1000 : 10 * k, k % 8 == 0 ? 1000 : 3 * k, k % 8 == 0 ? 1000 : 8 * k, k % 8 == 0 ? 1000 : 5 * k))));

            service = Sensor.Start(Sensor.ProgramPath("stubs/GoogleAnalytics", "GoogleAnalytics.exe"), new[] { "8086", data, "analyst@example.org", "secret" });
            var listening = new ManualResetEventSlim();
            // The first line printed is the listening line, which releases the wait; each later
            // line is one request's method and path.
            service.OutputDataReceived += (sender, e) => { if (e.Data != null) { Requests.Enqueue(e.Data); listening.Set(); } };
            service.BeginOutputReadLine();
            listening.Wait(10000);
        }

        public void Dispose()
        {
            // Kill ends the service, whose request loop never returns.
            service.Kill();
            Directory.Delete(folder, true);
        }
    }

    public class GAnalyticsXMLTests : IClassFixture<AnalyticsService>
    {
        private readonly AnalyticsService service;

        public GAnalyticsXMLTests(AnalyticsService service)
        {
            this.service = service;
        }

        private int DataRequests
        {
            get { return service.Requests.Count(r => r.StartsWith("GET /analytics/v3/data/ga")); }
        }

        private (int ExitCode, string Output) Run(params string[] arguments)
        {
            return Sensor.Run(service.Program, arguments);
        }

        [Fact]
        public void ListsTheSupportedMetrics()
        {
            var groups = Sensor.Xml(Run("-lm").Output).Elements("group").ToList();
            Assert.Equal(8, groups.Count);
            Assert.Equal(new[] { "visits", "timeOnSite", "avgTimeOnSite" }, groups[1].Elements("item").Select(i => i.Value));
        }

        [Fact]
        public void ListsTheProfileIds()
        {
            var list = Sensor.Xml(Run("-u=analyst@example.org", "-p=secret", "-li").Output);
            Assert.Equal("ProfileID's for analyst@example.org", list.Element("text").Value);
            Assert.Equal("www.example.org=1001", string.Join(";", list.Elements("item").Select(i => i.Element("name").Value + "=" + i.Element("id").Value)));
        }

        [Fact]
        public void TotalsEachMetricOverTheDaysInOneRequestAGroup()
        {
            int before = DataRequests;
            // visits and pageviews lie in different metric groups, hence two data requests; the
            // password in single quotes is still accepted.
            var run = Run("-u=analyst@example.org", "-p='secret'", "-id=1001", "-m=visits,pageviews", "-d=7");
            Assert.Equal(0, run.ExitCode);
            var prtg = Sensor.Xml(run.Output);
            // These are sums over days 1 to 7: 10×28 = 280 visits and 3×28 = 84 pageviews.
            Assert.Equal(new[] { "visits=280", "pageviews=84" }, prtg.Elements("result").Select(r => r.Element("channel").Value + "=" + r.Element("value").Value));
            Assert.Equal(before + 2, DataRequests);

            run = Run("-u=analyst@example.org", "-p=secret", "-id=1001", "-m=visits,pageviews", "-d=7", "-a");
            // With -a each total is averaged over the 7 days: 280/7 = 40 and 84/7 = 12.
            Assert.Equal(new[] { "40", "12" }, Sensor.Xml(run.Output).Elements("result").Select(r => r.Element("value").Value));

            // Without -m: the default metrics, percentNewVisits worked out from the totals.
            run = Run("-u=analyst@example.org", "-p=secret", "-id=1001", "-d=7");
            // The service works out percentNewVisits as 140 new visits × 100 / 280 visits = 50,
            // and visitors is 8×28 = 224.
            Assert.Equal(new[] { "percentNewVisits=50", "visitors=224", "Visits=280" }, Sensor.Xml(run.Output).Elements("result").Select(r => r.Element("channel").Value + "=" + r.Element("value").Value));
        }

        [Fact]
        public void ReportsBadMetricsRefusedSignInAndMissingOptions()
        {
            int before = DataRequests;
            // Both checks fail before any sign-in, as the unchanged request count shows, so the
            // made-up credentials never matter.
            Assert.Equal("Metric \"hits\" is not supported.", Sensor.Xml(Run("-u=a", "-p=b", "-id=1001", "-m=visits,hits").Output).Element("text").Value);
            // These are 11 metrics of one group, one over the limit.
            Assert.Equal("Group \"Page Tracking\" exceeds the maximum of 10 metrics.", Sensor.Xml(Run("-u=a", "-p=b", "-id=1001", "-m=entrances,bounces,pageviews,uniquePageviews,timeOnPage,exits,pageLoadSample,pageLoadTime,entranceRate,entranceBounceRate,visitBounceRate").Output).Element("text").Value);
            Assert.Equal(before, DataRequests);

            var refused = Run("-u=analyst@example.org", "-p=wrong", "-id=1001", "-m=visits");
            // A wrong password gets the service's 403 BadAuthentication answer, and the program
            // exits with 2.
            Assert.Equal(2, refused.ExitCode);
            Assert.EndsWith("Error=BadAuthentication", Sensor.Xml(refused.Output).Element("text").Value);

            foreach (var arguments in new[] { new[] { "-p=b", "-id=1001" }, new[] { "-u=a", "-id=1001" }, new[] { "-u=a", "-p=b" } })
                Assert.StartsWith("Usage: GAnalyticsXML.exe -u=username -p=password -id=profileID", Run(arguments).Output);
        }
    }
}
