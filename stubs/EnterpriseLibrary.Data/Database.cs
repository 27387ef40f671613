// Stand-in for Enterprise Library's Data block (not served by any registry): SKELETON, to be
// replaced by the real stand-in over MariaDB (issue 4).
using System;
using System.Data;
using System.Data.Common;

namespace Microsoft.Practices.EnterpriseLibrary.Data
{
    public static class DatabaseFactory
    {
        public static Database CreateDatabase() { throw new NotImplementedException(); }
        public static Database CreateDatabase(string name) { throw new NotImplementedException(); }
    }

    public class Database
    {
        public DbCommand GetSqlStringCommand(string query) { throw new NotImplementedException(); }
        public void AddInParameter(DbCommand command, string name, DbType dbType) { throw new NotImplementedException(); }
        public void AddInParameter(DbCommand command, string name, DbType dbType, object value) { throw new NotImplementedException(); }
        public void SetParameterValue(DbCommand command, string parameterName, object value) { throw new NotImplementedException(); }
        public object ExecuteScalar(DbCommand command) { throw new NotImplementedException(); }
        public int ExecuteNonQuery(DbCommand command) { throw new NotImplementedException(); }
        public IDataReader ExecuteReader(DbCommand command) { throw new NotImplementedException(); }
    }
}
