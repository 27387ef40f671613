/*
 * Reads and writes key/value rows in the dbo.Setting table and runs the stored procedure that
 * reports the database version. Each public method opens its own Database from DatabaseHelper,
 * binds the caller's values as parameters and runs one statement, so no state is shared between
 * calls. Read results go through the two private Fill overloads: one keeps a single pair, the
 * other collects every row.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Text;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Sysazo.Incentive.Helpers;

namespace Sysazo.Incentive.Data
{
  internal class SettingsAccess
  {
    internal static bool Insert(string key, string value)
    {
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
INSERT INTO dbo.Setting([Key], Value)
VALUES (@Key, @Value)");

      db.AddInParameter(dbCmd, "Key", DbType.String, key);
      db.AddInParameter(dbCmd, "Value", DbType.String, value);

      // ExecuteNonQuery returns the number of rows affected, and Convert.ToBoolean maps any
      // nonzero count to true.
      return Convert.ToBoolean(db.ExecuteNonQuery(dbCmd));
    }

    internal static bool Update(string key, string value)
    {
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
UPDATE dbo.Setting 
SET Value = @Value
WHERE [Key] = @Key");

      db.AddInParameter(dbCmd, "Value", DbType.String, value);
      db.AddInParameter(dbCmd, "Key", DbType.String, key);

      // An unknown key matches no rows, so the count is 0 and the method returns false rather than
      // inserting.
      return Convert.ToBoolean(db.ExecuteNonQuery(dbCmd));
    }

    internal static bool Remove(string key)
    {
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
DELETE FROM dbo.Setting
WHERE [Key] = @Key");

      db.AddInParameter(dbCmd, "Key", DbType.String, key);

      int rows = db.ExecuteNonQuery(dbCmd);

      // Returns false when no row had the key, for example after a second Remove of the same key.
      return Convert.ToBoolean(rows);
    }

    internal static KeyValuePair<string, string> Get(string key)
    {
      // Seeded with a null Value so that a missing key comes back as (key, null). Fill replaces it
      // only when a row is found.
      KeyValuePair<string, string> setting = new KeyValuePair<string, string>(key, null);
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
SELECT [Key], Value
FROM dbo.Setting
WHERE [Key] = @Key");

      db.AddInParameter(dbCmd, "Key", DbType.String, key);

      using (IDataReader dr = db.ExecuteReader(dbCmd))
      {
        Fill(dr, ref setting);
      }

      return setting;
    }

    internal static IList<KeyValuePair<string, string>> GetStartingWith(string query)
    {
      IList<KeyValuePair<string, string>> settings = new List<KeyValuePair<string, string>>();
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
SELECT [Key], Value
FROM dbo.Setting
WHERE [Key] LIKE @Key");

      // Appending "%" turns the prefix into a LIKE pattern: "Mail." matches "Mail.Host" and
      // "Mail.Port". A null query becomes "%" and matches every key. Any % or _ inside query keeps
      // its LIKE meaning.
      db.AddInParameter(dbCmd, "Key", DbType.String, query + "%");

      using (IDataReader dr = db.ExecuteReader(dbCmd))
      {
        Fill(dr, settings);
      }

      return settings;
    }

    internal static string GetDatabaseVersion()
    {
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"EXEC dbo.GetVersion");

      // ExecuteScalar yields the first column of the procedure's first result row.
      return (string)db.ExecuteScalar(dbCmd);
    }

    #region Private Methods

    private static void Fill(IDataReader dr, ref KeyValuePair<string, string> setting)
    {
      // Only the first row is read; if the reader is empty, the caller's pair stays as it was.
      if (dr.Read())
      {
        setting = new KeyValuePair<string, string>(dr.GetString(0), dr.GetString(1));
      }
    }

    private static void Fill(IDataReader dr, IList<KeyValuePair<string, string>> list)
    {
      while (dr.Read())
      {
        KeyValuePair<string, string> setting = new KeyValuePair<string, string>(dr.GetString(0), dr.GetString(1));

        list.Add(setting);
      }
    }

    #endregion
  }
}
