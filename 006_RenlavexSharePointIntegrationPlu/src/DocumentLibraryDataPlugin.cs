/*
 * Base for plugins that work on a document library: the explicit Execute builds the library data
 * from the task and passes it, with a list of the plugin's parameters, to the subclass's
 * ProcessData.
 */
using System.Collections.Generic;
using System.Linq;
using Renlavex.SharePointIntegration.IntegrationService;
using Renlavex.SharePointIntegration.Client;
using Renlavex.SharePointIntegration.IntegrationService.Entities;

namespace Renlavex.SharePointIntegration.Plugins
{
    public abstract class DocumentLibraryDataPlugin : IServicePlugin
    {
        protected abstract ServicePluginResult ProcessData(Task task, DocumentLibraryData data, List<Parameter> parameters);

        ServicePluginResult IServicePlugin.Execute(Task task)
        {
            return this.ProcessData(task, DocumentLibraryDataUtility.CreateDocumentLibraryData(task), task.Plugin.Parameters.ToList());
        }
    }
}
