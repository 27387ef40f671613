/*
 * Builds the text of a SQL WHERE clause from a list of condition strings.
 */
using System.Collections.Generic;
using System.Linq;

namespace Sysazo.Incentive.Extensions
{
    public static class ListExtensions
    {
        internal static string ToWhereClause(this IList<string> conditions)
        {
            // Null and empty lists give an empty string, so callers can append the result
            // unconditionally.
            if (conditions == null || conditions.Count == 0)
                return string.Empty;

            // Example: ["a = 1", "b = 2"] gives "WHERE a = 1", a CRLF, then "AND b = 2".
            return "WHERE " + string.Join("\r\nAND ", conditions.ToArray());
        }
    }
}
