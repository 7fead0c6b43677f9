// Stand-in for the analytics service (an outside server that can't be had here): a small HTTP server
// on a loopback port for the sign-in with user name and password, the profile list and the data
// query, which totals the asked metrics over the asked dates from a data file of daily figures
// (CSV: profile,name,date, then one column a metric), and the four ratio metrics worked out from
// those totals. Unknown metrics and profiles are answered in the API's error form. Each request is
// printed as it comes.
// Usage: GoogleAnalytics.exe port datafile user password
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web;

class Program
{
    static string user, password;
    static readonly HashSet<string> tokens = new HashSet<string>();
    static string[] header;
    static List<string[]> rows;

    // Metrics that the service works out from the totals over the asked dates: the first column's
    // total times the factor, divided by the second column's total (0 when that is 0).
    static readonly Dictionary<string, Tuple<string, string, double>> ratios = new Dictionary<string, Tuple<string, string, double>>(StringComparer.OrdinalIgnoreCase)
    {
        { "percentNewVisits", Tuple.Create("newVisits", "visits", 100.0) },
        { "avgTimeOnSite", Tuple.Create("timeOnSite", "visits", 1.0) },
        { "visitBounceRate", Tuple.Create("bounces", "visits", 100.0) },
        { "pageviewsPerVisit", Tuple.Create("pageviews", "visits", 1.0) },
    };

    static void Main(string[] args)
    {
        user = args[2];
        password = args[3];
        var lines = File.ReadAllLines(args[1]).Where(l => l.Trim() != "").ToList();
        header = lines[0].Split(',');
        rows = lines.Skip(1).Select(l => l.Split(',')).ToList();

        var listener = new HttpListener();
        listener.Prefixes.Add(string.Format("http://127.0.0.1:{0}/", args[0]));
        listener.Start();
        Console.WriteLine("Listening on http://127.0.0.1:{0}/", args[0]);
        while (true)
        {
            var context = listener.GetContext();
            Console.WriteLine("{0} {1}", context.Request.HttpMethod, context.Request.Url.PathAndQuery);
            int status = 200;
            string body;
            try { body = Answer(context.Request, ref status); }
            catch (Exception ex) { status = 500; body = Error(500, ex.Message); }
            byte[] bytes = Encoding.UTF8.GetBytes(body);
            context.Response.StatusCode = status;
            context.Response.ContentType = body.StartsWith("{") ? "application/json; charset=UTF-8" : "text/plain";
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }
    }

    static string Answer(HttpListenerRequest request, ref int status)
    {
        string path = request.Url.AbsolutePath;
        if (path == "/accounts/ClientLogin")
        {
            var form = HttpUtility.ParseQueryString(new StreamReader(request.InputStream).ReadToEnd());
            if (form["Email"] != user || form["Passwd"] != password)
            {
                status = 403;
                return "Error=BadAuthentication\n";
            }
            string token = Guid.NewGuid().ToString("N");
            tokens.Add(token);
            return string.Format("SID={0}\nLSID={0}\nAuth={0}\n", token);
        }
        string authorization = request.Headers["Authorization"] ?? "";
        if (!authorization.StartsWith("GoogleLogin auth=") || !tokens.Contains(authorization.Substring(17)))
        {
            status = 401;
            return Error(401, "Invalid Credentials");
        }
        if (path == "/analytics/v3/management/accounts/~all/webproperties/~all/profiles")
        {
            var items = rows.Select(r => new { Id = r[0], Name = r[1] }).Distinct().Select(p => string.Format("{{\"kind\":\"analytics#profile\",\"id\":\"{0}\",\"name\":\"{1}\"}}", p.Id, Escape(p.Name)));
            return "{\"kind\":\"analytics#profiles\",\"items\":[" + string.Join(",", items) + "]}";
        }
        if (path == "/analytics/v3/data/ga")
            return Totals(request.QueryString, ref status);
        status = 404;
        return Error(404, "Not Found");
    }

    /// <summary>
    /// The sum of each asked metric over the profile's days from start-date to end-date, or for a
    /// ratio metric the ratio of two such sums.
    /// </summary>
    static string Totals(System.Collections.Specialized.NameValueCollection query, ref int status)
    {
        string profile = (query["ids"] ?? "").Replace("ga:", "");
        if (!rows.Any(r => r[0] == profile))
        {
            status = 403;
            return Error(403, "User does not have permission to access profile ga:" + profile + ".");
        }
        DateTime start = DateTime.ParseExact(query["start-date"], "yyyy-MM-dd", CultureInfo.InvariantCulture);
        DateTime end = DateTime.ParseExact(query["end-date"], "yyyy-MM-dd", CultureInfo.InvariantCulture);
        var days = rows.Where(r => r[0] == profile).Where(r => { var date = DateTime.ParseExact(r[2], "yyyy-MM-dd", CultureInfo.InvariantCulture); return date >= start && date <= end; }).ToList();
        Func<string, long?> sum = name =>
        {
            int column = Array.FindIndex(header, h => string.Equals(h, name, StringComparison.OrdinalIgnoreCase));
            return column < 3 ? (long?)null : days.Sum(r => long.Parse(r[column], CultureInfo.InvariantCulture));
        };
        var totals = new List<string>();
        foreach (string metric in (query["metrics"] ?? "").Split(','))
        {
            string name = metric.StartsWith("ga:") ? metric.Substring(3) : "";
            Tuple<string, string, double> ratio;
            double? total;
            if (ratios.TryGetValue(name, out ratio))
            {
                long? part = sum(ratio.Item1), whole = sum(ratio.Item2);
                total = part == null || whole == null ? null : whole == 0 ? 0 : (double?)part * ratio.Item3 / whole;
            }
            else
                total = sum(name);
            if (total == null)
            {
                status = 400;
                return Error(400, "Unknown metric(s): " + metric);
            }
            totals.Add(string.Format(CultureInfo.InvariantCulture, "\"{0}\":\"{1}\"", metric, total));
        }
        return "{\"kind\":\"analytics#gaData\",\"totalResults\":" + days.Count + ",\"totalsForAllResults\":{" + string.Join(",", totals) + "}}";
    }

    static string Error(int code, string message)
    {
        return string.Format("{{\"error\":{{\"errors\":[{{\"domain\":\"global\",\"message\":\"{1}\"}}],\"code\":{0},\"message\":\"{1}\"}}}}", code, Escape(message));
    }

    static string Escape(string text)
    {
        return text.Replace("\\", "\\\\").Replace("\"", "\\\"");
    }
}
