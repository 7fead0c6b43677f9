/*
 * xUnit tests that run the built SIP options ping sensor against a stub gateway and check its exit
 * code and the XML it prints. Each test instance starts the stub in a field initializer and waits
 * in the constructor until it is listening. Dispose kills the stub. Each test then runs the sensor
 * through Sensor.Run or Sensor.Start.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using Xunit;

namespace CsSensorTests
{
    public class SipOptionsPingSensorTests : IDisposable
    {
        private readonly string Program = Sensor.ProgramPath("SipOptionsPingSensor", "SipOptionsPingSensor.exe");
        /// <summary>
        /// xUnit makes a new instance for each test, so each test starts its own stub on port 5067
        /// with user alice and password pass=word.
        /// </summary>
        private readonly Process gateway = Sensor.Start(Sensor.ProgramPath("stubs/SipGateway", "SipGateway.exe"), new[] { "5067", "alice", "pass=word" });

        public SipOptionsPingSensorTests()
        {
            // ReadLine blocks until the stub writes its first line, so no ping is sent before the
            // gateway is listening.
            gateway.StandardOutput.ReadLine(); // "Listening on …"
        }

        public void Dispose()
        {
            // Killing the stub frees port 5067 for the stub of the next test instance.
            gateway.Kill();
        }

        /// <summary>
        /// The default port is the one the stub listens on.
        /// </summary>
        private (int ExitCode, string Output) Ping(string user, string password, string port = "5067", string timeout = "5")
        {
            return Sensor.Run(Program, new[] { "-ip=127.0.0.1", "-port=" + port, "-user=" + user, "-pw=" + password, "-timeout=" + timeout });
        }

        [Fact]
        public void AnswersTheChallengeAndReportsTheResponseTime()
        {
            // The password holds "=": the value is all that follows the first one.
            var run = Ping("alice", "pass=word");
            var prtg = Sensor.Xml(run.Output);
            Assert.Equal(0, run.ExitCode);
            Assert.Equal("Response Time", prtg.Element("result").Element("channel").Value);
            // The invariant culture makes the decimal point parse whatever the machine's locale.
            Assert.True(double.Parse(prtg.Element("result").Element("value").Value, System.Globalization.CultureInfo.InvariantCulture) > 0);
        }

        [Fact]
        public void ReportsWrongCredentialsNoAnswerAndErrorCodes()
        {
            Assert.Equal("The entered username or password is incorrect", Sensor.Xml(Ping("alice", "wrong").Output).Element("text").Value);
            Assert.Equal("Device returned errorcode: 404 Not Found", Sensor.Xml(Ping("bob", "secret").Output).Element("text").Value);
            // Nothing here listens on 5068, so the one-second timeout runs out; StartsWith allows
            // more text after the message.
            Assert.StartsWith("The device did not respond within the given timeout.", Sensor.Xml(Ping("alice", "secret", "5068", "1").Output).Element("text").Value);
        }

        [Fact]
        public void ShowsTheHelpDialogWithNoArguments()
        {
            // Xvfb picks a free display and writes its number to standard output; it listens on
            // loopback TCP alone, so that a /tmp/.X11-unix it may not write to doesn't matter.
            var xvfb = Process.Start(new ProcessStartInfo("Xvfb", "-displayfd 1 -listen tcp -nolisten unix -nolisten local") { UseShellExecute = false, RedirectStandardOutput = true });
            // Xvfb's first output line is the display number, reached over loopback TCP, since
            // Xvfb listens only there.
            var help = Sensor.Start(Program, new string[0], new Dictionary<string, string> { { "DISPLAY", "127.0.0.1:" + xvfb.StandardOutput.ReadLine() } });
            var errors = help.StandardError.ReadToEndAsync();
            bool ended = help.WaitForExit(5000);
            if (!ended)
                Process.GetProcessById(help.Id).Kill();
            Process.GetProcessById(xvfb.Id).Kill();
            // The test passes only if the program is still running after five seconds, showing its
            // dialog; any standard error output becomes the failure message.
            Assert.False(ended, errors.Result);
            Assert.DoesNotContain("Exception", errors.Result);
        }

        [Fact]
        public void CollectsEveryParameterError()
        {
            var run = Sensor.Run(Program, new[] { "-port=http", "-timeout=601", "-retry=61", "-ip=127.0.0.1" });
            Assert.Equal(1, run.ExitCode);
            string text = Sensor.Xml(run.Output).Element("text").Value;
            // Every message is cut after its first '.'. Value errors appear in argument order,
            // followed by the missing -user and -pw.
            Assert.Equal(new[] { "The value for parameter -port=<value> is invalid.", "The value for parameter -timeout=<value> is invalid.", "The value for parameter -retry=<value> is invalid.", "Parameter -user is mandatory.", "Parameter -pw is mandatory." },
                Array.ConvertAll(text.Split(new[] { " - " }, StringSplitOptions.None), t => t.Substring(0, t.IndexOf('.') + 1)));

            // Without -port there is a single error, naming "-port=".
            run = Sensor.Run(Program, new[] { "-ip=127.0.0.1", "-user=alice", "-pw=secret" });
            Assert.Equal("Parameter -port= is mandatory.", Sensor.Xml(run.Output).Element("text").Value);
        }
    }
}
