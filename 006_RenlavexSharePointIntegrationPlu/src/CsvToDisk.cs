/*
 * Writes the task's list data as a semicolon-separated CSV file into a configured local folder, in
 * a configurable text encoding. The folder parameter is required and the folder must already
 * exist. The encoding falls back to ISO-8859-1. The file name comes from the inherited
 * NewFileName, so each run adds a new file rather than replacing one.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Renlavex.SharePointIntegration.IntegrationService;
using Renlavex.SharePointIntegration.IntegrationService.Entities;
using Renlavex.SharePointIntegration.Client;

namespace Renlavex.SharePointIntegration.Plugins
{
    using System.IO;

    public class CsvToDisk : ListDataPlugin
    {
        protected override ServicePluginResult ProcessData(Task task, ListData data, List<Parameter> parameters)
        {
            string folderParameter = parameters.Where(p => p.Name.ToLower() == "folder").Select(p => p.Value).FirstOrDefault();
            string encodingParameter = parameters.Where(p => p.Name.ToLower() == "encoding").Select(p => p.Value).FirstOrDefault();

            if (string.IsNullOrEmpty(folderParameter))
                return new ServicePluginResult()
                {
                    Message = "Parameter null or empty: folder"
                };

            if (string.IsNullOrEmpty(encodingParameter))
                encodingParameter = "ISO-8859-1";
                
            // Appending the backslash lets the folder be joined to the bare file name by plain
            // concatenation, e.g. C:\out becomes C:\out\ before NewFileName adds the time stamp.
            if (!folderParameter.EndsWith("\\"))
                folderParameter += "\\";

            if (!Directory.Exists(folderParameter))
                return new ServicePluginResult()
                {
                    Message = "The folder does not exist"
                };

            string csv = data.CreateCsv(';');
            File.WriteAllText(NewFileName(folderParameter, ".csv"), csv, Encoding.GetEncoding(encodingParameter));

            return new ServicePluginResult() { Success = true };
        }
    }
}
