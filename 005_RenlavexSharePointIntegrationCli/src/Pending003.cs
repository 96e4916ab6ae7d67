// TEMPORARY, until part 003 (the connector) builds: ListDataUtility.cs holds the real classes and is
// left out of the compile; these refuse. Delete this file and the Compile Remove then.
using System;
using Renlavex.SharePointIntegration.IntegrationService.Entities;

namespace Renlavex.SharePointIntegration.Client
{
  public static class ListDataUtility
  {
    public static ListData CreateListData(Task task) { throw new NotSupportedException("Needs part 003, the connector, which does not build yet"); }
  }

  public static class DocumentLibraryDataUtility
  {
    public static DocumentLibraryData CreateDocumentLibraryData(Task task) { throw new NotSupportedException("Needs part 003, the connector, which does not build yet"); }
  }
}
