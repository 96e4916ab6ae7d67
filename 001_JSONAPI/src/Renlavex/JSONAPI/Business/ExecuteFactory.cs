/*
 * Turns a Command into a SharePoint statement and runs it through the connector. Execute calls
 * Statement first, which fills the shared parameter collection while building INSERT and UPDATE
 * text. It then builds the connection string and classifies the finished text with QueryType.
 * Reads go through Helper.ExecuteDataTable and Rows; everything else goes through ExecuteNonQuery
 * on a connection that Execute opens and binds.
 */
using System.Collections.Generic;
using System.Linq;
using System.Data;
using Renlavex.JSONAPI.Models;
using Renlavex.SharePointConnector;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Configuration;
using System.Data.Common;
using System.Globalization;
using Renlavex.SharePointConnector.Data;

namespace Renlavex.JSONAPI.Business
{
    public class ExecuteFactory
    {
        /// <summary>
        /// Each element of a Fields array is read as a JSON object, and only its first property
        /// counts, giving the column name and the value as text; an empty object makes First throw.
        /// </summary>
        private static Func<JToken, string> KeyExtractor = field => field.Cast<KeyValuePair<string, JToken>>().First().Key;
        private static Func<JToken, string> ValueExtractor = field => field.Cast<KeyValuePair<string, JToken>>().First().Value.ToString();
        private static Func<JToken, string> NestedKeyExtractor = field => field.Cast<KeyValuePair<string, JToken>>().First().Key;
        private static Func<JToken, string> NestedValueExtractor = field => field.Cast<KeyValuePair<string, JToken>>().First().Value.ToString();

        /// <summary>
        /// Runs one command through the connector: a query gives its rows as
        /// {"List":{"Content":{"Row":[...]}}}, any other statement the count it affected.
        /// </summary>
        public static string Execute(Command command)
        {
            var parameters = new SharePointParameterCollection();
            var query = Statement(command, parameters);
            var connectionString = ConnectionString(command);
            // The type comes from the built text rather than from command.Type, so raw Sql is
            // classified by its own first word.
            var type = query.QueryType();

            if (type == Models.CommandType.SELECT || type == Models.CommandType.SHOW || type == Models.CommandType.CALL)
            {
                return Rows(Helper.ExecuteDataTable(query, connectionString, parameters));
            }

            using (var connection = new SharePointConnection(connectionString))
            using (var sharePointCommand = new SharePointCommand(query, connection))
            {
                connection.Open();
                foreach (SharePointParameter parameter in parameters)
                    sharePointCommand.Parameters.Add(parameter);
                return sharePointCommand.ExecuteNonQuery().ToString(CultureInfo.InvariantCulture);
            }
        }

        /// <summary>
        /// Sql runs as given. Otherwise the statement is built from Type and List; Where and Order
        /// are SQL and go in as sent, while INSERT and UPDATE values are bound as parameters.
        /// </summary>
        internal static string Statement(Command command, SharePointParameterCollection parameters)
        {
            if (!string.IsNullOrEmpty(command.Sql))
                return command.Sql;

            var where = string.IsNullOrEmpty(command.Where) ? string.Empty : " WHERE " + command.Where;
            var fields = command.Fields as JArray;
            var names = fields == null ? new List<string>() : fields.Select(KeyExtractor).ToList();
            // Placeholders follow field order: Fields [{"Title":"A"},{"Status":"Open"}] gives
            // names Title and Status, and parameters @p0="A" and @p1="Open".
            var values = names.Select((name, i) => "@p" + i).ToList();
            if (fields != null)
            {
                for (var i = 0; i < fields.Count; i++)
                    parameters.Add(values[i], ValueExtractor(fields[i]));
            }

            // QueryType trims and upper-cases Type, so its case and leading spaces do not matter;
            // a word it does not recognise gives null, which lands in default.
            switch (command.Type.QueryType())
            {
                case Models.CommandType.SELECT:
                    // For SELECT, Fields is a column-list string, and an array, null or empty
                    // value gives *; Fields "Title, ID", List Tasks and Where "ID > 3" build
                    // SELECT Title, ID FROM Tasks WHERE ID > 3.
                    var fieldList = command.Fields as string;
                    var sql = $"SELECT {(string.IsNullOrEmpty(fieldList) ? "*" : fieldList)} FROM {command.List}{where}";
                    if (!string.IsNullOrEmpty(command.Order))
                        sql += " ORDER BY " + command.Order;
                    if (!string.IsNullOrEmpty(command.Limit))
                        sql += " LIMIT " + int.Parse(command.Limit, CultureInfo.InvariantCulture);
                    return sql;
                case Models.CommandType.INSERT:
                    // With the example fields this gives INSERT INTO Tasks (Title, Status) VALUES
                    // (@p0, @p1); UPDATE pairs them the same way as Title = @p0, Status = @p1.
                    return $"INSERT INTO {command.List} ({string.Join(", ", names)}) VALUES ({string.Join(", ", values)})";
                case Models.CommandType.UPDATE:
                    return $"UPDATE {command.List} SET {string.Join(", ", names.Select((name, i) => name + " = " + values[i]))}{where}";
                case Models.CommandType.DELETE:
                    return $"DELETE FROM {command.List} WHERE {command.Where}";
                default:
                    // SHOW, CALL, USE and unrecognised types are not built here and can only run
                    // when sent as Sql.
                    throw new NotSupportedException(command.Type);
            }
        }

        /// <summary>
        /// The command's own connection string, or the configured "SharePoint" one; SitePath names
        /// the site as the connection's Database.
        /// </summary>
        internal static string ConnectionString(Command command)
        {
            var builder = new DbConnectionStringBuilder
            {
                ConnectionString = command.Connection ?? ConfigurationManager.ConnectionStrings["SharePoint"].ConnectionString
            };
            if (!string.IsNullOrEmpty(command.SitePath))
                builder["Database"] = command.SitePath;
            return builder.ConnectionString;
        }

        internal static string Rows(DataTable table)
        {
            // Each row becomes a map from column name to value; DataTable column names are unique,
            // so ToDictionary meets no duplicate key, and the rows are enumerated only during
            // serialisation.
            var rows = table.Rows.Cast<DataRow>()
                .Select(row => table.Columns.Cast<DataColumn>().ToDictionary(column => column.ColumnName, column => row[column]));
            return JsonConvert.SerializeObject(new { List = new { Content = new { Row = rows } } });
        }
    }
}
