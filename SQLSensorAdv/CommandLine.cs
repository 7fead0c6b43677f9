using System;
using System.Collections.Generic;
using System.Security;

namespace SQLSensorAdv
{
    /// <summary>
    /// The sensor's start: reads the "-name=value" arguments, runs SQLConnector and prints its result,
    /// or the monitor's error document with the exception's message.
    /// </summary>
    static class CommandLine
    {
        /// <summary>
        /// "-name=value" becomes name (case ignored) and everything after the first "=".
        /// </summary>
        public static IDictionary<string, string> Read(IEnumerable<string> args)
        {
            var pars = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string arg in args)
            {
                int index = arg.IndexOf('=');
                if (arg.StartsWith("-") && index > 1)
                    pars[arg.Substring(1, index - 1)] = arg.Substring(index + 1);
            }
            return pars;
        }

        /// <summary>
        /// Returns the exit code: 0 with the result printed, 2 with the error document.
        /// </summary>
        public static int Run(IEnumerable<string> args)
        {
            var pars = Read(args);
            var connector = new SQLConnector();
            if (pars.ContainsKey("debugfile"))
                connector.Debugfile = pars["debugfile"];
            try
            {
                connector.Run(pars);
                return 0;
            }
            catch (Exception ex)
            {
                Console.Write("<prtg>\r\n\t<error>1</error>\r\n\t<text>{0}</text>\r\n</prtg>", SecurityElement.Escape(ex.Message));
                return 2;
            }
        }
    }
}
