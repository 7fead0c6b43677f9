/*
 * Runs the built CSVSensor program as a child process and checks its list, its reading for one
 * folder against what df reports, and its argument errors. CLUSTER_VOLUMES is set to a fresh
 * temporary folder holding two subfolders. xUnit makes a new instance for each test, so every test
 * gets its own folder: the field initializer and constructor make it, and Dispose deletes it.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using Xunit;

namespace CsSensorTests
{
    public class CSVSensorTests : IDisposable
    {
        private readonly string Program = Sensor.ProgramPath("CSVSensor", "CSVSensor.dll", "net10.0");
        /// <summary>
        /// A GUID in the name keeps each instance's folder apart from the folder of any other run.
        /// </summary>
        private readonly string volumes = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "csv-" + Guid.NewGuid().ToString("N"))).FullName;
        private readonly Dictionary<string, string> environment;

        public CSVSensorTests()
        {
            Directory.CreateDirectory(Path.Combine(volumes, "Volume1"));
            Directory.CreateDirectory(Path.Combine(volumes, "Volume2"));
            // The sensor lists the subfolders of CLUSTER_VOLUMES, each as a server name with its
            // full path, as the list test expects.
            environment = new Dictionary<string, string> { { "PSModulePath", Path.Combine(Sensor.Root, "stubs") }, { "CLUSTER_VOLUMES", volumes } };
        }

        public void Dispose()
        {
            Directory.Delete(volumes, true);
        }

        private (int ExitCode, string Output) Run(params string[] arguments)
        {
            // Host, user and password always come first, so each test passes only its action and
            // instance arguments.
            return Sensor.Run(Program, new[] { "-host=localhost", "-user=cluster\\admin", "-pass=secret" }.Concat(arguments), environment);
        }

        [Fact]
        public void ListsEveryVolume()
        {
            var items = Sensor.Xml(Run("-act=List").Output).Elements("item").Select(i => i.Element("server").Value + "=" + i.Element("volume").Value);
            Assert.Equal(new[] { "Volume1=" + Path.Combine(volumes, "Volume1"), "Volume2=" + Path.Combine(volumes, "Volume2") }, items);
        }

        [Fact]
        public void ReportsFreeShareFreeBytesAndSizeOfOneVolume()
        {
            string folder = Path.Combine(volumes, "Volume2");
            var values = Sensor.Xml(Run("-act=GetData", "-serv=Volume2", "-inst=" + folder).Output).Elements("result").Select(r => r.Element("value").Value).ToArray();

            // With -B1, df prints bytes: its first line is the header, and its second holds the
            // size and then the available bytes.
            var df = Process.Start(new ProcessStartInfo("df", "-B1 --output=size,avail " + folder) { RedirectStandardOutput = true, UseShellExecute = false });
            var figures = df.StandardOutput.ReadToEnd().Split('\n')[1].Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(long.Parse).ToArray();
            long free = long.Parse(values[1]), size = long.Parse(values[2]);
            Assert.Equal(figures[0], size);
            // Free space may be off by 100,000,000 bytes either way, since it can change between
            // the sensor's reading and df's.
            Assert.InRange(free, figures[1] - 100000000, figures[1] + 100000000);
            Assert.Equal(100.0 * free / size, double.Parse(values[0], CultureInfo.InvariantCulture), 6);

            Assert.Equal("Could not retrieve data for cluster shared volume /nowhere.", Sensor.Xml(Run("-act=GetData", "-serv=Volume2", "-inst=/nowhere").Output).Element("text").Value);
        }

        [Fact]
        public void CollectsTheArgumentErrors()
        {
            // This run skips the fixed credentials, so every mandatory parameter is reported
            // missing, yet the sensor still exits with 0.
            var run = Sensor.Run(Program, new[] { "host=localhost", "-color=red", "-pass=", "-act=Delete" }, environment);
            Assert.Equal(0, run.ExitCode);
            Assert.Equal("Argument host=localhost is invalid. - Unknown Parametername color - Argument -pass= does not specify a value. - The value for Parameter Action is invalid. Valid values are: List | GetData"
                + "Missing mandatory parameter Host (-host=)\r\nMissing mandatory parameter Username (-user=)\r\nMissing mandatory parameter Password (-pass=)\r\nMissing mandatory parameter Action (-act=)\r\n\n",
                run.Output);
        }
    }
}
