/*
 * Runs one or more SQL statements against an MSSQL, Oracle, MySQL, PostgreSQL or OLE DB server and
 * writes the outcome to the console as an XML document rooted at prtg. Run reads the string
 * parameters, builds the channel list and calls RunQuery. RunQuery may impersonate a Windows
 * account, builds the connection string, runs each statement, and fills Data and the timing and
 * row counters. Run turns those counters into three fixed channels. For PullData it also picks
 * each channel's value from Data by the SelectValue mode and converts it through parseValue and
 * parseNumber. Data and _rowsAffected only grow, so an instance holds the state of one run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Data.OleDb;
using Oracle.ManagedDataAccess.Client;
using MySql.Data.MySqlClient;
using System.IO;
using System.Security.Principal;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Globalization;
using Oracle.ManagedDataAccess.Types;
using Npgsql;

namespace SQLSensorAdv
{
    class SQLConnector
    {
        /// <summary>
        /// Fallback ports used by RunQuery when the port parameter is absent or not a valid ushort;
        /// OleDB has no entry and falls back to 0.
        /// </summary>
        private static Dictionary<ServerType, ushort> defaultPort;
        /// <summary>
        /// Optional log writer; stays null until Debugfile is set, and DebugLog then does nothing.
        /// </summary>
        private StreamWriter _debuglog;
        /// <summary>
        /// Epoch for DateTime values: parseValue subtracts it and reports the result as total
        /// seconds.
        /// </summary>
        private DateTime _referenceTime = new DateTime(1900, 1, 1, 0, 0, 0, 0);
        /// <summary>
        /// Fixed culture for parsing strings and formatting doubles, so results do not depend on
        /// the machine's regional settings.
        /// </summary>
        private CultureInfo _culture = new CultureInfo("en-US");
        /// <summary>
        /// Sum over all statements of rows returned (PullData) or rows changed (ChangeDB), reported
        /// as the "Affected Rows" channel.
        /// </summary>
        private long _rowsAffected = 0;
        /// <summary>
        /// Time from just before the connection opens until it is closed, set in RunQuery's finally
        /// block.
        /// </summary>
        private TimeSpan _executionTime = new TimeSpan(0);
        /// <summary>
        /// Time spent running the statements only, measured after the connection is open and any
        /// transaction has started.
        /// </summary>
        private TimeSpan _queryExecutionTime = new TimeSpan(0);

        /// <summary>
        /// Win32 logon used for the dbauth "0" mode; the returned token is passed to
        /// WindowsIdentity.Impersonate.
        /// </summary>
        [DllImport("advapi32.dll", SetLastError = true, CharSet = CharSet.Unicode)]
        private static extern bool LogonUser(String lpszUsername, String lpszDomain, String lpszPassword,
            int dwLogonType, int dwLogonProvider, out IntPtr phToken);

        public SQLConnector()
        {
            // Starts empty; RunQuery appends one table per statement that returns at least one
            // column and one row.
            this.Data = new List<DataTable>();
        }
 

        /// <summary>
        /// Path of the debug log file; setting it closes any earlier log and starts a new file.
        /// </summary>
        public string Debugfile
        {
            // Reads the path back from the FileStream under the writer; null when no log is open.
            get => _debuglog == null ? null : ((FileStream)_debuglog.BaseStream).Name;
            set 
            {
                try
                {
                    if (this._debuglog != null)
                    {
                        this._debuglog.Close();
                    }
                    // false overwrites an existing file, and AutoFlush writes each line at once,
                    // so the log is complete even if the process stops on an exception.
                    this._debuglog = new StreamWriter(value, false);
                    this._debuglog.AutoFlush = true;
                }
                catch (Exception) { }
            }
        }

        /// <summary>
        /// Checks only that the key is present; an empty value passes.
        /// </summary>
        private void checkParam(IDictionary<string, string> parameters, string param)
        {
            if (!parameters.ContainsKey(param))
            {
                throw new Exception(string.Format("Parameter -{0} is missing", param));
            }
        }

        /// <summary>
        /// Prefixes each line with a dd.MM.yy HH:mm:ss timestamp and swallows write errors, so
        /// logging can never fail a run.
        /// </summary>
        private void DebugLog(string text)
        {
            try
            {
                if (this._debuglog != null)
                {
                    this._debuglog.WriteLine("{0:dd.MM.yy HH:mm:ss}: {1}", DateTime.Now, text);
                }
            }
            catch (System.Exception) { }
        }

        /// <summary>
        /// Value placed into msgtemplate for the text element: the cell picked by msgselector, or a
        /// status string.
        /// </summary>
        public object Msg { get; private set; }
        /// <summary>
        /// Tables returned by PullData statements, in the order the statements ran.
        /// </summary>
        public List<DataTable> Data { get; private set; }

        static SQLConnector()
        {
            defaultPort = new Dictionary<ServerType, ushort>();
            defaultPort.Add(ServerType.Oracle, 1521);
            defaultPort.Add(ServerType.MSSQL, 1433);
            defaultPort.Add(ServerType.PostgreSQL, 5432);
            defaultPort.Add(ServerType.MySQL, 3306);
        }

        /// <summary>
        /// Entry point: validates the parameters, runs the query, and writes the complete XML
        /// result to standard output. Errors are thrown as exceptions, not written to the output.
        /// </summary>
        public void Run(IDictionary<string, string> pars)
        {
            checkParam(pars, "handledbnull");
            // The value "0" turns on the DBNull handling passed to parseValue, so a DBNull cell is
            // reported as 0 instead of throwing.
            bool handleDBNull = pars["handledbnull"].Equals("0");

            string msgselector = pars.ContainsKey("msgselector") ? pars["msgselector"] : "";
            string msgtemplate = pars.ContainsKey("msgtemplate") ? pars["msgtemplate"] : "{0}";

            checkParam(pars, "channelnames");
            checkParam(pars, "selectors");
            checkParam(pars, "units");
            checkParam(pars, "customunits");
            checkParam(pars, "isdif");

            // The five lists are parallel and '|'-separated. Each must have at least as many
            // entries as channelnames, because entry i of every list builds channel i.
            string[] cNames = pars["channelnames"].Split('|');
            string[] cSelectors = pars["selectors"].Split('|');
            string[] cUnits = pars["units"].Split('|');
            string[] cCustomUnits = pars["customunits"].Split('|');
            string[] cIsDifs = pars["isdif"].Split('|');

            List<Channel> channels = new List<Channel>();
            for (int i = 0; i < cNames.Length; i++)
            {
                channels.Add(new Channel()
                {
                    Name = cNames[i], Selector = cSelectors[i], Unit = cUnits[i],
                    CustomUnit = cCustomUnits[i], IsDif = cIsDifs[i].Equals("1")
                });
            }

            checkParam(pars, "dbauth");
            // "0" selects Windows logon: RunQuery impersonates dbuser and the connection uses
            // integrated security.
            bool kerberos = pars["dbauth"].Equals("0");

            checkParam(pars, "selectvalue");
            SelectValue selectvalue;
            // Enum.Parse here is case-sensitive and also accepts numeric strings; an undefined
            // number reaches the default case of the switch below.
            try { selectvalue = (SelectValue)Enum.Parse(typeof(SelectValue), pars["selectvalue"]); }
            catch (ArgumentException)
            {
                throw new Exception(string.Format("\"{0}\" is not a valid SelectValue", pars["selectvalue"]));
            }

            checkParam(pars, "querytype");
            QueryType qt;
            try { qt = (QueryType)Enum.Parse(typeof(QueryType), pars["querytype"]); }
            catch (ArgumentException)
            {
                throw new Exception(string.Format("\"{0}\" is not a valid QueryType", pars["querytype"]));
            }

            // Fills Data and the counters; it must run before the result is built, since the first
            // three channels read its timings.
            RunQuery(pars, kerberos, qt);

            string result = "<prtg>\r\n";
            // Ids 0 to 1 give these built-in channels the id-only form in
            // Channel.getXmlDescription; both times are written as floats in milliseconds.
            result += parseNumber(this._executionTime.TotalMilliseconds, new Channel() { Name = "Execution Time", Id = 0 });
            result += parseNumber(this._queryExecutionTime.TotalMilliseconds, new Channel() { Name = "Query Execution Time", Id = 1 });
            // long resolves to the Int64 overload, so the row count is written without the Float
            // tag.
            result += parseNumber(this._rowsAffected, new Channel() { Name = "Affected Rows", Id = 2 });

            if (qt == QueryType.PullData)
            {
                // Every table in Data has at least one row, so the Rows[0] lookups below hold once
                // any table exists.
                if (Data.Count == 0)
                {
                    throw new Exception("No valid datatable was returned");
                }
                try
                {
                    // Index -1 is the message lookup and runs first; indexes 0 and up are the
                    // channels. The same selection code serves both.
                    for (int i = -1; i < channels.Count(); i++)
                    {
                        string selector;
                        if (i == -1)
                        {
                            if (string.IsNullOrEmpty(msgselector))
                            {
                                this.Msg = "OK";
                                // Without a msgselector there is no message cell to look up.
                                continue;
                            }
                            else selector = msgselector;
                        }
                        else selector = channels[i].Selector;
                        object value;
                        switch (selectvalue)
                        {
                            case SelectValue.ColumnID:
                                // Reads only the first row of the first table, with the selector
                                // as a zero-based column index; "2" reads the third column.
                                try { value = this.Data[0].Rows[0][int.Parse(selector)]; }
                                catch (FormatException) { throw new Exception(string.Format("Column number \"{0}\" is not a valid Integer", selector)); }
                                catch (IndexOutOfRangeException) { throw new Exception(string.Format("Column \"{0}\" could not be found in the (first) returned datatable", selector)); }
                                break;
                            case SelectValue.ColumnName:
                                value = null;
                                // The first table that has a column with this name wins, so an
                                // earlier statement takes priority over later ones.
                                foreach (DataTable dt in this.Data)
                                {
                                    if (dt.Columns.Contains(selector))
                                    {
                                        value = dt.Rows[0][dt.Columns.IndexOf(selector)];
                                        break;
                                    }
                                }
                                // A DBNull cell is not null, so it passes this check and is
                                // handled in parseValue.
                                if (value == null) throw new Exception(string.Format("Column \"{0}\" could not be found in the returned {1} datatables", selector, this.Data.Count));
                                break;
                            case SelectValue.RowNumber:
                                if (this.Data[0].Columns.Count == 0) throw new Exception(string.Format("The returned datatable does not contain any columns", selector));
                                // The selector is a zero-based row index into the first column of
                                // the first table. The cell is turned into a string, so parseValue
                                // parses it through its string path.
                                try { value = this.Data[0].Rows[int.Parse(selector)][0].ToString(); }
                                catch (FormatException) { throw new Exception(string.Format("RowNumber \"{0}\" is not a valid Integer", selector)); }
                                catch (IndexOutOfRangeException) { throw new Exception(string.Format("Row \"{0}\" could not be found in the returned datatable", selector)); }
                                break;
                            case SelectValue.KeyValue:
                                // Each table is read as key/value pairs: column 0 holds the key,
                                // compared as exact text with the selector, and column 1 holds the
                                // value, taken as a string.
                                if (this.Data.Count == 1 && this.Data[0].Columns.Count < 2) throw new Exception(string.Format("The returned datatable has only got {0} columns. For key/value mode it needs at least 2.", this.Data[0].Columns.Count));

                                bool rowFound = false;
                                value = null;
                                foreach (DataTable dt in this.Data)
                                {
                                    for (int j = 0; j < dt.Rows.Count; j++)
                                    {
                                        if (dt.Rows[j][0].ToString().Equals(selector))
                                        {
                                            rowFound = true;
                                            value = dt.Rows[j][1].ToString();
                                            break;
                                        }
                                    }
                                    // The first table with the key wins, as in ColumnName mode.
                                    if (rowFound) break;
                                }
                                if (!rowFound) throw new Exception(string.Format("Key \"{0}\" could not be found in the returned datatable", selector));
                                break;
                            default:
                                throw new Exception(string.Format("Unknown SelectValue {0}", selectvalue));
                        }

                        // The message keeps the raw cell value; only channels are converted to
                        // XML.
                        if (i == -1) this.Msg = value;
                        else result += parseValue(value, channels[i], handleDBNull);
                    }
                    // Runs after every channel, so without msgselector the text becomes "Ok".
                    if (string.IsNullOrEmpty(msgselector)) this.Msg = "Ok";
                }
                catch (Exception ex)
                {
                    // Logs the failure before rethrowing, so the log file holds the reason for a
                    // failed run.
                    this.DebugLog(ex.Message);
                    throw;
                }
                // Closes the log file once the channel values are read.
                if (this._debuglog != null)
                {
                    this._debuglog.Close();
                }
            }
            // msgtemplate is a composite format string with {0} for the message; unbalanced braces
            // make string.Format throw. The text is escaped, as a cell may hold '&' or '<'.
            result += string.Format("\t<text>{0}</text>\r\n", System.Security.SecurityElement.Escape(string.Format(msgtemplate, this.Msg)));
            // The closing tag is added here, so the output is only complete when no exception was
            // thrown.
            Console.Write(result + "</prtg>");
        }

        /// <summary>
        /// Converts a cell value to a result entry by its runtime type. Strings, arrays, dates,
        /// spans and booleans are rewritten to another type and passed back through this method
        /// until a numeric overload of parseNumber is reached.
        /// </summary>
        private string parseValue(object value, Channel ch, bool allowDBNull = false)
        {
            // Dispatch is on the full type name string, so only exact framework types match; any
            // other type ends in the ArgumentException at the end.
            string type = value.GetType().FullName;
            switch (type)
            {
                case "System.DBNull":
                    if (allowDBNull)
                    {
                        this.DebugLog(string.Format("{0}: [DBNull] -> [0]", ch.Name));
                        // The literal 0 resolves to the Int64 overload, so the result is written
                        // as the integer 0.
                        return parseNumber(0, ch);
                    }
                    else throw new Exception(string.Format("{0} is [DBNull].", ch.Name));
                case "System.Int16":
                    this.DebugLog(string.Format("{0}: {1} [Int16]", ch.Name, value));
                    // Int16, Int32, Int64 and Byte all widen to the Int64 overload and are written
                    // as integers.
                    return parseNumber((short)value, ch);
                case "System.Int32":
                    this.DebugLog(string.Format("{0}: {1} [Int32]", ch.Name, value));
                    return parseNumber((int)value, ch);
                case "System.Int64":
                    this.DebugLog(string.Format("{0}: {1} [Int64]", ch.Name, value));
                    return parseNumber((Int64)value, ch);
                case "System.Byte":
                    this.DebugLog(string.Format("{0}: {1} [Byte]", ch.Name, value));
                    return parseNumber((byte)value, ch);
                case "System.Float":
                    this.DebugLog(string.Format("{0}: {1} [Float]", ch.Name, value));
                    return parseNumber((float)value, ch);
                case "System.Single":
                    this.DebugLog(string.Format("{0}: {1} [Single]", ch.Name, value));
                    // Single widens to the double overload and is written with the Float tag.
                    return parseNumber((Single)value, ch);
                case "System.Double":
                    this.DebugLog(string.Format("{0}: {1} [Double]", ch.Name, value));
                    return parseNumber((double)value, ch);
                case "System.DateTime":
                    this.DebugLog(string.Format("{0}: [DateTime] -> [TimeSpan]", ch.Name));
                    // Example: a value one day after the reference time becomes a TimeSpan of one
                    // day, then 86400 seconds.
                    return parseValue(((DateTime)value) - this._referenceTime, ch);
                case "System.TimeSpan":
                    this.DebugLog(string.Format("{0}: Calculate total seconds since 01.01.1900 00:00:00.000 as double", ch.Name));
                    // TotalSeconds is a double, so spans and dates always come out as float
                    // channels.
                    return parseValue(((TimeSpan)value).TotalSeconds, ch);
                case "System.Boolean":
                    this.DebugLog(string.Format("{0}: [Boolean] -> [Integer]", ch.Name));
                    // true becomes 1 and false becomes 0, then it is reported as an Int32.
                    return parseValue((bool)value ? 1 : 0, ch);
                case "System.Decimal":
                    this.DebugLog(string.Format("{0}: {1} [Decimal]", ch.Name, value));
                    return parseNumber((decimal)value, ch);
                case "System.String":
                    this.DebugLog(string.Format("{0}: String found. Trying to parse as Int64, Double, TimeSpan or DateTime. ", ch.Name));
                    // Try parsing as integer
                    Int64 cInt;
                    // The order matters: integers are tried first so whole numbers keep the
                    // integer form, then doubles, spans and dates. "42" gives an integer channel,
                    // not 42.0.
                    if (Int64.TryParse(value as string, out cInt))
                    {
                        this.DebugLog(string.Format("{0}: [String] -> [Int]", ch.Name));
                        return parseValue(cInt, ch);
                    }
                    // then Double
                    double cDouble;
                    // NumberStyles.Any with en-US accepts thousands separators and '.' decimals:
                    // "1,234.5" fails the Int64 parse and becomes 1234.5 here.
                    if (double.TryParse(value as string, NumberStyles.Any, this._culture, out cDouble))
                    {
                        this.DebugLog(string.Format("{0}: [String] -> [Double]", ch.Name));
                        return parseValue(cDouble, ch);
                    }
                    // then TimeSpan
                    TimeSpan cTime;
                    // Reached only when the double parse fails: "01:30:00" becomes a span of 90
                    // minutes and is written as 5400 seconds.
                    if (TimeSpan.TryParse(value as string, this._culture, out cTime))
                    {
                        this.DebugLog(string.Format("{0}: [String] -> [TimeSpan]", ch.Name));
                        return parseValue(cTime, ch);
                    }
                    // then DateTime
                    DateTime cDateTime;
                    // Dates are parsed with en-US rules and then turned into seconds since the
                    // reference time.
                    if (DateTime.TryParse(value as string, this._culture, DateTimeStyles.None, out cDateTime))
                    {
                        this.DebugLog(string.Format("{0}: [String] -> [DateTime]", ch.Name));
                        return parseValue(cDateTime, ch);
                    }
                    throw new ArgumentException(string.Format("{0}: \"{1}\" [{2}] value can not be parsed. Please keep in mind that any date or time formats need to use the \"EN-US\" format.", ch.Name, value, type));
                case "System.Byte[]":
                    this.DebugLog(string.Format("{0}: [Byte[]] -> [String]", ch.Name));
                    // Bytes are decoded as ASCII text and then parsed like any other string.
                    return parseValue(Encoding.ASCII.GetString((byte[])value), ch);
                case "System.Char[]":
                    this.DebugLog(string.Format("{0}: [Char[]] -> [String]", ch.Name));
                    return parseValue(new string((char[])value), ch);
            }
            // Reached for any type not listed above.
            throw new ArgumentException(string.Format("{0}: {1} [{2}] datatype can not be parsed", ch.Name, value, type));
        }

        /// <summary>
        /// Integer result entry: channel fields followed by the value, with no Float tag.
        /// </summary>
        private string parseNumber(Int64 value, Channel ch)
        {
            this.DebugLog(string.Format("{0}: return {1} [Int64]", ch.Name, value));
            return string.Format("\t<result>\r\n{0}\t\t<value>{1}</value>\r\n\t</result>\r\n", ch.getXmlDescription(), value);
        }

        private string parseNumber(double value, Channel ch)
        {
            this.DebugLog(string.Format("{0}: return {1} [Double]", ch.Name, value));
            // Adds the Float tag and formats with en-US, so 3.5 is written as "3.5" on any
            // machine.
            return string.Format("\t<result>\r\n{0}\t\t<Float>1</Float>\r\n\t\t<value>{1}</value>\r\n\t</result>\r\n", ch.getXmlDescription(), value.ToString(new CultureInfo("en-US")));
        }

        private string parseNumber(decimal value, Channel ch)
        {
            this.DebugLog(string.Format("{0}: return {1} [Decimal]", ch.Name, value));
            // Decimal result entry, written like the double form with the Float tag and en-US
            // formatting.
            return string.Format("\t<result>\r\n\t\t{0}\t\t<Float>1</Float>\r\n\t\t<value>{1}</value>\r\n\t</result>\r\n", ch.getXmlDescription(), value.ToString(new CultureInfo("en-US")));
        }

        /// <summary>
        /// Opens the connection, runs each statement of the query parameter on it, and fills Data,
        /// _rowsAffected and both timers. The connection is closed and any impersonation undone in
        /// the finally block, whether or not a statement fails.
        /// </summary>
        public void RunQuery(IDictionary<string, string> pars, bool kerberos, QueryType qt)
        {
            checkParam(pars, "transaction");
            UseTransaction ut;
            // Commit and Rollback both start a transaction; None runs each statement without one.
            try { ut = (UseTransaction)Enum.Parse(typeof(UseTransaction), pars["transaction"]); }
            catch (ArgumentException)
            {
                throw new Exception(string.Format("\"{0}\" is not a valid UseTransaction", pars["transaction"]));
            }

            checkParam(pars, "server");
            ServerType st;
            // The server name is matched case-insensitively, so "mysql" and "MySQL" both work.
            try { st = (ServerType)Enum.Parse(typeof(ServerType), pars["server"], true); }
            catch (Exception) { throw new Exception(string.Format("\"{0}\" is not a known Servertype", pars["server"])); }

            ushort port;
            // A missing port key also throws here and is caught, so with no port given MySQL uses
            // 3306 and OleDB uses 0.
            try { port = ushort.Parse(pars["port"]); }
            catch (Exception) { if (defaultPort.ContainsKey(st)) { port = defaultPort[st]; } else { port = 0; } }

            checkParam(pars, "dbuser"); checkParam(pars, "dbpass");

            string dDomain = (pars["dbuser"].Contains("\\")) ? pars["dbuser"].Substring(0, pars["dbuser"].IndexOf('\\')) : "";
            string dUserNoDomain = (pars["dbuser"].Contains("\\")) ? pars["dbuser"].Substring(pars["dbuser"].IndexOf('\\') + 1) : pars["dbuser"];
            string dPass = pars["dbpass"];

            IntPtr token;
            WindowsImpersonationContext wCtx = null;
            if (kerberos)
            {
                this.DebugLog(string.Format("Impersonating '{0}\\{1}'", dDomain, dUserNoDomain));
                // Interactive logon with the default provider; it must succeed before any
                // connection is built, since integrated security uses the impersonated account.
                if (LogonUser(dUserNoDomain,
                    dDomain, dPass,
                    2 /*LOGON32_LOGON_INTERACTIVE*/,
                    0 /*LOGON32_PROVIDER_DEFAULT*/,
                        out token))
                {
                    // Impersonation stays active until Undo in the finally block, so the
                    // connection is opened as this account.
                    wCtx = WindowsIdentity.Impersonate(token);
                }
                else
                {
                    throw new Exception("Can not log in using the specified credentials!");
                }
            }

            checkParam(pars, "host");
            string host = pars["host"];
            IDbConnection connection;
            IDbDataAdapter adapter;
            DbConnectionStringBuilder dcsb;
            // Each branch fills a provider-specific connection string builder and chooses the
            // matching connection and data adapter; all are used through the common interfaces
            // after the switch.
            switch (st)
            {
                case ServerType.MSSQL:
                    checkParam(pars, "database");
                    connection = new SqlConnection();
                    dcsb = new SqlConnectionStringBuilder();
                    SqlConnectionStringBuilder scsb = dcsb as SqlConnectionStringBuilder;
                    scsb.DataSource = host;
                    checkParam(pars, "database");
                    scsb.InitialCatalog = pars["database"];
                    // Leaves 5 seconds of the caller's timeout for the rest of the run: a timeout
                    // of 60 gives a connect timeout of 55. A missing or non-numeric timeout keeps
                    // the provider default.
                    try { checkParam(pars, "timeout"); scsb.ConnectTimeout = int.Parse(pars["timeout"]) - 5; } catch {/* just use the default value*/}

                    if (kerberos)
                    {
                        scsb.IntegratedSecurity = true;
                    }
                    else
                    {
                        scsb.UserID = (dDomain != string.Empty ? dDomain + "\\" : "") + dUserNoDomain;
                        scsb.Password = dPass;
                    }
                    adapter = new SqlDataAdapter();
                    break;

                case ServerType.Oracle:
                    dcsb = new OracleConnectionStringBuilder();
                    OracleConnectionStringBuilder ocsb = (OracleConnectionStringBuilder)dcsb;
                    checkParam(pars, "database");
                    if (string.IsNullOrWhiteSpace(pars["database"]))
                    {
                        // With no database, the connect descriptor has only the address. Otherwise
                        // the database value is sent as the SID.
                        ocsb.DataSource = string.Format("(DESCRIPTION=(ADDRESS=(PROTOCOL=TCP)(HOST={0})(PORT={1})))", host, port);
                    }
                    else
                    {
                        ocsb.DataSource = string.Format("(DESCRIPTION=(ADDRESS=(PROTOCOL=TCP)(HOST={0})(PORT={1}))(CONNECT_DATA=(SID={2})))", host, port, pars["database"]);
                    }
                    try { checkParam(pars, "timeout"); ocsb.ConnectionTimeout = int.Parse(pars["timeout"]) - 5; } catch {/* just use the default value*/}

                    if (kerberos)
                    {
                        // Keeps the logon details in the connection string used for the
                        // connection.
                        ocsb.PersistSecurityInfo = true;
                        // "/" asks for external (OS) authentication as the impersonated account.
                        ocsb.UserID = "/";
                    }
                    else
                    {
                        ocsb.UserID = (dDomain != string.Empty ? dDomain + "\\" : "") + dUserNoDomain;
                        ocsb.Password = dPass;
                    }
                    connection = new OracleConnection(dcsb.ConnectionString);
                    adapter = new OracleDataAdapter();
                    break;

                case ServerType.MySQL:
                    checkParam(pars, "database");
                    connection = new MySqlConnection();
                    dcsb = new MySqlConnectionStringBuilder();
                    MySqlConnectionStringBuilder mcsb = dcsb as MySqlConnectionStringBuilder;
                    mcsb.Server = host;
                    mcsb.Database = pars["database"];
                    // The checked unsigned subtraction overflows for a timeout below 5, for
                    // example 3, and the catch then keeps the default.
                    try { checkParam(pars, "timeout"); mcsb.ConnectionTimeout = checked(uint.Parse(pars["timeout"]) - 5); } catch {/* just use the default value*/}

                    // Port 0 is the fallback for an unknown port, so the builder's own default is
                    // kept in that case.
                    if (port > 0) mcsb.Port = port;

                    if (kerberos)
                    {
                        mcsb.IntegratedSecurity = true;
                    }
                    else
                    {
                        mcsb.UserID = (dDomain != string.Empty ? dDomain + "\\" : "") + dUserNoDomain;
                        mcsb.Password = dPass;
                    }
                    adapter = new MySqlDataAdapter();
                    break;

                case ServerType.PostgreSQL:
                    checkParam(pars, "database");
                    checkParam(pars, "sslmode");
                    connection = new NpgsqlConnection();
                    dcsb = new NpgsqlConnectionStringBuilder();
                    NpgsqlConnectionStringBuilder ncsb = dcsb as NpgsqlConnectionStringBuilder;
                    ncsb.Host = host;
                    ncsb.Database = pars["database"];
                    ncsb.IntegratedSecurity = kerberos;
                    ncsb.Port = port;
                    // sslmode must name an SslMode value exactly; an unknown name throws an
                    // ArgumentException that is not caught here.
                    ncsb.SslMode = (SslMode)Enum.Parse(typeof(SslMode), pars["sslmode"]);

                    try { checkParam(pars, "timeout"); ncsb.Timeout = int.Parse(pars["timeout"]) - 5; } catch {/* just use the default value*/}

                    if (!kerberos)
                    {
                        ncsb.Username = (dDomain != string.Empty ? dDomain + "\\" : "") + dUserNoDomain;
                        // Integrated security sends no password; only this branch adds the user
                        // and password.
                        ncsb.Add("Password", dPass);
                    }
                    adapter = new NpgsqlDataAdapter();
                    break;

                case ServerType.OleDB:
                    connection = new OleDbConnection();
                    dcsb = new OleDbConnectionStringBuilder();
                    OleDbConnectionStringBuilder oleDbScsb = dcsb as OleDbConnectionStringBuilder;
                    // Host is the OLE DB data source; the logon is integrated or dbuser and dbpass.
                    oleDbScsb.DataSource = host;
                    if (kerberos)
                    {
                        oleDbScsb.PersistSecurityInfo = true;
                        oleDbScsb["Integrated Security"] = "SSPI";
                    }
                    else
                    {
                        oleDbScsb["User ID"] = (dDomain != string.Empty ? dDomain + "\\" : "") + dUserNoDomain;
                        oleDbScsb["Password"] = dPass;
                    }
                    adapter = new OleDbDataAdapter();
                    break;

                default:
                    throw new Exception("Unknown ServerType");
            }

            // Applied to every provider; for Oracle it sets the same string the connection was
            // created with.
            connection.ConnectionString = dcsb.ConnectionString;
            // Starts before Open, so the execution time covers connecting, all statements and
            // closing.
            DateTime executionStart = DateTime.Now;
            try
            {
                this.DebugLog(string.Format("Opening Connection to {1} Server '{0}'", host, st));
                try { connection.Open(); }
                catch (Exception ex)
                {
                    // An Oracle open error whose message mentions both 32 and 64 is rethrown with
                    // the process bitness, keeping the original as the inner exception.
                    if (st == ServerType.Oracle && ex.Message.Contains("32") && ex.Message.Contains("64"))
                        throw new Exception(string.Format("This process is running as {0} bit. Make sure to have the correct Oracle Client installed on your probe system.", Environment.Is64BitProcess ? 64 : 32), ex);
                    throw;
                }

                IDbTransaction transaction;
                if (ut != UseTransaction.None)
                {
                    this.DebugLog("Transaction - Start");
                    // One transaction covers all statements, so Commit or Rollback at the end
                    // applies to the whole batch.
                    transaction = connection.BeginTransaction();
                }
                else
                {
                    transaction = null;
                }
                DateTime queryStart = DateTime.Now;

                checkParam(pars, "query");
                string querys = pars["query"];

                // Splits the query at semicolons outside single-quoted literals: "SELECT 'a;b';
                // SELECT 2" gives "SELECT 'a;b'" and " SELECT 2". Empty segments such as between
                // ";;" are skipped, and so is a segment whose first character is a quote.
                foreach (Match m in new Regex("(?<=^|;)[^';](?:[^';]|'[^']*')*(?=;|$)").Matches(querys))
                {
                    string query = m.Value;
                    this.DebugLog(string.Format("Running Command '{0}'", query));

                    IDbCommand command = connection.CreateCommand();
                    command.CommandText = query;

                    // Each command must be bound to the open transaction, or providers that
                    // require it reject the command.
                    if (ut != UseTransaction.None) command.Transaction = transaction;

                    DataTable dataTable = new DataTable();
                    // if QueryType is PullData and we don't have any DataTable with columns -> execute this query 
                    if (qt == QueryType.PullData && dataTable.Columns.Count == 0)
                    {
                        adapter.SelectCommand = command;
                        try
                        {
                            ((DbDataAdapter)adapter).Fill(dataTable);

                            // Only tables with both columns and rows are kept, which is what lets
                            // Run read Rows[0] of any stored table.
                            if (dataTable.Columns.Count > 0 && dataTable.Rows.Count > 0)
                            {
                                this.DebugLog(string.Format("Received Data Table with {0} Columns and {1} Rows", dataTable.Columns.Count, dataTable.Rows.Count));
                                this.Data.Add(dataTable);
                                // PullData counts returned rows as affected rows; summed over all
                                // statements.
                                this._rowsAffected += dataTable.Rows.Count;
                                dataTable = new DataTable();
                            }
                            else if (dataTable.Columns.Count > 0) this.DebugLog(string.Format("Received empty Data Table with {0} Columns", dataTable.Columns.Count));
                            else this.DebugLog(string.Format("Received no Data"));
                        }
                        catch (Exception)
                        {
                            // Records the time until the failure, rolls back any transaction, and
                            // rethrows.
                            this._queryExecutionTime = DateTime.Now - queryStart;
                            if (ut != UseTransaction.None)
                            {
                                this.DebugLog(string.Format("Transaction - Rollback"));
                                transaction.Rollback();
                            }
                            throw;
                        }                       
                    }
                    // else if QueryType is ChangeDB
                    else if (qt == QueryType.ChangeDB)
                    {
                        int changedCount = command.ExecuteNonQuery();
                        // ExecuteNonQuery reports -1 for statements without a row count, so it is
                        // clamped to 0 before adding.
                        if (changedCount < 0) changedCount = 0;
                        this.DebugLog(string.Format("Command completed with {0} affected Rows", changedCount));
                        this._rowsAffected += changedCount;
                    }
                }

                // Query time is recorded before commit or rollback, so it does not include ending
                // the transaction.
                this._queryExecutionTime = DateTime.Now - queryStart;
                // Rollback mode runs every statement and then undoes its changes even when all
                // succeeded.
                if (ut == UseTransaction.Rollback)
                {
                    this.DebugLog("Transaction - Rollback");
                    transaction.Rollback();
                }

                else if (ut == UseTransaction.Commit)
                {
                    this.DebugLog("Transaction - Commit");
                    transaction.Commit();
                }
            }
            finally
            {
                this.DebugLog(string.Format("Closing Connection to {1} Server '{0}'", host, st));
                // Closing comes before Undo, so the connection is closed under the same identity
                // that opened it.
                connection.Close();
                if (wCtx != null) { wCtx.Undo(); }

                // Set in finally, so the total time is recorded even when a statement or the
                // connection fails.
                this._executionTime = DateTime.Now - executionStart;
            }
        }
    }
}
