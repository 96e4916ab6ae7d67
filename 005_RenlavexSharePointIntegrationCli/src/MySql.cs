/*
 * Turns a list's rows into a MySQL script held as text. CreateMySqlDump writes the statements in
 * order, quoting every identifier with Name, mapping each column's .NET type through ColumnType
 * and writing each cell with Literal. The column order is read once from the rows table and used
 * both for CREATE TABLE and for every INSERT, so values line up with columns.
 */
using System;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;

namespace Renlavex.SharePointIntegration.Client
{
    public static class MySql
    {
        /// <summary>
        /// A script for the mysql client's standard input: it creates and selects the database
        /// (when one is given; else the client's own is used), recreates the table named after
        /// the list (the rows table without a description) and inserts every row as escaped
        /// literals.
        /// </summary>
        public static string CreateMySqlDump(string database, ListData data)
        {
            // The table is named after the description's title when there is a description with a
            // non-empty title; otherwise it is named after the rows table.
            string table = Name(data.Description != null && !String.IsNullOrEmpty(data.Description.Title) ? data.Description.Title : data.Rows.TableName);
            var columns = data.Rows.Columns.Cast<DataColumn>().ToList();
            var sql = new StringBuilder();
            if (!String.IsNullOrEmpty(database))
                sql.Append("CREATE DATABASE IF NOT EXISTS ").Append(Name(database)).Append(";\n")
                    .Append("USE ").Append(Name(database)).Append(";\n");
            // Dropping the table first lets the script run again: a second run replaces the table
            // and its rows instead of failing at CREATE TABLE.
            sql.Append("DROP TABLE IF EXISTS ").Append(table).Append(";\n");
            sql.Append("CREATE TABLE ").Append(table).Append(" (\n  ")
                .Append(String.Join(",\n  ", columns.Select(c => Name(c.ColumnName) + " " + ColumnType(c.DataType))))
                .Append("\n);\n");
            // The INSERT has no column list, so each value's position must match the CREATE TABLE
            // column order.
            foreach (DataRow row in data.Rows.Rows)
                sql.Append("INSERT INTO ").Append(table).Append(" VALUES (")
                    .Append(String.Join(", ", columns.Select(c => Literal(row[c])))).Append(");\n");
            return sql.ToString();
        }

        private static string Name(string name)
        {
            // A backtick inside a name is doubled; for example, a`b becomes `a``b`.
            return "`" + name.Replace("`", "``") + "`";
        }

        private static string ColumnType(Type type)
        {
            if (type == typeof(Guid)) return "CHAR(36)";
            if (type == typeof(DateTime)) return "DATETIME";
            if (type == typeof(bool)) return "TINYINT(1)";
            if (type == typeof(int)) return "INT";
            if (type == typeof(double)) return "DOUBLE";
            if (type == typeof(byte[])) return "LONGBLOB";
            // Text, and the entries of multi-value fields joined
            return "LONGTEXT";
        }

        private static string Literal(object value)
        {
            // DBNull, which a DataTable holds for empty cells, becomes SQL NULL.
            if (value == null || Convert.IsDBNull(value)) return "NULL";
            if (value is bool) return (bool)value ? "1" : "0";
            if (value is int) return ((int)value).ToString(CultureInfo.InvariantCulture);
            // The invariant culture keeps '.' as the decimal point, and "R" writes a value that
            // reads back as the same double.
            if (value is double) return ((double)value).ToString("R", CultureInfo.InvariantCulture);
            // Bytes become a hex literal; for example, {0x1F, 0xA0} gives X'1FA0'.
            if (value is byte[]) return "X'" + BitConverter.ToString((byte[])value).Replace("-", "") + "'";

            var text = new StringBuilder("'");
            // Any other value, such as a date or Guid, is turned into text by
            // Extensions.FormatValue and quoted. Backslash, quote, NUL, line breaks and Ctrl-Z
            // become MySQL escapes; for example, O'Brien becomes 'O\'Brien'.
            foreach (char c in Extensions.FormatValue(value))
            {
                switch (c)
                {
                    case '\\': text.Append(@"\\"); break;
                    case '\'': text.Append(@"\'"); break;
                    case '\0': text.Append(@"\0"); break;
                    case '\n': text.Append(@"\n"); break;
                    case '\r': text.Append(@"\r"); break;
                    case '\x1a': text.Append(@"\Z"); break;
                    default: text.Append(c); break;
                }
            }
            return text.Append('\'').ToString();
        }
    }
}
