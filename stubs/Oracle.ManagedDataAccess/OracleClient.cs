// Stand-in for the Oracle data provider (its .NET Framework package is not served): the members the
// SQL sensor calls. There is no Oracle server here, and this client speaks no Oracle protocol:
// opening a connection reaches for the listener named in the data source and fails as a client
// with no server does.
using System;
using System.Data;
using System.Data.Common;
using System.Net.Sockets;
using System.Text.RegularExpressions;

namespace Oracle.ManagedDataAccess.Client
{
    public class OracleConnectionStringBuilder : DbConnectionStringBuilder
    {
        public string DataSource { get { return Get("Data Source"); } set { this["Data Source"] = value; } }
        public string UserID { get { return Get("User Id"); } set { this["User Id"] = value; } }
        public string Password { get { return Get("Password"); } set { this["Password"] = value; } }
        public int ConnectionTimeout { get { return int.Parse(Get("Connection Timeout") ?? "15"); } set { this["Connection Timeout"] = value; } }
        public bool PersistSecurityInfo { get { return bool.Parse(Get("Persist Security Info") ?? "false"); } set { this["Persist Security Info"] = value; } }

        private string Get(string key)
        {
            object value;
            return TryGetValue(key, out value) ? Convert.ToString(value) : null;
        }
    }

    public class OracleConnection : DbConnection
    {
        private ConnectionState state = ConnectionState.Closed;

        public OracleConnection(string connectionString)
        {
            ConnectionString = connectionString;
        }

        public override string ConnectionString { get; set; }
        public override string Database { get { return ""; } }
        public override string DataSource { get { return new OracleConnectionStringBuilder { ConnectionString = ConnectionString }.DataSource; } }
        public override string ServerVersion { get { throw new InvalidOperationException("The connection is not open."); } }
        public override ConnectionState State { get { return state; } }

        /// <summary>
        /// Connects to HOST and PORT of the data source's descriptor; with nobody listening there it
        /// fails with ORA-12541, and a listener that answers is not spoken to.
        /// </summary>
        public override void Open()
        {
            string host = Regex.Match(DataSource ?? "", @"\(HOST=([^)]*)\)").Groups[1].Value;
            int port = int.Parse(Regex.Match(DataSource ?? "", @"\(PORT=(\d+)\)").Groups[1].Value);
            try
            {
                using (new TcpClient(host, port)) { }
            }
            catch (SocketException)
            {
                throw new InvalidOperationException(string.Format("ORA-12541: TNS:no listener at {0}:{1}", host, port));
            }
            throw new NotSupportedException("ORA-12537: this client stand-in speaks no Oracle protocol");
        }

        public override void Close()
        {
            state = ConnectionState.Closed;
        }

        public override void ChangeDatabase(string databaseName)
        {
            throw new NotSupportedException();
        }

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            throw new InvalidOperationException("The connection is not open.");
        }

        protected override DbCommand CreateDbCommand()
        {
            throw new InvalidOperationException("The connection is not open.");
        }
    }

    public class OracleDataAdapter : DbDataAdapter
    {
    }
}

namespace Oracle.ManagedDataAccess.Types
{
    /// <summary>
    /// The sensor imports this namespace but uses none of its types; this keeps it in the assembly.
    /// </summary>
    internal static class Namespace
    {
    }
}
