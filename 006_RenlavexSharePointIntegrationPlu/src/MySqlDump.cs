/*
 * Writes list data as a MySQL dump script to a file in a configured folder. ProcessData reads
 * folder, database and encoding from the task parameters, builds the SQL text with
 * MySql.CreateMySqlDump and saves it under a name from NewFileName with a .sql extension.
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
	public class MySqlDump : ListDataPlugin
	{
		protected override ServicePluginResult ProcessData(Renlavex.SharePointIntegration.IntegrationService.Entities.Task task, ListData data, List<Parameter> parameters)
		{
			// Parameter names match case-insensitively; a missing parameter yields null, and when
			// a name repeats the first match wins.
			string folder = parameters.Where(p => p.Name.ToLower() == "folder").Select(p => p.Value).FirstOrDefault();
			string database = parameters.Where(p => p.Name.ToLower() == "database").Select(p => p.Value).FirstOrDefault();
			string encoding = parameters.Where(p => p.Name.ToLower() == "encoding").Select(p => p.Value).FirstOrDefault();

			if (String.IsNullOrEmpty(folder))
				return new ServicePluginResult() { Message = "Parameter null or empty: folder" };
			if (String.IsNullOrEmpty(database))
				return new ServicePluginResult() { Message = "Parameter null or empty: database" };

			// Without a given encoding, ISO-8859-1 is used; an unknown name makes
			// Encoding.GetEncoding throw when the file is written.
			if (String.IsNullOrEmpty(encoding))
				encoding = "ISO-8859-1";

			if (!folder.EndsWith(@"\"))
				folder += @"\";

			if (!Directory.Exists(folder))
				return new ServicePluginResult() { Message = "The folder does not exist" };

			string sql = MySql.CreateMySqlDump(database, data);

			File.WriteAllText(NewFileName(folder, ".sql"),
				sql, Encoding.GetEncoding(encoding));


			return new ServicePluginResult() { Success = true };
		}
	}
}
