using System;
using System.Collections.Generic;
using System.IO;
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

        /// <summary>
        /// A new file in the folder named by the local time to the second, e.g. 20240105143000.xml.
        /// A name that an earlier run in the same second already wrote gets a counter, e.g.
        /// 20240105143000_1.xml, so no export overwrites another.
        /// </summary>
        protected static string NewFileName(string folder, string extension)
        {
            string name = folder + DateTime.Now.ToString("yyyyMMddHHmmss");
            string file = name + extension;
            for (int i = 1; File.Exists(file); i++)
                file = name + "_" + i + extension;
            return file;
        }
    }
}
