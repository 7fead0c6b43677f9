/*
 * Holds a catalogue of supported metrics in eight groups. It sorts a user's comma-separated metric
 * list into those groups, so one request can be made per non-empty group. _groups, _list and
 * _results are parallel arrays, where index x is the group name, its catalogue and the metrics
 * selected for it. SplitIntoGroups must run before ResultIndices, IndexedResult and
 * CheckMaxPerGroup give useful values.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Text;
using System.Xml;
using Microsoft.VisualBasic;

namespace GAnalyticsXML
{
	public class Metrics
	{
		private string[] _groups = { "Visitor", "Session", "AdWords", "Goal Conversions", "Page Tracking", "Internal Search", "Event Tracking", "Ecommerce" };
		/// <summary>
		/// Selected metrics per group, comma-joined, keeping the user's casing; "" means the group
		/// is unused.
		/// </summary>
		private string[] _results = { "", "", "", "", "", "", "", "" };
		private List<string> _list;

		public Metrics()
		{
			_list = new List<string>();
			Initialize();
		}

		/// <summary>
		/// Indices of the groups that have selections, in group order, for example {0, 4}.
		/// </summary>
		public int[] ResultIndices
		{
			get
			{
				List<int> ret = new List<int>();
				for (int x = 0; x <= _results.Length - 1; x++)
				{
					if (_results[x].Length > 0)
						ret.Add(x);
				}
				return ret.ToArray();
			}
		}

		private void Initialize()
		{

			_list.Add("visitors,newVisits,percentNewVisits");
			_list.Add("visits,timeOnSite,avgTimeOnSite");
			_list.Add("impressions,adClicks,adCost,CPM,CPC,CTR,costPerTransaction,costPerGoalConversion,costPerConversion,RPC,ROI,margin");
			_list.Add("goal(n)Starts,goalStartsAll,goal(n)Completions,goalCompletionsAll,goal(n)Value,goalValueAll,goalValuePerVisit,goal(n)ConversionRate,goalConversionRateAll,goal(n)Abandons,goalAbandonsAll,goal(n)AbandonRate,goalAbandonRateAll");
			_list.Add("entrances,bounces,pageviews,uniquePageviews,timeOnPage,exits,pageLoadSample,pageLoadTime,entranceRate,entranceBounceRate,visitBounceRate,pageviewsPerVisit,avgTimeOnPage,exitRate,avgPageLoadTime");
			_list.Add("searchResultViews,searchUniques,searchVisits,searchDepth,searchRefinements,searchDuration,searchExits,avgSearchResultViews,percentVisitsWithSearch,avgSearchDepth,avgSearchDuration,searchExitRate,searchGoal(n)ConversionRate,searchGoalConversionRateAll,goalValueAllPerSearch");
			_list.Add("totalEvents,uniqueEvents,eventValue,visitsWithEvent,avgEventValue,eventsPerVisitWithEvent");
			_list.Add("transactions,transactionRevenue,transactionShipping,transactionTax,itemQuantity,uniquePurchases,itemRevenue,transactionsPerVisit,revenuePerTransaction,transactionRevenuePerVisit,totalValue,revenuePerItem,itemsPerPurchase");
		}

		public void SplitIntoGroups(string metrics)
		{
			foreach (string metric in metrics.Split(','))
			{
				string observe = metric.ToLower();
				// Counting down replaces multi-digit numbers whole, so "goal12Starts" becomes
				// "goal(n)starts" instead of leaving a stray digit. This lets it match the "(n)"
				// catalogue entries.
				for (int i = 99; i >= 1; i--)
					observe = observe.Replace(i.ToString(), "(n)");

				bool match = false;
				for (int x = 0; x <= _list.Count - 1; x++)
				{
					// The first matching group wins; a metric found in no group throws.
					if (Contains(_list[x], observe))
					{
						Add2Result(x, metric);
						match = true;
						break;
					}
				}
				if (!match)
					throw new Exception(string.Format("Metric {0}{1}{0} is not supported.", '"', metric));
			}
		}

		public string IndexedResult(int index)
		{
			return _results[index];
		}

		public string GroupName(int index)
		{
			return _groups[index];
		}

		public void CheckMaxPerGroup(int max)
		{
			for (int x = 0; x <= _groups.Length - 1; x++)
			{
				// An unused group splits into one empty entry, so it only fails when max is 0 or
				// less.
				if (_results[x].Split(',').Length > max)
					throw new Exception(string.Format("Group {0}{1}{0} exceeds the maximum of {2} metrics.", '"', _groups[x], max));
			}
		}

		public string SupportedMetrics()
		{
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
				writer.WriteValue("SupportedMetrics");
				writer.WriteEndElement(); //text

				// "(n)" placeholders are listed exactly as stored in the catalogue.
				for (int i = 0; i <= _groups.Length - 1; i++)
				{
					writer.WriteStartElement("group");
					writer.WriteAttributeString("name", _groups[i]);
					string[] array = _list[i].Split(',');
					foreach (string metric in array)
					{
						writer.WriteStartElement("item");
						writer.WriteValue(metric);
						writer.WriteEndElement(); //item
					}
					writer.WriteEndElement(); //group
				}
				writer.WriteEndElement(); //root
				writer.WriteEndDocument();
			}

			return sb.ToString();
		}

		private void Add2Result(int index, string metric)
		{
			// A metric already present, compared case-insensitively, is not added twice.
			if (Contains(_results[index], metric))
				return;
			if (_results[index].Length == 0)
				_results[index] = metric;
			else
				_results[index] += "," + metric;
		}

		/// <summary>
		/// Case-insensitive match of value against whole comma-separated entries, not substrings.
		/// </summary>
		private bool Contains(string sepString, string value)
		{
			string[] array = sepString.ToLower().Split(',');
			foreach (string i in array)
			{
				if (i == value.ToLower())
					return true;
			}
			return false;
		}
	}
}
