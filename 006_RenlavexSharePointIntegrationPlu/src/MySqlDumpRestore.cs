/*
 * Feeds a MySQL dump of list data to the mysql.exe command-line client so a MySQL server runs it.
 * ProcessData checks the client path and connection parameters, builds the SQL with
 * MySql.CreateMySqlDump, and hands the encoded bytes to Utilities.ExecuteProcess along with the
 * command line. A non-empty string returned from that call is reported as the failure message.
 * QuoteArgument wraps each connection value so Windows command-line parsing reads it as a single
 * argument.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using Renlavex.SharePointIntegration.IntegrationService.Entities;
using Renlavex.SharePointIntegration.Client;
using Renlavex.SharePointIntegration.IntegrationService;


namespace Renlavex.SharePointIntegration.Plugins
{
	public class MySqlDumpRestore : ListDataPlugin
	{
		protected override ServicePluginResult ProcessData(Renlavex.SharePointIntegration.IntegrationService.Entities.Task task, ListData data, List<Parameter> parameters)
		{
			string database = parameters.Where(p => p.Name.ToLower() == "database").Select(p => p.Value).FirstOrDefault();
			string mysqlbin = parameters.Where(p => p.Name.ToLower() == "mysqlbin").Select(p => p.Value).FirstOrDefault();
			string hostname = parameters.Where(p => p.Name.ToLower() == "hostname").Select(p => p.Value).FirstOrDefault();
			string username = parameters.Where(p => p.Name.ToLower() == "username").Select(p => p.Value).FirstOrDefault();
			string password = parameters.Where(p => p.Name.ToLower() == "password").Select(p => p.Value).FirstOrDefault();
			string encoding = parameters.Where(p => p.Name.ToLower() == "encoding").Select(p => p.Value).FirstOrDefault();


			if (String.IsNullOrEmpty(mysqlbin))
				return new ServicePluginResult() { Message = "Parameter null or empty: mysqlbin" };
			if (String.IsNullOrEmpty(hostname))
				return new ServicePluginResult() { Message = "Parameter null or empty: hostname" };
			if (String.IsNullOrEmpty(username))
				return new ServicePluginResult() { Message = "Parameter null or empty: username" };
			if (String.IsNullOrEmpty(password))
				return new ServicePluginResult() { Message = "Parameter null or empty: password" };

			if (String.IsNullOrEmpty(encoding))
				encoding = "ISO-8859-1";

			if (!mysqlbin.EndsWith(@"\"))
				mysqlbin += @"\";

			// The client is looked up after the trailing backslash is added, so C:\mysql\bin
			// becomes C:\mysql\bin\mysql.exe.
			if (!File.Exists(mysqlbin + @"mysql.exe"))
				return new ServicePluginResult() { Message = "The mysql.exe executable does not exist" };

			string sql = MySql.CreateMySqlDump(database, data);

			string error = Utilities.ExecuteProcess(mysqlbin + @"mysql.exe", "--host=" + QuoteArgument(hostname) + " --user=" + QuoteArgument(username) + " --password=" + QuoteArgument(password), 20000, Encoding.GetEncoding(encoding).GetBytes(sql));

			if (!String.IsNullOrEmpty(error))
				return new ServicePluginResult() { Success = false, Message = error };


			return new ServicePluginResult() { Success = true };
		}

		/// <summary>
		/// Follows the Windows argument-quoting rule: backslashes are counted and doubled only when
		/// they come before a quote or the closing quote. Example: a\"b becomes "a\\\"b", and
		/// C:\dir\ becomes "C:\dir\\".
		/// </summary>
		private static string QuoteArgument(string value)
		{
			StringBuilder quoted = new StringBuilder("\"");
			int backslashes = 0;
			foreach (char c in value)
			{
				if (c == '\\')
				{
					backslashes++;
				}
				else if (c == '"')
				{
					quoted.Append('\\', backslashes * 2 + 1);
					quoted.Append('"');
					backslashes = 0;
				}
				else
				{
					quoted.Append('\\', backslashes);
					quoted.Append(c);
					backslashes = 0;
				}
			}
			// Trailing backslashes are doubled so the closing quote is not read as escaped.
			quoted.Append('\\', backslashes * 2);
			quoted.Append('"');
			return quoted.ToString();
		}
	}
}
