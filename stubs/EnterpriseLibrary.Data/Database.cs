// Stand-in for Enterprise Library's Data block (Microsoft.Practices.EnterpriseLibrary.Data), which no
// registry serves: DatabaseFactory and Database with the members the program calls. SQL Server is
// replaced by MariaDB (MySqlConnector); each command's T-SQL goes through TSqlRewriter first.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Data.Common;
using System.Transactions;
using MySqlConnector;

namespace Microsoft.Practices.EnterpriseLibrary.Data
{
    public static class DatabaseFactory
    {
        /// <summary>The application's first connection string (machine.config's LocalSqlServer aside).</summary>
        public static Database CreateDatabase()
        {
            // Unlike Enterprise Library, which opens the database named as default in its
            // dataConfiguration section, this takes the first connection string in configuration
            // order, skipping only LocalSqlServer, and throws when there is no other.
            foreach (ConnectionStringSettings settings in ConfigurationManager.ConnectionStrings)
                if (settings.Name != "LocalSqlServer") return new Database(settings.ConnectionString);
            throw new ConfigurationErrorsException("No connection string is configured.");
        }

        public static Database CreateDatabase(string name)
        {
            ConnectionStringSettings settings = ConfigurationManager.ConnectionStrings[name];
            if (settings == null) throw new ConfigurationErrorsException("The connection string '" + name + "' is not configured.");
            return new Database(settings.ConnectionString);
        }
    }

    public class Database
    {
        static readonly Dictionary<string, TSqlRewriter> rewritten = new Dictionary<string, TSqlRewriter>();
        static readonly Dictionary<string, Tuple<string, string[]>> fullText = new Dictionary<string, Tuple<string, string[]>>();
        // Within a TransactionScope all commands share one connection, enlisted in the transaction.
        static readonly Dictionary<Tuple<Transaction, string>, MySqlConnection> enlisted = new Dictionary<Tuple<Transaction, string>, MySqlConnection>();

        readonly string connectionString;

        internal Database(string connectionString)
        {
            // User variables stand for T-SQL's local variables; a connection is enlisted without XA.
            this.connectionString = new MySqlConnectionStringBuilder(connectionString) { AllowUserVariables = true, UseXaTransactions = false }.ConnectionString;
        }

        /// <summary>
        /// The command is a MySqlCommand with no connection, where SqlDatabase gives a SqlCommand.
        /// Its text is rewritten and bound to a connection only when it runs, in Command.
        /// </summary>
        public DbCommand GetSqlStringCommand(string query)
        {
            return new MySqlCommand(query);
        }

        public void AddInParameter(DbCommand command, string name, DbType dbType)
        {
            AddInParameter(command, name, dbType, null);
        }

        /// <summary>The type follows the value (MariaDB's parameters are sent as text).</summary>
        public void AddInParameter(DbCommand command, string name, DbType dbType, object value)
        {
            // dbType is never used here, whereas Enterprise Library sets it as the parameter's
            // DbType. The provider infers the type from the value instead, and an enum value is
            // sent as its underlying number (see Value).
            DbParameter parameter = command.CreateParameter();
            parameter.ParameterName = name.StartsWith("@") ? name : "@" + name;
            parameter.Value = Value(value);
            command.Parameters.Add(parameter);
        }

        public void SetParameterValue(DbCommand command, string parameterName, object value)
        {
            command.Parameters[parameterName.StartsWith("@") ? parameterName : "@" + parameterName].Value = Value(value);
        }

        /// <summary>The first column of the first row; integers come back as Int32, as T-SQL's int.</summary>
        public object ExecuteScalar(DbCommand command)
        {
            using (IDataReader reader = ExecuteReader(command))
                return reader.Read() ? reader.GetValue(0) : null;
        }

        public int ExecuteNonQuery(DbCommand command)
        {
            MySqlConnection connection = Open();
            try
            {
                return Command(command, connection).ExecuteNonQuery();
            }
            finally
            {
                if (Transaction.Current == null) connection.Dispose();
            }
        }

        /// <summary>The reader holds its own connection until it is closed.</summary>
        public IDataReader ExecuteReader(DbCommand command)
        {
            MySqlConnection connection = Open();
            try
            {
                bool own = Transaction.Current == null;
                return new Reader(Command(command, connection).ExecuteReader(), own ? connection : null);
            }
            catch
            {
                if (Transaction.Current == null) connection.Dispose();
                throw;
            }
        }

        static object Value(object value)
        {
            if (value == null) return DBNull.Value;
            if (value is Enum) return Convert.ChangeType(value, Enum.GetUnderlyingType(value.GetType()));
            return value;
        }

        MySqlConnection Open()
        {
            Transaction transaction = Transaction.Current;
            MySqlConnection connection;
            if (transaction == null)
            {
                connection = new MySqlConnection(connectionString);
                connection.Open();
                return connection;
            }
            Tuple<Transaction, string> key = Tuple.Create(transaction, connectionString);
            lock (enlisted)
            {
                if (enlisted.TryGetValue(key, out connection)) return connection;
                connection = new MySqlConnection(connectionString);
                connection.Open();
                enlisted[key] = connection;
            }
            transaction.TransactionCompleted += delegate
            {
                lock (enlisted) enlisted.Remove(key);
                connection.Dispose();
            };
            return connection;
        }

