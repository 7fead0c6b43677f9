using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace CsSensorTests
{
    /// <summary>
    /// Starts the built programs as the probe does: under Mono (or the SDK's host for a .dll),
    /// with the arguments given, standard output read and the exit code kept.
    /// </summary>
    static class Sensor
    {
        public static readonly string Root = FindRoot();

        static string FindRoot()
        {
            string folder = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(folder, "Sensors.sln")))
                folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar));
            return folder;
        }

        /// <summary>
        /// The program as the build left it, in the configuration the tests were built in.
        /// </summary>
        public static string ProgramPath(string project, string program, string framework = "net48")
        {
            string configuration = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)).Parent.Name;
            return Path.Combine(Root, project, "bin", configuration, framework, program);
        }

        public static Process Start(string program, IEnumerable<string> arguments, IDictionary<string, string> environment = null)
        {
            var info = new ProcessStartInfo(program.EndsWith(".dll") ? "dotnet" : "mono")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
                Arguments = string.Join(" ", new[] { program }.Concat(arguments).Select(a => "\"" + a.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"")),
            };
            info.EnvironmentVariables["MONO_IOMAP"] = "all";
            foreach (var pair in environment ?? new Dictionary<string, string>())
                info.EnvironmentVariables[pair.Key] = pair.Value;
            return Process.Start(info);
        }

        /// <summary>
        /// Runs the program to its end and returns its exit code and standard output.
        /// </summary>
        public static (int ExitCode, string Output) Run(string program, IEnumerable<string> arguments, IDictionary<string, string> environment = null)
        {
            using (var p = Start(program, arguments, environment))
            {
                var errors = p.StandardError.ReadToEndAsync();
                string output = p.StandardOutput.ReadToEnd();
                if (!p.WaitForExit(120000))
                    p.Kill();
                return (p.ExitCode, output);
            }
        }

        /// <summary>
        /// The root element of the document in a program's output, from its first '&lt;'.
        /// </summary>
        public static XElement Xml(string output)
        {
            return XDocument.Parse(output.Substring(output.IndexOf('<'))).Root;
        }
    }
}
