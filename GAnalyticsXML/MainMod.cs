/*
 * Command-line tool that reads Google Analytics data and reports it through an XMLReturn object.
 * Main parses the arguments into static fields, then ProcessMetrics either prints the metric
 * catalogue and exits, or sorts the requested metrics into groups and sends the first request.
 * Replies arrive in xmlReceived, which parses them and, for data queries, sends the request for
 * the next group by advancing _currentIndex. Values are written out only after the last group's
 * reply. In ID-listing mode a single request is made, and its result is printed before the process
 * exits.
 */
using CustomSensors;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Text;
using System.Web;
using System.Xml;
using Microsoft.VisualBasic;

namespace GAnalyticsXML
{
	internal static class MainMod
	{
		/// <summary>
		/// Collects values from every group's reply; WriteValues runs only once, after the last
		/// group.
		/// </summary>
		private static XMLReturn XML = new XMLReturn();
		private static Metrics Metrics = new Metrics();
		private static ReadXML _readXML = new ReadXML();
		/// <summary>
		/// When true, console progress messages are skipped.
		/// </summary>
		private static bool _runByService = Globals.RunByService();

		private static string _ProxyServer = "";
		private static string _ProxyUser = "";
		private static string _ProxyPassword = "";
		private static string _username = "";
		private static string _password = "";
		private static string _profileID = "";
		private static int _days = 1;
		private static bool _average = false;
		private static bool _listIDs = false;
		private static bool _listMetrics = false;
		private static string _metrics = "Visits,percentNewVisits,visitors";
		/// <summary>
		/// Position in Metrics.ResultIndices, not a group number; each processed reply advances it
		/// by one.
		/// </summary>
		private static int _currentIndex = 0;

		[STAThread()]
		public static void Main()
		{
			try
			{
				GetCommandLineInput();
				ProcessMetrics();
			}
			catch (Exception ex)
			{
				Globals.HandleError(ex);
			}
		}

		private static void GetCommandLineInput()
		{
			// Toggles must match exactly and are case-sensitive. For valued options only the
			// prefix is lowercased, so values keep their case, and ':' and '=' both work as
			// separators.
			var commands = GAnalyticsXML.My.MyProject.Application.CommandLineArgs;
			if (commands == null)
				ShowHelp();

			foreach (string arg in commands)
			{
				//toggles
				if (arg == "-a")
					_average = true;
				if (arg == "-li")
					_listIDs = true;
				if (arg == "-lm")
					_listMetrics = true;

				// The length check means a prefix with no value, such as "-u=", is ignored.
				// Four-character prefixes like "-ps:" never match here, because their third
				// character is not ':' or '='.
				if (arg.Length > 3)
				{
					string comm = arg.ToLower().Substring(0, 3);
					if (comm == "-u:" | comm == "-u=")
						_username = arg.Substring(3);
					else if (comm == "-p:" | comm == "-p=")
						_password = arg.Substring(3);
					else if (comm == "-m:" | comm == "-m=")
						_metrics = arg.Substring(3);
					else if (comm == "-d:" | comm == "-d=")
						int.TryParse(arg.Substring(3), out _days);
				}

				if (arg.Length > 4)
				{
					string comm = arg.ToLower().Substring(0, 4);
					if (comm == "-ps:" | comm == "-ps=")
						_ProxyServer = arg.Substring(4);
					else if (comm == "-pu:" | comm == "-pu=")
						_ProxyUser = arg.Substring(4);
					else if (comm == "-pp:" | comm == "-pp=")
						_ProxyPassword = arg.Substring(4);
					else if (comm == "-id:" | comm == "-id=")
						_profileID = arg.Substring(4);
				}
			}

			// Username, password and profile ID are required, except that -li waives the profile
			// ID and -lm waives all three.
			if ((_username == "" | _password == "" | (_profileID == "" & !_listIDs)) & !_listMetrics)
				ShowHelp();
			if (_days < 1)
				_days = 1;
			if (_metrics == "")
				Globals.HandleError("You need to supply al least one metrics.", false);

			_password = Globals.FormatString(_password);
		}

		private static void ProcessMetrics()
		{
			if (_listMetrics)
			{
				Console.WriteLine(Metrics.SupportedMetrics());
				Environment.Exit(0);
			}

			// Subscribed before the first request, so every reply, including later groups'
			// replies, reaches xmlReceived.
			_readXML.WebResult += new ReadXML.WebResultEventHandler(xmlReceived);

			Metrics.SplitIntoGroups(_metrics);
			// Throws if any group holds more than 10 metrics, before any request is sent.
			Metrics.CheckMaxPerGroup(10);

			GetXMLDoc();
		}

