/*
 * Counts the users that are enabled and have an ID greater than 0, so rows with an ID of 0 or
 * below are left out.
 */
using System;
using System.Data.Common;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Helpers;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Microsoft.Practices.EnterpriseLibrary.Data;

namespace Sysazo.Incentive.Data
{
    class LicenseAccess
    {
        internal static int GetUserCount()
        {

            Database sqlDatabase = DatabaseHelper.CreateDatabase();

            const string sqlCommand = @"SELECT COUNT(*) As UserCount
  FROM dbo.[User]
  WHERE [Enabled] = 1
  AND ID > 0";

            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);

            // COUNT(*) always yields one row, so the result is 0 when no user qualifies.
            int userCount = Convert.ToInt32(sqlDatabase.ExecuteScalar(command));

            return userCount;
        }
    }
}
