using System;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Xml;
using System.Web;
using System.IO;
using System.IO.Compression;
using System.Security.Cryptography;

namespace Renlavex.SharePointIntegration.Client
{
    public static class Extensions
    {
        /// <summary>
        /// Writes with the StreamWriter default encoding, UTF-8 without a byte order mark.
        /// </summary>
        public static byte[] DeflateCompress(this string data)
        {
            using (MemoryStream outStream = new MemoryStream())
            {
                using (DeflateStream deflateStream = new DeflateStream(outStream, CompressionMode.Compress))
                {
                    using (StreamWriter writer = new StreamWriter(deflateStream))
                    {
                        writer.Write(data);
                    }
                }

                // ToArray runs after the writer and deflate stream are disposed, so the compressed
                // tail is flushed; reading inside the inner using would return truncated data.
                return outStream.ToArray();
            }
        }

        public static string DeflateDecompress(this byte[] data)
        {
            using (MemoryStream memStream = new MemoryStream(data))
            {
                using (DeflateStream zipStream = new DeflateStream(memStream, CompressionMode.Decompress))
                {
                    // Reads with UTF-8 detection by default, matching DeflateCompress output.
                    using (StreamReader reader = new StreamReader(zipStream))
                    {
                        return reader.ReadToEnd();
                    }
                }
            }
        }

        public static string MD5(this string value)
        {
            MD5CryptoServiceProvider md5 = new MD5CryptoServiceProvider();

            // Hashes the UTF-8 bytes, so the same text gives the same hash on any machine.
            byte[] hash = md5.ComputeHash(Encoding.UTF8.GetBytes(value));

            string md5Result = "";
            // Each byte becomes two lowercase hex digits, giving 32 characters in all.
            foreach (byte b in hash)
                md5Result += b.ToString("x2");

            return md5Result;
        }

        /// <summary>
        /// One header line of column names, then one line per row, lines ending in CR LF. A field
        /// holding the separator, a quote or a line break is quoted, its quotes doubled.
        /// </summary>
        public static string CreateCsv(this ListData data, char separator)
        {
            var columns = data.Rows.Columns.Cast<DataColumn>().ToList();
            var csv = new StringBuilder();
            csv.Append(string.Join(separator.ToString(), columns.Select(c => CsvField(c.ColumnName, separator)))).Append("\r\n");
            foreach (DataRow row in data.Rows.Rows)
                csv.Append(string.Join(separator.ToString(), columns.Select(c => CsvField(FormatValue(row[c]), separator)))).Append("\r\n");
            return csv.ToString();
        }

        private static string CsvField(string value, char separator)
        {
            if (value.IndexOfAny(new[] { separator, '"', '\r', '\n' }) < 0)
                return value;
            return "\"" + value.Replace("\"", "\"\"") + "\"";
        }

        /// <summary>
        /// A cell as text: null is empty, dates as in the XML rows, binary data in Base64, the
        /// entries of an array joined with ", ", numbers in the invariant culture.
        /// </summary>
        internal static string FormatValue(object value)
        {
            if (value is DateTime)
                return ((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss");
            if (value is byte[])
                return Convert.ToBase64String((byte[])value);
            if (value is Array)
                return string.Join(", ", ((Array)value).Cast<object>());
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        internal static string XmlDecodeName(this XmlNode node)
        {
            // Turns escapes such as _x0020_ in the node name back into the characters they encode.
            return XmlConvert.DecodeName(node.Name);
        }
    }
}
