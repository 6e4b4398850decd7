/*
 * Extension helpers for reading SQLite rows through Dapper. ListarAsync runs a query and passes
 * each row, as a column-name dictionary, to the caller's mapping function. The column readers
 * return 0, an empty string or null when a column is absent or holds NULL, so mapping code never
 * tests for DBNull.
 */
using System.Data.Common;
using System.Globalization;
using Dapper;
using Microsoft.Data.Sqlite;

namespace Sfb.Infrastructure.Data
{
    /// <summary>
    /// SQLite has no bool and Dapper's dynamic rows surface INTEGER/TEXT/NULL as whatever
    /// the storage class says. These helpers keep mapping explicit.
    /// </summary>
    internal static class Linhas
    {
        /// <summary>
        /// The query runs buffered and the rows are copied into a list, so the caller gets every
        /// row in memory once this returns.
        /// </summary>
        public static async Task<IReadOnlyList<T>> ListarAsync<T>(
            this SqliteConnection connection,
            string sql,
            Func<IDictionary<string, object?>, T> map,
            object? param = null,
            SqliteTransaction? tx = null,
            CancellationToken ct = default)
        {
            var rows = await connection.QueryAsync(new CommandDefinition(sql, param, transaction: tx, cancellationToken: ct));
            return rows.Cast<IDictionary<string, object?>>().Select(map).ToList();
        }

        /// <summary>
        /// A TEXT value is parsed: "42" gives 42 and "4x" gives 0. Other values, such as the Int64
        /// that SQLite returns for INTEGER, go through Convert, which throws when the value lies
        /// outside the Int32 range.
        /// </summary>
        public static int Int(this IDictionary<string, object?> row, string coluna) =>
            row.TryGetValue(coluna, out var v) && v is not null and not DBNull
                ? v switch
                {
                    string s => int.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, out var i) ? i : 0,
                    _ => Convert.ToInt32(v, CultureInfo.InvariantCulture),
                }
                : 0;

        /// <summary>
        /// Parses with NumberStyles.Float under the invariant culture, so "2.5" gives 2.5, while
        /// "2,5" fails to parse and yields 0.
        /// </summary>
        public static double Real(this IDictionary<string, object?> row, string coluna) =>
            row.TryGetValue(coluna, out var v) && v is not null and not DBNull
                ? v switch
                {
                    string s => double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out var d) ? d : 0,
                    _ => Convert.ToDouble(v, CultureInfo.InvariantCulture),
                }
                : 0d;

        public static string Texto(this IDictionary<string, object?> row, string coluna) =>
            row.TryGetValue(coluna, out var v) && v is not null and not DBNull
                ? Convert.ToString(v, CultureInfo.InvariantCulture) ?? ""
                : "";

        public static string? TextoOuNulo(this IDictionary<string, object?> row, string coluna) =>
            row.TryGetValue(coluna, out var v) && v is not null and not DBNull
                ? Convert.ToString(v, CultureInfo.InvariantCulture)
                : null;
    }
}
