/*
 * Reports on failover cluster shared volumes through PowerShell and writes its results as XML to
 * standard output. Main registers the command-line settings, parses the arguments and opens either
 * a local runspace or a remote WSMan one. It stores the runspace in the static field that
 * runRequest uses. The Action argument selects getList, which prints each volume with its server,
 * or getData, which prints space figures for one volume chosen by Server and Instance. Failures
 * end in PrintError, which prints an error envelope and exits.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Management.Automation;
using System.Management.Automation.Runspaces;
using System.Security;
using System.Text;

namespace CSVSensor
{
    class Program
    {
        /// <summary>
        /// Opened by Main before either action runs and closed by Main afterward; runRequest needs
        /// it to be open.
        /// </summary>
        private static Runspace runspace;

        public enum Action
        {
            List,
            GetData
        }


        static void Main(string[] args)
        {
            Config.Config.Instance.Items.Add(new Config.ConfigItem("Host", "host", "The host address of the csv server", true));
            Config.Config.Instance.Items.Add(new Config.ConfigItem("Username", "user", "Username incl Domain", true));
            Config.Config.Instance.Items.Add(new Config.ConfigItem("Password", "pass", "Password", true));
            // Stored as an enum member rather than text, which is why Main can cast the indexer
            // result straight to Action.
            Config.Config.Instance.Items.Add(new Config.ConfigItemEnum<Action>("Action", "act", "The command to perform", true));
            Config.Config.Instance.Items.Add(new Config.ConfigItem("Server", "serv", "The Server, that is to be used", false));
            Config.Config.Instance.Items.Add(new Config.ConfigItem("Instance", "inst", "The Instance, that is to be used", false));
         

            string errorText;
            // On failure the collected messages are printed as plain text, not inside the XML
            // envelope, and Main returns without opening a runspace.
            if (!Config.Config.Instance.parseArguments(args, out errorText))
            {
                Console.WriteLine(errorText);
                return ;
            }



            // Local host: use a local runspace
            if ((Config.Config.Instance["Host"] as string).Trim() == "127.0.0.1" ||
                (Config.Config.Instance["Host"] as string).Trim() == "::1" ||
                (Config.Config.Instance["Host"] as string).Trim().ToLower() == "localhost")
            {
                // A local runspace runs in this process under the current account. Username and
                // Password are not used on this path, though parsing still requires them.
                runspace = RunspaceFactory.CreateRunspace();
            }
            else
            {
     
                // set some preferences
                var credentials = new PSCredential(
                    Config.Config.Instance["Username"] as string,
                    createPassword(Config.Config.Instance["Password"] as string));
                // Connects over plain HTTP on 5985, the standard unencrypted WinRM port, to the
                // default Windows PowerShell endpoint. It authenticates with Kerberos using the
                // given credentials.
                WSManConnectionInfo connectionInfo = new WSManConnectionInfo(
                    false, //useSsl
                    Config.Config.Instance["Host"] as string,
                     5985, //port
                     "", //appName
                     "http://schemas.microsoft.com/powershell/Microsoft.PowerShell", //shellUri
                     credentials); //credentials
                connectionInfo.AuthenticationMechanism = AuthenticationMechanism.Kerberos;
                runspace = RunspaceFactory.CreateRunspace(connectionInfo);
            }
            
           
            // The inner finally closes the runspace even when an action throws; the outer catch
            // then turns the exception into the error envelope.
            try
            {
                runspace.Open();
                try
                {
                    switch ((Action)Config.Config.Instance["Action"])
                    {
                        case Action.List:
                            getList();
                            break;
                        case Action.GetData:
                            getData();
                            break;
                    }
                }
                finally
                {
                    runspace.Close();
                }
            }
            catch(Exception ex)
            {
               PrintError(ex.Message);
            }
            
        }

        private static void getList()
        {
            // ft formats a table with a Name column and a FriendlyVolumeName column, and the loop
            // below treats the first of these as the server. Out-String, added in runRequest,
            // turns the table into text that is split into lines.
            var list = runRequest("Import-Module FailoverClusters;Get-ClusterSharedVolume | select -Expand SharedVolumeInfo Name | ft -AutoSize Name, FriendlyVolumeName");

            Console.OutputEncoding = Encoding.UTF8;
            // A single blank line means the command printed nothing, so that case is also treated
            // as no volume found.
            if (list.Count() == 0 || (list.Count() == 1 && string.IsNullOrWhiteSpace(list[0])))
                throw new Exception("No Cluster Shared Volume was found on the target device!");
            Console.WriteLine("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
            Console.WriteLine("<prtg>");

            // The column split point is taken from the header line. Rows are expected to start at
            // index 3, after a blank line, the header and a dash rule, and end at the first blank
            // line (Windows PowerShell puts three blank lines after them, PowerShell 7 two).
            var start = list[1].IndexOf("FriendlyVolumeName");
            for (var i = 3; i < list.Count() && !string.IsNullOrWhiteSpace(list[i]); i++)
            {
                // Each row is cut at the header's column offset. With the header "Name
                // FriendlyVolumeName", start is 6, so the row "Node1 C:\V1" gives server "Node1"
                // and volume "C:\V1".
                var server = list[i].Substring(0, start).Trim();
                var volume = list[i].Substring(start).Trim();

                Console.WriteLine("  <item>");
                Console.WriteLine("    <server>" + server + "</server>");
                Console.WriteLine("    <volume>" + volume + "</volume>");
                Console.WriteLine("  </item>");
            }

            Console.WriteLine("</prtg>");
        }

        private static void getData()
        {
            // Both settings go through quoteArgument, so they reach PowerShell as string literals.
            // fl prints Size and then FreeSpace as "Name : value" lines in that order, and the
            // indexes below rely on that order.
            var volumes = runRequest("Import-Module FailoverClusters;Get-ClusterSharedVolume " + quoteArgument(Config.Config.Instance["Server"]) + " | select -Expand SharedVolumeInfo | Where-Object {$_.FriendlyVolumeName -eq " + quoteArgument(Config.Config.Instance["Instance"]) + "} | select -Expand Partition | fl Size, FreeSpace")
                // Blank lines are dropped: Windows PowerShell puts two before the list, PowerShell 7 one.
                .Where(line => line.Trim().Length > 0).ToArray();

            Console.OutputEncoding = Encoding.UTF8;
            if (volumes.Count() < 2)
                throw new Exception(String.Format("Could not retrieve data for cluster shared volume {0}.", Config.Config.Instance["Instance"]));
            long size;
            long freeSpace;
            // The number is taken from after the first ':' on each line; Int64.TryParse allows the
            // surrounding spaces that the list format leaves.
            if (!Int64.TryParse(volumes[0].Substring(volumes[0].IndexOf(':') + 1), out size))
                throw new Exception((volumes[0].Substring(volumes[0].IndexOf(':') + 1)) + "is not an integer");
            if (!Int64.TryParse(volumes[1].Substring(volumes[1].IndexOf(':') + 1), out freeSpace))
                throw new Exception((volumes[1].Substring(volumes[1].IndexOf(':') + 1)) + "is not an integer");
            Console.WriteLine("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
            Console.WriteLine("<prtg>");
            Console.WriteLine("  <result>");
            Console.WriteLine("    <channelid>0</channelid>");
            Console.WriteLine("    <float>1</float>");
            // Channel 0 is the free share in percent, formatted with en-US so the decimal
            // separator is a point: size 1000 and freeSpace 250 give 25. Channels 1 and 2 are the
            // raw values.
            Console.WriteLine("    <value>{0}</value>", ((100.0 * freeSpace / size).ToString(new System.Globalization.CultureInfo("en-US"))));
            Console.WriteLine("  </result>");
            Console.WriteLine("  <result>");
            Console.WriteLine("    <channelid>1</channelid>");
            Console.WriteLine("    <float>0</float>");
            Console.WriteLine("    <value>{0}</value>", freeSpace);
            Console.WriteLine("  </result>");
            Console.WriteLine("  <result>");
            Console.WriteLine("    <channelid>2</channelid>");
            Console.WriteLine("    <float>0</float>");
            Console.WriteLine("    <value>{0}</value>", size);
            Console.WriteLine("  </result>");
            Console.WriteLine("  <text>OK</text>");
            Console.WriteLine("</prtg>");
        }

        /// <summary>
        /// Wraps a value into a single quoted PowerShell string literal
        /// </summary>
        private static string quoteArgument(object value)
        {
            string text = Convert.ToString(value) ?? String.Empty;
            StringBuilder result = new StringBuilder("'");
            foreach (char c in text)
            {
                // Inside single quotes PowerShell treats the typographic single quotes as quote
                // marks as well, so each of them is doubled like '. For example, O'Brien becomes
                // 'O''Brien'.
                if (c == '\'' || c == '\u2018' || c == '\u2019' || c == '\u201A' || c == '\u201B')
                    result.Append(c);
                result.Append(c);
            }
            result.Append('\'');
            return result.ToString();
        }

        private static string[] runRequest(string script)
        {
            Collection<PSObject> results = new Collection<PSObject>();
            try
            {
                var pipeline = runspace.CreatePipeline(); // init pipeline
                pipeline.Commands.AddScript(script); // add powershell csv goodies
                // Out-String renders the pipeline output as text, so results holds one string
                // containing every line.
                pipeline.Commands.Add("Out-String");
                results = pipeline.Invoke(); // run commands in remote or local runspace
            }
            catch (Exception ex)
            {
                // PrintError exits the process, so the indexing below is reached only after a
                // successful Invoke.
                PrintError(ex.Message);
            }
            

            // CRLF is first folded to CR so that CRLF and LF (PowerShell 7) split the same way.
            return results[0].ToString().Replace("\r\n", "\r").Split('\r', '\n');
        }

        /// <summary>
        /// Copies the plain password one character at a time into the SecureString that
        /// PSCredential takes.
        /// </summary>
        private static SecureString createPassword(string strPassword){
            SecureString result = new SecureString();
            foreach (char c in strPassword)
                result.AppendChar(c);
            return result;
        }


        private static void PrintError(string errorText)
        {
            // Errors use the same XML envelope as results, with <error>1</error> marking the
            // failure; the text is escaped, as a message may hold '&' or '<'.
            Console.OutputEncoding = Encoding.UTF8;
            Console.WriteLine("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
            Console.WriteLine("<prtg>");
            Console.WriteLine("\t<error>1</error>");
            Console.WriteLine("\t<text>{0}</text>", SecurityElement.Escape(errorText));
            Console.Write("</prtg>");
            // Exit code 5 ends the process here, so no caller continues after reporting an error.
            Environment.Exit(5);
        }
    }
}
