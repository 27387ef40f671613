/*
 * Creates the Enterprise Library Database object, using the database name in the incentive
 * configuration when one is given.
 */
using System;
using Sysazo.Incentive.Configuration;
using Microsoft.Practices.EnterpriseLibrary.Data;

namespace Sysazo.Incentive.Helpers
{
    public static class DatabaseHelper
    {
        /// <summary>
        /// Creates the database.
        /// </summary>
        /// <returns>A SQL database object.</returns>
        public static Database CreateDatabase()
        {
            // The configuration needs both a Database section and a non-empty DefaultDatabase
            // name; otherwise control falls through to the factory default.
            if (IncentiveConfiguration.Current.Database != null && !String.IsNullOrEmpty(IncentiveConfiguration.Current.Database.DefaultDatabase))
                return DatabaseFactory.CreateDatabase(IncentiveConfiguration.Current.Database.DefaultDatabase);

            // The parameterless factory call picks its own configured default database.
            return DatabaseFactory.CreateDatabase();
        }
    }
}
