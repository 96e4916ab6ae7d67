using System;

namespace Renlavex.SharePointIntegration.Client
{
  /// <summary>
  /// Description of a SharePoint list, as written and read by RenlavexXml.
  /// </summary>
  public class ListDescription
  {
    public Guid ID { get; set; }
    public string Title { get; set; }
    public string Description { get; set; }
    public DateTime Created { get; set; }
    public DateTime Modified { get; set; }
    public DateTime LastDeleted { get; set; }
    public int ItemCount { get; set; }
    public ListType BaseType { get; set; }
  }
}
