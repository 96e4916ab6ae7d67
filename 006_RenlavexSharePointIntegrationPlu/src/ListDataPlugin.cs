using System.Collections.Generic;
using System.Linq;
using Renlavex.SharePointIntegration.IntegrationService;
using Renlavex.SharePointIntegration.Client;
using Renlavex.SharePointIntegration.IntegrationService.Entities;

namespace Renlavex.SharePointIntegration.Plugins
{
    public abstract class ListDataPlugin : IServicePlugin
    {
        protected abstract ServicePluginResult ProcessData(Task task, ListData data, List<Parameter> parameters);

        /// <summary>
        /// The list data is disposed when ProcessData returns, so a subclass must not keep it past
        /// that call.
        /// </summary>
        ServicePluginResult IServicePlugin.Execute(Task task)
        {
            using (ListData data = ListDataUtility.CreateListData(task))
            {
                // Parameters are copied to a list once, so each subclass can query them
                // repeatedly.
                return this.ProcessData(task, data, task.Plugin.Parameters.ToList());
            }
        }
    }
}
