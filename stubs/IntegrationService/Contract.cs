// Stand-in for the integration service (not in this repository) that loads the plugins of part 006:
// its contract as the plugins and the client library call it, and the two helpers they use.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;

namespace Renlavex.SharePointIntegration.IntegrationService
{
    public interface IServicePlugin
    {
        ServicePluginResult Execute(Entities.Task task);
    }

    public class ServicePluginResult
    {
        public bool Success { get; set; }
        public string Message { get; set; }
    }

    public static class Utilities
    {
        /// <summary>
        /// Runs the executable with the bytes on its standard input; returns the error text, or
        /// an empty string when it exits with code 0 within the timeout.
        /// </summary>
        public static string ExecuteProcess(string fileName, string arguments, int timeout, byte[] input)
        {
            var info = new ProcessStartInfo(fileName, arguments)
            {
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
                RedirectStandardError = true
            };
            using (Process process = Process.Start(info))
            {
                var error = process.StandardError.ReadToEndAsync();
                process.StandardOutput.ReadToEndAsync();
                try
                {
                    process.StandardInput.BaseStream.Write(input, 0, input.Length);
                    process.StandardInput.Close();
                }
                catch (IOException)
                {
                    // The process stopped reading, e.g. it failed first; its exit code and
                    // error text tell why.
                }
                if (!process.WaitForExit(timeout))
                {
                    process.Kill();
                    return "The process did not exit within " + timeout + " ms";
                }
                process.WaitForExit();
                if (process.ExitCode == 0)
                    return string.Empty;
                string text = error.Result.Trim();
                return text.Length > 0 ? text : "Exit code " + process.ExitCode;
            }
        }

        /// <summary>
        /// Uploads the bytes to the ftp:// URL; returns the server's status text, or the error.
        /// </summary>
        public static string FtpUploadFile(string url, byte[] data, string userName, string password)
        {
            try
            {
                var request = (FtpWebRequest)WebRequest.Create(url);
                request.Method = WebRequestMethods.Ftp.UploadFile;
                request.Credentials = new NetworkCredential(userName, password);
                using (Stream stream = request.GetRequestStream())
                    stream.Write(data, 0, data.Length);
                using (var response = (FtpWebResponse)request.GetResponse())
                    return response.StatusDescription;
            }
            catch (WebException ex)
            {
                return ex.Message;
            }
        }
    }
}

namespace Renlavex.SharePointIntegration.IntegrationService.Entities
{
    public class Task
    {
        public Command Command { get; set; }
        public Plugin Plugin { get; set; }
    }

    public class Command
    {
        public string ConnectionString { get; set; }
        public string ListName { get; set; }
    }

    public class Plugin
    {
        public IEnumerable<Parameter> Parameters { get; set; }
    }

    public class Parameter
    {
        public string Name { get; set; }
        public string Value { get; set; }
    }
}
