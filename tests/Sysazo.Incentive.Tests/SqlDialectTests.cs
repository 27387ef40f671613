using System;
using System.Data;
using System.Data.Common;
using System.Transactions;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Sysazo.Incentive.Model;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    /// <summary>
    /// T-SQL as the data layer writes it, run through the Enterprise Library stand-in on the test
    /// database: one test per family of rewrite rules.
    /// </summary>
    public class SqlDialectTests
    {
        readonly Database database = DatabaseFactory.CreateDatabase("incentive");

        object Scalar(string sql, params object[] parameters)
        {
            DbCommand command = database.GetSqlStringCommand(sql);
            for (int i = 0; i < parameters.Length; i += 2)
                database.AddInParameter(command, (string)parameters[i], DbType.Object, parameters[i + 1]);
            return database.ExecuteScalar(command);
        }

        static string Key()
        {
            return "test." + Guid.NewGuid().ToString("N");
        }

        [Fact]
        public void Functions_GiveTSqlResultsAndTypes()
        {
            Assert.Equal(7, Scalar("SELECT ISNULL(NULL, 7)"));
            Assert.Equal(3, Scalar("SELECT DATEPART(month, @Date)", "Date", new DateTime(2020, 3, 4)));
            // DATEDIFF counts the day boundaries crossed, not whole days.
            Assert.Equal(1, Scalar("SELECT DATEDIFF(day, @From, @To)", "From", new DateTime(2020, 1, 1, 23, 59, 0), "To", new DateTime(2020, 1, 2, 0, 1, 0)));
            Assert.Equal(1, Scalar("SELECT CASE WHEN GETUTCDATE() BETWEEN @From AND @To THEN 1 ELSE 0 END", "From", DateTime.UtcNow.AddMinutes(-1), "To", DateTime.UtcNow.AddMinutes(1)));
            Assert.Equal(4.5m, Scalar("SELECT CONVERT(DECIMAL(3,2), 4.499)"));
            using (IDataReader reader = database.ExecuteReader(database.GetSqlStringCommand("SELECT CAST(31 AS TINYINT) AS Mask, COUNT(*) FROM dbo.[User]")))
            {
                Assert.True(reader.Read());
                Assert.Equal(AccessMask.All, (AccessMask)reader.GetByte(0));
                Assert.IsType<int>(reader.GetValue(1));
            }
        }

        [Fact]
        public void Plus_JoinsStringsAndBinaries()
        {
            Assert.Equal("ab", Scalar("SELECT 'a' + CAST(@B AS nvarchar(10))", "B", "b"));
            // A number cast to binary gives its big-endian bytes, which then sort as the numbers do.
            Assert.Equal(new byte[] { 0, 0, 0, 1, 0, 0, 0, 2 }, Scalar("SELECT CAST(CAST(1 AS varbinary(400)) + CAST(2 AS BINARY(4)) AS VARBINARY(400))"));
        }

        [Fact]
        public void Top_TakesTheFirstRowsOfRowNumbersOrder()
        {
            string prefix = Key();
            foreach (string value in new[] { "c", "a", "d", "b" })
                Scalar("INSERT INTO dbo.Setting([Key], Value) VALUES (@Key, @Value)", "Key", prefix + value, "Value", value);

            DbCommand command = database.GetSqlStringCommand(@"WITH PageIndex AS (
  SELECT TOP 3 ROW_NUMBER() OVER (ORDER BY Value DESC) RowNumber, Value
  FROM dbo.Setting
  WHERE [Key] LIKE @Prefix
)
SELECT Value FROM PageIndex WHERE RowNumber > @StartRow;
SELECT COUNT(*) TotalRowCount FROM dbo.Setting WHERE [Key] LIKE @Prefix");
            database.AddInParameter(command, "@Prefix", DbType.String, prefix + "%");
            database.AddInParameter(command, "StartRow", DbType.Int32, 1);
            using (IDataReader reader = database.ExecuteReader(command))
            {
                Assert.True(reader.Read());
                Assert.Equal("c", reader.GetString(0));
                Assert.True(reader.Read());
                Assert.Equal("b", reader.GetString(0));
                Assert.False(reader.Read());
                Assert.True(reader.NextResult() && reader.Read());
                Assert.Equal(4, reader.GetInt32(0));
            }
            Assert.Equal("a", Scalar("SELECT TOP 1 Value FROM dbo.Setting WHERE [Key] LIKE @Prefix ORDER BY Value", "Prefix", prefix + "%"));
        }

        [Fact]
        public void Batch_WithDeclareIfElseAndAssignment_RunsAsOne()
        {
            const string upsert = @"DECLARE @Count int

IF NOT EXISTS(SELECT * FROM dbo.Setting WHERE [Key] = @Key)
    INSERT INTO dbo.Setting([Key], Value) VALUES (@Key, 'inserted')
ELSE
BEGIN
    UPDATE dbo.Setting SET Value = 'updated' WHERE [Key] = @Key
END

SELECT @Count = COUNT(*) FROM dbo.Setting WHERE [Key] = @Key

SELECT @Count";
            string key = Key();
            Assert.Equal(1, Scalar(upsert, "Key", key));
            Assert.Equal("inserted", Scalar("SELECT Value FROM dbo.Setting WHERE [Key] = @Key", "Key", key));
            Assert.Equal(1, Scalar(upsert, "Key", key));
            Assert.Equal("updated", Scalar("SELECT Value FROM dbo.Setting WHERE [Key] = @Key", "Key", key));
        }

        [Fact]
        public void RecursiveCteIntoTempTable_IsReadByTheNextStatements()
        {
            Assert.Equal(5, Scalar(@"WITH Numbers AS (
  SELECT 1 AS N
  UNION ALL
  SELECT N + 1 FROM Numbers WHERE N < 5
)
SELECT N
INTO dbo.#Numbers
FROM Numbers;

SELECT COUNT(*) FROM #Numbers WHERE #Numbers.N > 0
DROP TABLE dbo.#Numbers"));
        }

        [Fact]
        public void UpdateAndDeleteWithFrom_ChangeTheJoinedRows()
        {
            string key = Key();
            Scalar("INSERT INTO dbo.Setting([Key], Value) VALUES (@Key, 'old')", "Key", key);
            DbCommand update = database.GetSqlStringCommand(@"UPDATE dbo.Setting SET Value = 'new'
FROM dbo.Setting JOIN dbo.[User] ON [User].ID = -1
WHERE [Key] = @Key");
            database.AddInParameter(update, "Key", DbType.String, key);
            Assert.Equal(1, database.ExecuteNonQuery(update));
            Assert.Equal("new", Scalar("SELECT Value FROM dbo.Setting WHERE [Key] = @Key", "Key", key));

            DbCommand delete = database.GetSqlStringCommand("DELETE FROM dbo.Setting FROM dbo.Setting WHERE [Key] = @Key");
            database.AddInParameter(delete, "Key", DbType.String, key);
            Assert.Equal(1, database.ExecuteNonQuery(delete));
        }

        [Fact]
        public void ContainsTable_FindsRowsByAllTermsWithKeyAndRank()
        {
            string word = "w" + Guid.NewGuid().ToString("N").Substring(0, 10);
            int both = AddFeed(word + "alpha and beta");
            AddFeed(word + "alpha only");

            DbCommand command = database.GetSqlStringCommand(@"SELECT Feed.ID
FROM dbo.Feed
JOIN CONTAINSTABLE(dbo.Feed, *, @Query, LANGUAGE 0x0) Result ON dbo.Feed.ID = Result.[Key]
ORDER BY Rank DESC");
            database.AddInParameter(command, "Query", DbType.String, "\"" + word + "*\" AND \"beta\"");
            using (IDataReader reader = database.ExecuteReader(command))
            {
                Assert.True(reader.Read());
                Assert.Equal(both, reader.GetInt32(0));
                Assert.False(reader.Read());
            }
            // A term with characters of MariaDB's boolean syntax is searched as a phrase.
            database.SetParameterValue(command, "Query", "\"" + word + "alpha@beta*\"");
            using (IDataReader reader = database.ExecuteReader(command))
                Assert.False(reader.Read());
        }

        int AddFeed(string title)
        {
            DbCommand command = database.GetSqlStringCommand(@"INSERT INTO dbo.Feed (RawXml, FeedUrl, Title, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName)
VALUES ('<rss/>', 'http://example.org/rss', @Title, GETDATE(), -1, 'test', GETUTCDATE(), -1, 'test');
SELECT CONVERT(int, SCOPE_IDENTITY())");
            database.AddInParameter(command, "Title", DbType.String, title);
            return (int)database.ExecuteScalar(command);
        }

        [Fact]
        public void ProcedureAndFullTextCatalogStatements_Run()
        {
            Assert.IsType<string>(Scalar("EXEC dbo.GetVersion"));
            Assert.Equal(0, Convert.ToInt32(Scalar("SELECT OBJECTPROPERTYEX(OBJECT_ID(N'dbo.Content'), 'TableFulltextPopulateStatus') AS TableFulltextPopulateStatus")));
            database.ExecuteNonQuery(database.GetSqlStringCommand("ALTER FULLTEXT CATALOG [Content] REBUILD"));
        }

        [Fact]
        public void Parameters_TakeNullsAndEnums_AndAScopeLeftIncompleteRollsBack()
        {
            string key = Key();
            DbCommand insert = database.GetSqlStringCommand("INSERT INTO dbo.Setting([Key], Value) VALUES (@Key, @Value)");
            database.AddInParameter(insert, "@Key", DbType.String, key);
            database.AddInParameter(insert, "Value", DbType.String);
            using (new TransactionScope())
            {
                database.SetParameterValue(insert, "Value", Space.Blog);
                database.ExecuteNonQuery(insert);
                Assert.Equal("2", Scalar("SELECT Value FROM dbo.Setting WHERE [Key] = @Key", "Key", key));
            }
            Assert.Null(Scalar("SELECT Value FROM dbo.Setting WHERE [Key] = @Key", "Key", key));

            database.SetParameterValue(insert, "@Value", null);
            database.ExecuteNonQuery(insert);
            // A command runs while a reader is open on its own connection.
            using (IDataReader reader = database.ExecuteReader(database.GetSqlStringCommand("SELECT [Key] FROM dbo.Setting")))
            {
                Assert.True(reader.Read());
                Assert.Equal(DBNull.Value, Scalar("SELECT Value FROM dbo.Setting WHERE [Key] = @Key", "Key", key));
            }
        }
    }
}
