// Stand-in for Microsoft SQL Server Compact (System.Data.SqlServerCe), a Windows-only database
// engine that no registry serves. It keeps the connection string, the command text and its
// parameters; filling a table from a .sdf file says that the engine is not here.
using System.Collections.Generic;

namespace System.Data.SqlServerCe
{
    public class SqlCeConnection
    {
        public SqlCeConnection(string connectionString) { ConnectionString = connectionString; }
        public string ConnectionString { get; }
    }

    public class SqlCeParameter
    {
        public SqlCeParameter(string name, SqlDbType type) { ParameterName = name; SqlDbType = type; }
        public string ParameterName { get; }
        public SqlDbType SqlDbType { get; }
        public object Value { get; set; }
    }

    public class SqlCeParameterCollection
    {
        readonly Dictionary<string, SqlCeParameter> items = new Dictionary<string, SqlCeParameter>();
        public SqlCeParameter Add(string name, SqlDbType type) { return items[name] = new SqlCeParameter(name, type); }
        public SqlCeParameter this[string name] { get { return items[name]; } }
    }

    public class SqlCeCommand
    {
        public SqlCeCommand(string commandText, SqlCeConnection connection) { CommandText = commandText; Connection = connection; }
        public string CommandText { get; set; }
        public SqlCeConnection Connection { get; set; }
        public SqlCeParameterCollection Parameters { get; } = new SqlCeParameterCollection();
    }

    public class SqlCeDataAdapter
    {
        public SqlCeDataAdapter(SqlCeCommand selectCommand) { SelectCommand = selectCommand; }
        public SqlCeCommand SelectCommand { get; set; }
        public int Fill(DataTable dataTable)
        {
            throw new NotSupportedException("SQL Server Compact is not available on this machine: " + SelectCommand.Connection.ConnectionString);
        }
    }

    public class SqlCeCommandBuilder
    {
        public SqlCeCommandBuilder(SqlCeDataAdapter adapter) { DataAdapter = adapter; }
        public SqlCeDataAdapter DataAdapter { get; set; }
    }
}