		private static void GetXMLDoc()
		{
			string url;
			if (_listIDs)
			{
				url = My.MySettings.Default.ApiAddress + "management/accounts/~all/webproperties/~all/profiles";
				if (!_runByService)
					Console.WriteLine("Sending request");
			}
			else
			{
				url = My.MySettings.Default.ApiAddress + "data/ga";
				url += "?ids=" + HttpUtility.UrlEncode(string.Format("ga:{0}", _profileID));
				// The range runs from _days ago up to yesterday; for example, -d=7 gives seven
				// full days and the default 1 gives yesterday only.
				url += "&start-date=" + HttpUtility.UrlEncode(string.Format("{0:yyyy-MM-dd}", DateTime.Now.AddDays(_days * -1)));
				url += "&end-date=" + HttpUtility.UrlEncode(string.Format("{0:yyyy-MM-dd}", DateTime.Now.AddDays(-1)));

				string[] array = Metrics.IndexedResult(Metrics.ResultIndices[_currentIndex]).Trim().Split(',');
				// "visits,timeOnSite" becomes "ga:visits,ga:timeOnSite".
				string metrics = "ga:" + string.Join(",ga:", array);
				url += "&metrics=" + HttpUtility.UrlEncode(metrics);

				if (!_runByService)
					Console.WriteLine(string.Format("Sending request {0} of {1} ({2}).", _currentIndex + 1, Metrics.ResultIndices.Length, Metrics.GroupName(Metrics.ResultIndices[_currentIndex])));
			}

			_readXML.SendRequest(url, _username, _password, _ProxyServer, _ProxyUser, _ProxyPassword);
		}

		/// <summary>
		/// Called once per request. Reading and parsing errors are passed to Globals.HandleError,
		/// so a failure in one group stops the chain of follow-up requests.
		/// </summary>
		private static void xmlReceived(XmlDocument doc, Exception ex)
		{
			if (ex != null)
			{
				Globals.HandleError(ex);
				return;
			}
			if (!_runByService)
				Console.WriteLine("Reply received");

			try
			{
				if (_listIDs)
					ReadXmlDocList(doc);
				else
					ReadXmlDocResult(doc);
			}
			catch (Exception ex1)
			{
				Globals.HandleError(ex1);
			}

		}

		private static void ReadXmlDocList(XmlDocument doc)
		{
			if (!_runByService)
				Console.WriteLine("Parsing result");

			// Indentation is used only while a debugger is attached.
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = Debugger.IsAttached;
			settings.NewLineOnAttributes = false;
			settings.OmitXmlDeclaration = true;
			StringBuilder sb = new StringBuilder();
			using (XmlWriter writer = XmlWriter.Create(sb, settings))
			{
				writer.WriteStartDocument();
				writer.WriteStartElement("GAnalyticsXML");

				writer.WriteStartElement("text");
				writer.WriteValue(string.Format("ProfileID's for {0}", _username));
				writer.WriteEndElement(); //text

				XmlNodeList items = doc.SelectNodes("//items");
				foreach (XmlNode node in items)
				{
					writer.WriteStartElement("item");
					writer.WriteStartElement("name");
					writer.WriteValue(ChildNodeValue(node, "name"));
					writer.WriteEndElement();

					writer.WriteStartElement("id");
					writer.WriteValue(ChildNodeValue(node, "id"));
					writer.WriteEndElement();

					writer.WriteEndElement(); //item

					// Also fills XML, but this path prints the StringBuilder output and exits, so
					// WriteValues is never reached here.
					XML.AddValue(ChildNodeValue(node, "name"), ChildNodeValue(node, "id"), true, XMLReturn.eUnit.Count, XMLReturn.eVolumeSize.notset, XMLReturn.eSpeedSize.notset, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Absolute, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No, XMLReturn.eDecimalMode.NotSet);
				}

				writer.WriteEndElement(); //root
				writer.WriteEndDocument();
			}

			Console.WriteLine(sb.ToString());
			Environment.Exit(0);
		}

