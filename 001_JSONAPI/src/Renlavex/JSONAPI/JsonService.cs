/*
 * Exposes the JSON endpoints and runs each request under the caller's own Windows account. Items
 * reads the caller's UPN claim and logs that user on through S4U. While impersonating, it hands
 * one command, or each command of an array, to ExecuteFactory.Execute. GetUser tries the same
 * logon to report the account name, and when that fails it falls back to the WCF caller identity.
 */
using System;
using System.Data;
using System.Linq;
using System.Security.Principal;
using System.Text.RegularExpressions;
using System.Threading;
using Renlavex.JSONAPI.Business;
using Renlavex.JSONAPI.Models;
using Microsoft.IdentityModel.Claims;
using Newtonsoft.Json;
using Microsoft.IdentityModel.WindowsTokenService;
using System.Collections.Generic;
using System.ServiceModel;
using System.ServiceModel.Activation;

namespace Renlavex.JSONAPI
{
    [AspNetCompatibilityRequirements(RequirementsMode = AspNetCompatibilityRequirementsMode.Allowed)]
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.PerCall, IncludeExceptionDetailInFaults = true)]
    public class JsonService : IJsonService
    {
        public string Items(string command)
        {
            // Trimmed text wrapped in [ and ] is treated as an array of commands; anything else
            // must deserialize as a single Command.
            var isArray = Regex.IsMatch(command.Trim(), @"^\[.*?\]$", RegexOptions.Singleline);
            string response = string.Empty;
            var identity = (ClaimsIdentity)Thread.CurrentPrincipal.Identity;
            // The principal must be a ClaimsIdentity carrying a UPN claim; any other identity
            // fails the cast, and a missing claim makes First throw.
            var upn = identity.Claims.First(c => c.ClaimType == "http://schemas.xmlsoap.org/ws/2005/05/identity/claims/upn").Value;
            using (var user = S4UClient.UpnLogon(upn))
            // Every command in the request runs under the caller's Windows account and reverts
            // when this block ends; the logon identity is released with it.
            using (user.Impersonate())
            {
                if (isArray == true)
                {
                    var commandList = JsonConvert.DeserializeObject<List<Command>>(command);
                    var result = commandList.Select(ExecuteFactory.Execute).ToList();
                    // Each result is already JSON text or a digit count, so joining them with
                    // commas gives a JSON array such as [{"List":...},1].
                    response = $"[{string.Join(",", result.ToArray())}]";
                }
                else
                {
                    var commandOne = JsonConvert.DeserializeObject<Command>(command);
                    response = ExecuteFactory.Execute(commandOne);
                }
            }

            return response;
        }

        [OperationBehavior(Impersonation = ImpersonationOption.Allowed)]
        public string GetUser()
        {
            try
            {
                var identity = (ClaimsIdentity)Thread.CurrentPrincipal.Identity;
                var upn = identity.Claims.First(c => c.ClaimType == "http://schemas.xmlsoap.org/ws/2005/05/identity/claims/upn").Value;
                using (var user = S4UClient.UpnLogon(upn))
                using (user.Impersonate())
                {
                    return WindowsIdentity.GetCurrent().Name;
                }
            }
            catch
            {
            }

            // This point is reached only when the S4U path threw; the caller's WCF Windows
            // identity is impersonated only if its level allows acting as that user.
            WindowsImpersonationContext impContext = null;
            ServiceSecurityContext ctx = OperationContext.Current.ServiceSecurityContext;

            try
            {
                if (ctx != null &&
                    (ctx.WindowsIdentity.ImpersonationLevel == TokenImpersonationLevel.Impersonation ||
                    ctx.WindowsIdentity.ImpersonationLevel == TokenImpersonationLevel.Delegation))
                {
                    impContext = OperationContext.Current.ServiceSecurityContext.WindowsIdentity.Impersonate();
                }

                // Name is read before finally undoes the impersonation, so it reports the
                // impersonated account; without impersonation it is whatever account the thread
                // already runs as.
                return WindowsIdentity.GetCurrent().Name;
            }
            catch (Exception)
            {
                return WindowsIdentity.GetCurrent().Name;
            }
            finally
            {
                if (impContext != null)
                {
                    impContext.Dispose();
                }
            }
        }
    }
}
