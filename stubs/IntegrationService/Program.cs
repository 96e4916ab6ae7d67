// Runner standing in for the integration service's host part: builds a task from the command line,
// creates the plugin and executes it once.
using System;
using System.Linq;
using System.Reflection;
using Renlavex.SharePointIntegration.IntegrationService.Entities;

namespace Renlavex.SharePointIntegration.IntegrationService
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            if (args.Length < 3)
            {
                Console.Error.WriteLine("Usage: <plugin type> <connection string> <list name> [name=value ...]");
                return 2;
            }
            // A short name is looked up in the plugins assembly next to this program.
            Type type = Type.GetType(args[0]) ?? Assembly.Load("Renlavex.SharePointIntegration.Plugins")
                .GetType("Renlavex.SharePointIntegration.Plugins." + args[0], true);
            var task = new Task
            {
                Command = new Command { ConnectionString = args[1], ListName = args[2] },
                Plugin = new Plugin
                {
                    Parameters = args.Skip(3).Select(a => a.Split(new[] { '=' }, 2))
                        .Select(p => new Parameter { Name = p[0], Value = p.Length > 1 ? p[1] : "" }).ToList()
                }
            };
            ServicePluginResult result = ((IServicePlugin)Activator.CreateInstance(type)).Execute(task);
            Console.WriteLine("Success: " + result.Success);
            Console.WriteLine("Message: " + result.Message);
            return result.Success ? 0 : 1;
        }
    }
}
