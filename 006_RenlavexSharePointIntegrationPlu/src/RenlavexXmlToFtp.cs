/*
 * Uploads the task's list data as UTF-8 XML to an FTP server through Utilities.FtpUploadFile.
 * Host, user name and password are required; port and remote folder are optional. The target name
 * is built from the local time to the second. The text returned by the upload helper becomes the
 * message of a successful result.
 */
using System.Text;
using Renlavex.SharePointIntegration.Client;
using System;
using Renlavex.SharePointIntegration.IntegrationService;
using Renlavex.SharePointIntegration.IntegrationService.Entities;
using System.Collections.Generic;
using System.Linq;

namespace Renlavex.SharePointIntegration.Plugins
{
    public class RenlavexXmlToFtp : ListDataPlugin
    {
        protected override ServicePluginResult ProcessData(Task task, ListData data,List<Parameter> parameters)
        {
            string hostnameParameter = parameters.Where(p => p.Name.ToLower() == "hostname").Select(p => p.Value).FirstOrDefault();
            string usernameParameter = parameters.Where(p => p.Name.ToLower() == "username").Select(p => p.Value).FirstOrDefault();
            string passwordParameter = parameters.Where(p => p.Name.ToLower() == "password").Select(p => p.Value).FirstOrDefault();
            string portParameter = parameters.Where(p => p.Name.ToLower() == "port").Select(p => p.Value).FirstOrDefault();
            string folderParameter = parameters.Where(p => p.Name.ToLower() == "folder").Select(p => p.Value).FirstOrDefault();

            if (string.IsNullOrEmpty(hostnameParameter))
                return new ServicePluginResult()
                {
                    Message = "Parameter null or empty: hostname"
                };

            if (string.IsNullOrEmpty(usernameParameter))
                return new ServicePluginResult()
                {
                    Message = "Parameter null or empty: username"
                };

            if (string.IsNullOrEmpty(passwordParameter))
                return new ServicePluginResult()
                {
                    Message = "Parameter null or empty: password"
                };

            // With no port given, the URL uses 21, the usual FTP control port.
            if (string.IsNullOrEmpty(portParameter))
                portParameter = "21";

            string ftpFileName = "ftp://" + hostnameParameter + ":" + portParameter + (!string.IsNullOrEmpty(folderParameter) ? ("/" + folderParameter.Trim('/') + "/") : "/") + DateTime.Now.ToString("yyyyMMddHHmmss") + ".xml";
            string xml = data.CreateXml();

            // The bytes are UTF-8 with no byte order mark, since Encoding.UTF8.GetBytes does not
            // prepend one.
            byte[] bytes = Encoding.UTF8.GetBytes(xml);

            string result = Utilities.FtpUploadFile(ftpFileName, bytes, usernameParameter, passwordParameter);
            return new ServicePluginResult()
                   {
                       Success = true,
                       Message = result
                   };
        }
    }
}
