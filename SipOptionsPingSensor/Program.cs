/*
 * Parses the command-line options into server address, port, credentials, timeout and retry count,
 * then validates them. If any check fails, every problem is printed together in one <prtg> error
 * document and the process exits with code 1. Otherwise the values go to SipPinger, whose run
 * method performs the check and writes the result. Unset options keep sentinel defaults (port -1,
 * empty strings) so validation can tell a missing option from an invalid one.
 */
using System;
using System.Diagnostics;
using System.Reflection;
using System.Windows.Forms;
using SipOptionsPingSensor;

namespace SipOptionsPingSensor
{
    class Program
    {
        static void Main(string[] args)
        {
            // -1 marks the port as not given; a value that fails to parse becomes 0 instead, so
            // the two cases produce different messages below.
            int port = -1;
            // Seconds, used when -timeout= is absent; SipPinger multiplies it by 1000.
            int timeout = 30;
            // Zero extra attempts by default, yet SipPinger still sends up to two requests so a
            // digest challenge can be answered.
            int retrys = 0;
            string sip_server_ip = string.Empty;
            string sip_username = string.Empty;
            string sip_pw = string.Empty;
            string error_msg = string.Empty;

            // showHelp returns once the dialog is closed, so execution continues; with no
            // arguments, validation then reports each missing mandatory option.
            if (args.Length == 0 || args[0] == "--help")
                showHelp();

            foreach (string arg in args)
            {
                // Takes everything up to and including the first '=', so "-port=5060" gives
                // "-port="; an argument without '=' gives an empty string (IndexOf returns -1,
                // length 0), matches no case and is ignored. A repeated option overwrites the
                // earlier value.
                string current_argument = arg.Substring(0, arg.IndexOf("=") + 1);
                switch (current_argument)
                {
                    case "-ip=":
                        sip_server_ip = arg.Substring(arg.IndexOf("=") + 1);
                        break;
                    case "-port=":
                        try
                        {
                            port = int.Parse(arg.Substring(arg.IndexOf("=") + 1));
                        }
                        catch (FormatException)
                        {
                            // 0 lies outside 1 to 65535, so a non-numeric port is reported as
                            // invalid rather than missing.
                            port = 0;
                        }

                        break;
                    case "-user=":
                        sip_username = arg.Substring(arg.IndexOf("=") + 1);
                        break;
                    case "-pw=":
                        sip_pw = arg.Substring(arg.IndexOf("=") + 1);
                        break;
                    case "-timeout=":
                        try
                        {
                            timeout = int.Parse(arg.Substring(arg.IndexOf("=") + 1));
                        }
                        catch (FormatException)
                        {
                            // -1 fails the 1 to 600 range check below, turning a non-numeric
                            // timeout into a validation message.
                            timeout = -1;
                        }

                        break;
                    case "-retry=":
                        try
                        {
                            retrys = int.Parse(arg.Substring(arg.IndexOf("=") + 1));
                        }
                        catch (FormatException)
                        {
                            // -1 fails the 0 to 60 range check below, so a non-numeric retry count
                            // is reported.
                            retrys = -1;
                        }

                        break;
                }
            }

            // Each check appends its message after a " - " separator when one is already present,
            // so a single run reports all problems together.
            if (port == -1)
            {
                if (error_msg != string.Empty)
                    error_msg += " - ";

                error_msg = "Parameter -port= is mandatory.";
            }
            else if (port < 1 || port > 65535)
            {
                if (error_msg != string.Empty)
                    error_msg += " - ";

                error_msg += "The value for parameter -port=<value> is invalid. It must be an integer between 1 and 65535. It usually is port 6050.";
            }

            if (timeout < 1 || timeout > 600)
            {
                if (error_msg != string.Empty)
                    error_msg += " - ";

                error_msg += "The value for parameter -timeout=<value> is invalid. It must be an integer between 1 and 600 and is represented in seconds. We recommend to choose a value between 1 and 30.";
            }
            // Accepts 0 to 60 extra attempts.
            if (retrys < 0 || retrys > 60)
            {
                if (error_msg != string.Empty)
                    error_msg += " - ";

                error_msg += "The value for parameter -retry=<value> is invalid. It must be an integer greater or equal to 1. We recommend to choose a value between 1 and 10.";
            }

            if (sip_server_ip == string.Empty)
            {
                if (error_msg != string.Empty)
                    error_msg += " - ";

                error_msg += "Parameter -ip is mandatory.";
            }

            if (sip_username == string.Empty)
            {
                if (error_msg != string.Empty)
                    error_msg += " - ";

                error_msg += "Parameter -user is mandatory.";
            }

            if (sip_pw == string.Empty)
            {
                if (error_msg != string.Empty)
                    error_msg += " - ";

                error_msg += "Parameter -pw is mandatory.";
            }

            if (error_msg != string.Empty)
            {
                // Errors are written as <prtg> XML on stdout, the same format the monitor reads
                // for results; the text is escaped, since the messages name "-port=<value>".
                Console.WriteLine("<prtg>" + Environment.NewLine + "<error>1</error>" + Environment.NewLine + "<text>" + System.Security.SecurityElement.Escape(error_msg) + "</text>" + Environment.NewLine + "</prtg>");
                // Exit code 1 stops the run before any network traffic.
                Environment.Exit(1);
            }

            // Port is 1 to 65535 and timeout 1 to 600 seconds at this point; the timeout is passed
            // in seconds.
            SipPinger pinger = new SipPinger(sip_server_ip, port, timeout, retrys, sip_username, sip_pw);
            pinger.run();
        }
        static void showHelp()
        {
            // Description and version come from the executable's own file version resource and
            // appear in both the usage line and the dialog title.
            FileVersionInfo versionInfo = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location);
            // The tab after each option name is replaced by six spaces to align the columns in the
            // message box.
            string Message = ("Usage:" + Environment.NewLine + Environment.NewLine +
                versionInfo.FileDescription +
                " -ip=<IPAddress> -port=<Portnumber> -user=<Username> -pw=<password> [-timeout=<Timeout in Seconds>] [-retry=<Number of retrys>]" + Environment.NewLine +
                Environment.NewLine +
                "-ip=      	IP of the SIP-gateway, that is to be monitored" + Environment.NewLine +
                Environment.NewLine +
                "-port=    	UDP-port the server listens to." + Environment.NewLine +
                Environment.NewLine +
                "-user=    	Username of an user, who is allowed to connect" + Environment.NewLine +
                Environment.NewLine +
                "-pw=      	Password for the user." + Environment.NewLine +
                Environment.NewLine +
                "-timeout= 	[OPTIONAL]Timeout for a single SIP-request (up to two requests are needed) in seconds. Default-value is 30 seconds" + Environment.NewLine +
                Environment.NewLine +
                "-retry=   	[OPTIONAL]If the Device returns an error, there will be a new attempt." + Environment.NewLine +
                Environment.NewLine +
                Environment.NewLine +
                Environment.NewLine +
                "Returns:" + Environment.NewLine +
                "Responsetime in ms.").Replace("	", "      ");

            // For example, version 2.1.5 of the product gives "<description> 2.1.5 - Lordalix".
            string title = string.Format("{0} {1}.{2}.{3} - Lordalix", versionInfo.FileDescription, versionInfo.ProductMajorPart, versionInfo.ProductMinorPart, versionInfo.ProductBuildPart);
            MessageBox.Show(Message, title);
        }
    }
}
