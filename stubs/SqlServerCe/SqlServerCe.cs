// Stand-in for Microsoft SQL Server Compact (System.Data.SqlServerCe), a Windows-only database
// engine that no registry serves. It keeps the connection string, the command text and its
// parameters; opening a connection, running a command and filling or updating a table from a
// .sdf file say that the engine is not here.
using System.Collections.Generic;
using System.Data.Common;

namespace System.Data.SqlServerCe
{
    public class SqlCeConnection
    {
        public SqlCeConnection() { }
        public SqlCeConnection(string connectionString) { ConnectionString = connectionString; }
        public string ConnectionString { get; set; }
        public ConnectionState State { get; private set; } = ConnectionState.Closed;
        /// <summary>
        /// Unlike SQL Server Compact, which opens the .sdf database, this stub always throws
        /// NotSupportedException, and State stays Closed.
        /// </summary>
        public void Open() { throw NotHere(this); }
        public void Close() { State = ConnectionState.Closed; }

        internal static NotSupportedException NotHere(SqlCeConnection connection)
        {
            return new NotSupportedException("SQL Server Compact is not available on this machine: " + connection?.ConnectionString);
        }
    }

    public class SqlCeTransaction
    {
    }

    public class SqlCeParameter
    {
        public SqlCeParameter(string name, SqlDbType type) { ParameterName = name; SqlDbType = type; }
        /// <summary>
        /// Size, direction, nullability, precision and scale are dropped here, while the library's
        /// parameter keeps each of them.
        /// </summary>
        public SqlCeParameter(string name, SqlDbType type, int size, ParameterDirection direction, bool isNullable,
            byte precision, byte scale, string sourceColumn, DataRowVersion sourceVersion, object value)
            : this(name, type)
        {
            SourceColumn = sourceColumn;
            SourceVersion = sourceVersion;
            Value = value;
        }
        public string ParameterName { get; }
        public SqlDbType SqlDbType { get; }
        public string SourceColumn { get; }
        public DataRowVersion SourceVersion { get; } = DataRowVersion.Current;
        public object Value { get; set; }
    }

    public class SqlCeParameterCollection
    {
        readonly List<SqlCeParameter> items = new List<SqlCeParameter>();
        public SqlCeParameter Add(string name, SqlDbType type) { return Add(new SqlCeParameter(name, type)); }
        public SqlCeParameter Add(SqlCeParameter parameter) { items.Add(parameter); return parameter; }
        public SqlCeParameter this[string name] { get { return items.Find(p => p.ParameterName == name); } }
        public SqlCeParameter this[int index] { get { return items[index]; } }
    }

    public class SqlCeCommand
    {
        public SqlCeCommand() { }
        public SqlCeCommand(string commandText, SqlCeConnection connection) { CommandText = commandText; Connection = connection; }
        public string CommandText { get; set; }
        public CommandType CommandType { get; set; } = CommandType.Text;
        public SqlCeConnection Connection { get; set; }
        public SqlCeTransaction Transaction { get; set; }
        public SqlCeParameterCollection Parameters { get; } = new SqlCeParameterCollection();
        public int ExecuteNonQuery() { throw SqlCeConnection.NotHere(Connection); }
    }

    public class SqlCeDataAdapter
    {
        public SqlCeDataAdapter() { }
        public SqlCeDataAdapter(SqlCeCommand selectCommand) { SelectCommand = selectCommand; }
        public SqlCeCommand SelectCommand { get; set; }
        public SqlCeCommand InsertCommand { get; set; }
        public SqlCeCommand UpdateCommand { get; set; }
        public SqlCeCommand DeleteCommand { get; set; }
        public DataTableMappingCollection TableMappings { get; } = new DataTableMappingCollection();
        public int Fill(DataTable dataTable) { throw SqlCeConnection.NotHere(SelectCommand.Connection); }
        public int Update(DataTable dataTable) { throw SqlCeConnection.NotHere(UpdateCommand?.Connection); }
        public int Update(DataSet dataSet, string srcTable) { throw SqlCeConnection.NotHere(UpdateCommand?.Connection); }
        public int Update(DataRow[] dataRows) { throw SqlCeConnection.NotHere(UpdateCommand?.Connection); }
    }

    public class SqlCeCommandBuilder
    {
        /// <summary>
        /// The library's builder produces insert, update and delete commands for the adapter; this
        /// stub only stores the adapter.
        /// </summary>
        public SqlCeCommandBuilder(SqlCeDataAdapter adapter) { DataAdapter = adapter; }
        public SqlCeDataAdapter DataAdapter { get; set; }
    }
}
