/*
 * Mirrors a document library into a local folder. For each node in the task's library data it
 * creates subfolders, skips files over an optional size limit or unchanged since the last run, and
 * downloads the rest by a DOWNLOAD call over one SharePoint connection. Downloaded files get the
 * node's creation and modification times, which lets the next run see them as unchanged. Nodes
 * whose path would resolve outside the folder are skipped.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Renlavex.SharePointIntegration.IntegrationService;
using Renlavex.SharePointIntegration.Client;
using Renlavex.SharePointConnector.Data;
using Renlavex.SharePointIntegration.IntegrationService.Entities;
using System.Data;

namespace Renlavex.SharePointIntegration.Plugins
{
    using System.IO;

    public class LibraryToDisk : DocumentLibraryDataPlugin
    {
        protected override ServicePluginResult ProcessData(Task task, DocumentLibraryData data, List<Parameter> parameters)
        {
            string folderParameter = parameters.Where(p => p.Name.ToLower() == "folder").Select(p => p.Value).FirstOrDefault();
            string fileSizeParameter = parameters.Where(p => p.Name.ToLower() == "maxfilesize").Select(p => p.Value).FirstOrDefault();

            if (string.IsNullOrEmpty(folderParameter))
                return new ServicePluginResult()
                {
                    Message = "Parameter null or empty: folder"
                };

            if (!folderParameter.EndsWith("\\"))
                folderParameter += "\\";

            if (!Directory.Exists(folderParameter))
                return new ServicePluginResult()
                {
                    Message = "The folder does not exist"
                };

            // Zero stands for no size limit, both when maxfilesize is absent and when it is given
            // as 0. A value that is not an integer fails the task before any connection is opened.
            int fileSizeInt = 0;
            if (!string.IsNullOrEmpty(fileSizeParameter) && !int.TryParse(fileSizeParameter, out fileSizeInt))
                return new ServicePluginResult()
                {
                    Message = "Parameter value is incorrect: maxfilesize"
                };

            // One connection is opened and reused for every download; the using block disposes it
            // when all nodes are done or a call throws.
            using (SharePointConnection conn = new SharePointConnection(task.Command.ConnectionString))
            {
                conn.Open();
                foreach (DocumentLibraryNode node in data.Documents)
                {
                    // node.Url is appended to the folder as is, so a Url with .. segments could
                    // point past it. The check resolves the full path and passes over such nodes.
                    if (!IsInsideFolder(folderParameter, folderParameter + node.Url))
                        continue;

                    if (node.ContentType == "Folder")
                        if (!Directory.Exists(folderParameter + node.Url))
                            Directory.CreateDirectory(folderParameter + node.Url);

                    // A file is fetched only when there is no limit or its size is at most the
                    // limit, e.g. maxfilesize 1000 keeps a 1000-byte file and skips a 1001-byte
                    // one.
                    if (node.ContentType != "Folder" && (fileSizeInt == 0 || fileSizeInt >= node.FileSize))
                    {
                        if (File.Exists(folderParameter + node.Url) && File.GetLastWriteTime(folderParameter + node.Url) == node.Modified)
                        {// file has no changes
                            continue;
                        }

                        // Single quotes are doubled so that a list name or URL such as Q3's report
                        // stays inside its quoted literal in the CALL text, as Q3''s report.
                        string listName = task.Command.ListName == null ? null : task.Command.ListName.Replace("'", "''");
                        string procedureUrl = node.ProcedureUrl == null ? null : node.ProcedureUrl.Replace("'", "''");
                        using (SharePointCommand cmd = new SharePointCommand(string.Format("CALL DOWNLOAD('{0}', '{1}')", listName, procedureUrl), conn))
                        {
                            byte[] documentBytes = (byte[])cmd.ExecuteScalar();
                            if (documentBytes != null && documentBytes.Length > 0)
                            {
                                File.WriteAllBytes(folderParameter + node.Url, documentBytes);
                                File.SetCreationTime(folderParameter + node.Url, node.Created);
                                // Setting the write time to node.Modified is what makes the
                                // equality test above skip this file on the next run while the
                                // server copy is unchanged.
                                File.SetLastWriteTime(folderParameter + node.Url, node.Modified);
                            }
                        }
                    }
                }
            }

            return new ServicePluginResult() { Success = true };
        }

        /// <summary>
        /// Both paths are made absolute, and the base gets a trailing separator (the one GetFullPath
        /// returns) so that C:\out does not match C:\outside. The path equal to the base itself also
        /// counts as inside.
        /// </summary>
        private static bool IsInsideFolder(string baseFolder, string path)
        {
            string basePath = Path.GetFullPath(baseFolder);
            if (!basePath.EndsWith(Path.DirectorySeparatorChar.ToString()))
                basePath += Path.DirectorySeparatorChar;
            string fullPath = Path.GetFullPath(path);
            return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
                || string.Equals(fullPath + Path.DirectorySeparatorChar, basePath, StringComparison.OrdinalIgnoreCase);
        }
    }
}
