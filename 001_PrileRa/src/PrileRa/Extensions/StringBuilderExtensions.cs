using System.Text;
using System.Text.RegularExpressions;

namespace PrileRa.Extensions
{
    public static class StringBuilderExtensions
    {
        /// <summary>
        /// Adds the condition as a WHERE line, or as an AND line once the builder holds a WHERE.
        /// </summary>
        public static StringBuilder AppendWhere(this StringBuilder sql, string condition)
        {
            bool hasWhere = Regex.IsMatch(sql.ToString(), @"\bWHERE\b", RegexOptions.IgnoreCase);
            return sql.AppendLine((hasWhere ? "AND " : "WHERE ") + condition);
        }

        public static StringBuilder AppendWhereIf(this StringBuilder sql, bool flag, string condition)
        {
            return flag ? sql.AppendWhere(condition) : sql;
        }
    }
}