        /// <summary>The command in MariaDB's dialect on the connection; the caller's command stays as written.</summary>
        MySqlCommand Command(DbCommand command, MySqlConnection connection)
        {
            TSqlRewriter rewriter;
            lock (rewritten)
            {
                if (!rewritten.TryGetValue(command.CommandText, out rewriter))
                    rewritten[command.CommandText] = rewriter = new TSqlRewriter(command.CommandText, table => FullTextColumns(connection, table));
            }
            MySqlCommand result = new MySqlCommand(rewriter.Result, connection);
            foreach (DbParameter p in command.Parameters)
            {
                object value = rewriter.SearchParameters.Contains(p.ParameterName) && p.Value is string ? TSqlRewriter.ToBooleanMode((string)p.Value) : p.Value;
                result.Parameters.Add(new MySqlParameter(p.ParameterName, value));
            }
            return result;
        }

        /// <summary>The key column and the columns of the table's full-text index, from the catalog.</summary>
        static Tuple<string, string[]> FullTextColumns(MySqlConnection connection, string table)
        {
            lock (fullText)
            {
                Tuple<string, string[]> columns;
                if (fullText.TryGetValue(table, out columns)) return columns;
                MySqlCommand command = new MySqlCommand(@"SELECT INDEX_TYPE, COLUMN_NAME FROM information_schema.STATISTICS
WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @Table AND (INDEX_NAME = 'PRIMARY' OR INDEX_TYPE = 'FULLTEXT')
ORDER BY INDEX_NAME, SEQ_IN_INDEX", connection);
                command.Parameters.AddWithValue("@Table", table);
                string key = null;
                List<string> indexed = new List<string>();
                using (MySqlDataReader reader = command.ExecuteReader())
                    while (reader.Read())
                    {
                        if (reader.GetString(0) == "FULLTEXT") indexed.Add(reader.GetString(1));
                        else key = reader.GetString(1);
                    }
                if (key == null || indexed.Count == 0) throw new InvalidOperationException("No full-text index on " + table);
                return fullText[table] = Tuple.Create(key, indexed.ToArray());
            }
        }

        /// <summary>A reader that reads MariaDB's integer types as the .NET types of T-SQL's columns.</summary>
        sealed class Reader : DbDataReader
        {
            readonly MySqlDataReader reader;
            readonly MySqlConnection connection;

            internal Reader(MySqlDataReader reader, MySqlConnection connection)
            {
                this.reader = reader;
                this.connection = connection;
            }

            public override void Close()
            {
                reader.Close();
                if (connection != null) connection.Dispose();
            }

            protected override void Dispose(bool disposing)
            {
                if (disposing) Close();
            }

            /// <summary>
            /// A long, ulong or uint that fits in Int32 comes back as int, even from a BIGINT
            /// column, where SqlDataReader gives Int64. GetFieldType below still reports the
            /// provider's type, and the typed getters convert from the raw value.
            /// </summary>
            public override object GetValue(int ordinal)
            {
                object value = reader.GetValue(ordinal);
                if (value is long || value is ulong || value is uint)
                {
                    decimal number = Convert.ToDecimal(value);
                    if (number >= int.MinValue && number <= int.MaxValue) return (int)number;
                }
                return value;
            }

            public override bool GetBoolean(int ordinal) { return Convert.ToBoolean(reader.GetValue(ordinal)); }
            public override byte GetByte(int ordinal) { return Convert.ToByte(reader.GetValue(ordinal)); }
            public override short GetInt16(int ordinal) { return Convert.ToInt16(reader.GetValue(ordinal)); }
            public override int GetInt32(int ordinal) { return Convert.ToInt32(reader.GetValue(ordinal)); }
            public override long GetInt64(int ordinal) { return Convert.ToInt64(reader.GetValue(ordinal)); }
            public override object this[int ordinal] { get { return GetValue(ordinal); } }
            public override object this[string name] { get { return GetValue(GetOrdinal(name)); } }
            public override int Depth { get { return reader.Depth; } }
            public override int FieldCount { get { return reader.FieldCount; } }
            public override bool HasRows { get { return reader.HasRows; } }
            public override bool IsClosed { get { return reader.IsClosed; } }
            public override int RecordsAffected { get { return reader.RecordsAffected; } }
            public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length) { return reader.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length); }
            public override char GetChar(int ordinal) { return reader.GetChar(ordinal); }
            public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length) { return reader.GetChars(ordinal, dataOffset, buffer, bufferOffset, length); }
            public override string GetDataTypeName(int ordinal) { return reader.GetDataTypeName(ordinal); }
            public override DateTime GetDateTime(int ordinal) { return reader.GetDateTime(ordinal); }
            public override decimal GetDecimal(int ordinal) { return reader.GetDecimal(ordinal); }
            public override double GetDouble(int ordinal) { return reader.GetDouble(ordinal); }
            public override IEnumerator GetEnumerator() { return new DbEnumerator(this); }
            public override Type GetFieldType(int ordinal) { return reader.GetFieldType(ordinal); }
            public override float GetFloat(int ordinal) { return reader.GetFloat(ordinal); }
            public override Guid GetGuid(int ordinal) { return reader.GetGuid(ordinal); }
            public override string GetName(int ordinal) { return reader.GetName(ordinal); }
            public override int GetOrdinal(string name) { return reader.GetOrdinal(name); }
            public override string GetString(int ordinal) { return reader.GetString(ordinal); }
            public override int GetValues(object[] values) { int n = Math.Min(values.Length, FieldCount); for (int i = 0; i < n; i++) values[i] = GetValue(i); return n; }
            public override bool IsDBNull(int ordinal) { return reader.IsDBNull(ordinal); }
            public override bool NextResult() { return reader.NextResult(); }
            public override bool Read() { return reader.Read(); }
            public override DataTable GetSchemaTable() { return reader.GetSchemaTable(); }
        }
    }
}
