/*
 * Posts the task's list data as XML to a configured URL as a form field, with an optional shared
 * key as a second field. The XML string goes through DeflateCompress and then Base64, so the bytes
 * can travel as a text form value. A WebException from the post becomes a failed result carrying
 * its message; other exceptions are not caught here.
 */
using System;
using Renlavex.SharePointIntegration.IntegrationService;
using Renlavex.SharePointIntegration.IntegrationService.Entities;
using Renlavex.SharePointIntegration.Client;
using System.Linq;
using System.Net;
using System.Collections.Generic;

namespace Renlavex.SharePointIntegration.Plugins
{
    public class RenlavexXmlPush : ListDataPlugin
    {
        protected override ServicePluginResult ProcessData(Task task, ListData data, List<Parameter> parameters)
        {
            string urlParameter = parameters.Where(p => p.Name.ToLower() == "url").Select(p => p.Value).FirstOrDefault();
            string sharedKeyParameter = parameters.Where(p => p.Name.ToLower() == "sharedkey").Select(p => p.Value).FirstOrDefault();

            if (string.IsNullOrEmpty(urlParameter))
                return new ServicePluginResult()
                {
                    Message = "Parameter null or empty: url"
                };

            byte[] xmlData = data.CreateXml().DeflateCompress();

            HTTPPostRequest request = new HTTPPostRequest();
            request.Content.Add("xmldata", Convert.ToBase64String(xmlData));
            // The shared_key field is sent only when a key is configured. It carries the output of
            // MD5() on the key, not the key as given.
            if (!string.IsNullOrEmpty(sharedKeyParameter))
                request.Content.Add("shared_key", sharedKeyParameter.MD5());

            string response = string.Empty;
            try
            {
                response = HTTPPostRequest.PostData(request, urlParameter);
            }
            catch (WebException ex)
            {
                return new ServicePluginResult()
                {
                    Success = false,
                    Message = string.Format("WebException: {0}", ex.Message)
                };
            }

            return new ServicePluginResult() { Success = true };
        }
    }
}
