/*
 * Writes the task's list data as a UTF-8 XML file into an existing local folder, named by the
 * inherited NewFileName so each run adds a new file. A missing folder parameter, or a folder that
 * does not exist, ends the task with a message and writes nothing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Renlavex.SharePointIntegration.IntegrationService;
using Renlavex.SharePointIntegration.Client;
using Renlavex.SharePointIntegration.IntegrationService.Entities;

namespace Renlavex.SharePointIntegration.Plugins
{
    using System.IO;

    public class RenlavexXmlToDisk : ListDataPlugin
    {
        protected override ServicePluginResult ProcessData(Task task, ListData data, List<Parameter> parameters)
        {
            string folderParameter = parameters.Where(p => p.Name.ToLower() == "folder").Select(p => p.Value).FirstOrDefault();

            if (string.IsNullOrEmpty(folderParameter))
                return new ServicePluginResult()
                {
                    Message = "Parameter null or empty: folder"
                };

            // The trailing backslash is needed because NewFileName joins the folder and the name
            // by plain concatenation.
            if (!folderParameter.EndsWith("\\"))
                folderParameter += "\\";

            if (!Directory.Exists(folderParameter))
                return new ServicePluginResult()
                {
                    Message = "The folder does not exist"
                };

            string xml = data.CreateXml();
            File.WriteAllText(NewFileName(folderParameter, ".xml"), xml, System.Text.Encoding.UTF8);

            return new ServicePluginResult() { Success = true };
        }
    }
}