		/// <summary>
		/// Returns the inner text of the first direct child with exactly this name, or "" if there
		/// is none.
		/// </summary>
		private static string ChildNodeValue(XmlNode node, string name)
		{
			foreach (XmlNode n in node.ChildNodes)
			{
				if (n.Name == name)
					return n.InnerText;
			}
			return "";
		}

		private static void ReadXmlDocResult(XmlDocument doc)
		{
			if (!_runByService)
				Console.WriteLine("Parsing result");

			string[] array = Metrics.IndexedResult(Metrics.ResultIndices[_currentIndex]).Trim().Split(',');
			foreach (string metric in array)
			{
				// The whole XPath is lowercased before lookup; metrics with no node in the reply
				// are skipped.
				XmlNode node = doc.SelectSingleNode(string.Format("//totalsForAllResults/{0}", metric).ToLower());
				if (node == null)
					continue;
				decimal value;

				// Only digits and a decimal point are accepted, so signed or exponent values are
				// skipped.
				if (decimal.TryParse(node.InnerText, NumberStyles.AllowDecimalPoint, new CultureInfo("en-US"), out value))
				{
					// Spreads the total across the days, for example 10 over 3 days gives 3.33.
					if (_average)
						value = Math.Round(value / _days, 2);

					// Units are picked in order: any name containing "rate" is a percentage, the
					// fixed load-time names are response times, and other names containing "time"
					// are seconds. So "pageLoadTime" is a response time, while "avgPageLoadTime"
					// falls through to seconds.
					if (metric.ToLower().Contains("rate") == true)
						XML.AddValue(metric, value.ToString(), false, XMLReturn.eUnit.Percent, XMLReturn.eVolumeSize.notset, XMLReturn.eSpeedSize.notset, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Absolute, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No, XMLReturn.eDecimalMode.Auto);
					else if (Array.IndexOf(new string[] { "pageloadtime", "domainlookuptime", "pagedownloadtime", "redirectiontime", "serverconnectiontime", "serverresponsetime" }, metric.ToLower()) > -1)
						XML.AddValue(metric, value.ToString(), false, XMLReturn.eUnit.TimeResponse, XMLReturn.eVolumeSize.notset, XMLReturn.eSpeedSize.notset, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Absolute, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No, XMLReturn.eDecimalMode.Auto);
					else if (metric.ToLower().Contains("time") == true)
						XML.AddValue(metric, value.ToString(), false, XMLReturn.eUnit.TimeSeconds, XMLReturn.eVolumeSize.notset, XMLReturn.eSpeedSize.notset, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Absolute, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No, XMLReturn.eDecimalMode.Auto);
					else
						XML.AddValue(metric, value.ToString(), false, XMLReturn.eUnit.Count, XMLReturn.eVolumeSize.notset, XMLReturn.eSpeedSize.notset, XMLReturn.eSpeedTime.notset, XMLReturn.eMode.Absolute, XMLReturn.eShowChart.Yes, XMLReturn.eShowTable.Yes, XMLReturn.eWarning.No, XMLReturn.eDecimalMode.Auto);
				}
			}

			// If groups remain, the next request is chained from inside this callback; only after
			// the last group are the collected values written.
			if (_currentIndex < Metrics.ResultIndices.Length - 1)
			{
				_currentIndex += 1;
				GetXMLDoc();
			}
			else
			{
				XML.SetText("Ok");
				XML.WriteValues();
			}
		}

		private static void ShowHelp()
		{
			List<string> sl = new List<string>();

			sl.Add("-u=   Google analytics username.");
			sl.Add("-p=   Google analytics password or passhash *.");
			sl.Add("-id=  Google analytics profileID.");
			sl.Add("-d=   Optional, the number of days to retrieve data for.");
			sl.Add(".     default = 1, retrieving only yersterday's data.");
			sl.Add("-m=   Optional, a comma seperated list of metrics to retrieve. (case insensitive)");
			sl.Add(".     default = Visits,percentNewVisits,Visitors");
			sl.Add("-a    Optional, switch to return the average data over the number of days.");
			sl.Add(".     to be used in combination with the -d= parameter.");
			sl.Add("-ps=  Optional, proxyserver to use connecting to the internet.");
			sl.Add("-pu=  Optional, domain\\user to connect to your proxyserver.");
			sl.Add("-pp=  Optional, password or passhash * to connect to your proxyserver.");

			Globals.ShowHelp("-u=username -p=password -id=profileID", sl, "Various Google analytics data.");
		}
	}
}
