/*
 * Represents one document library item as a node for ASP.NET hierarchical data binding, without
 * storing child links. Every node points at a shared flat collection, Source, and relations are
 * rebuilt on demand by comparing URLs. A node's children are the items whose ParentUrl equals its
 * Url, and its parent is an item whose Url equals its ParentUrl. Source must be assigned before
 * any navigation member is used.
 */
using System;
using System.Web.UI;

namespace Renlavex.SharePointIntegration.Client
{
  public class DocumentLibraryNode : IHierarchyData
  {
    #region Property: Source
    internal DocumentLibraryNodeCollection Source { get; set; }
    #endregion

    #region Property: Id
    public int Id { get; set; }
    #endregion

    #region Property: Guid
    public Guid Guid { get; set; }
    #endregion

    #region Property: Name
    public string Name { get; set; }
    #endregion

    #region Property:Url
    public string Url { get; set; }
    #endregion

    #region Property: ParentUrl
    public string ParentUrl { get; set; }
    #endregion

    #region Property: ContentType
    public string ContentType { get; set; }
    #endregion

    #region Property: FileType
    public string FileType { get; set; }
    #endregion

    #region Property: FileSize
    public int FileSize { get; set; }
    #endregion

    #region Property: Created
    public DateTime Created { get; set; }
    #endregion

    #region Property: CreatedBy
    public string CreatedBy { get; set; }
    #endregion

    #region Property: Modified
    public DateTime Modified { get; set; }
    #endregion

    #region Property: ModifiedBy
    public string ModifiedBy { get; set; }
    #endregion

    #region Property: CheckedOutBy
    public string CheckedOutBy { get; set; }
    #endregion

    #region Property: ProcedureUrl
    public string ProcedureUrl { get; set; }
    #endregion

    #region Property: Level
    public int Level { get; set; }
    #endregion

    #region Constructor
    public DocumentLibraryNode() { }
    #endregion

    /// <summary>
    /// Scans all of Source on each call, so cost grows with the collection size. Matches go into a
    /// new collection, which is empty when nothing matches.
    /// </summary>
    public IHierarchicalEnumerable GetChildren()
    {
      var collection = new DocumentLibraryNodeCollection();
      foreach(var item in Source)
      {
        if (item.ParentUrl == this.Url)
          collection.Add(item);
      }
      return collection;
    }

    public IHierarchyData GetParent()
    {
      // Returns the first item whose Url matches, or null for a root node whose ParentUrl matches
      // no Url.
      foreach (var item in Source)
      {
        if (item.Url == ParentUrl)
          return item;
      }
      return null;
    }

    /// <summary>
    /// Uses the same ParentUrl test as GetChildren but stops at the first match instead of building
    /// a collection.
    /// </summary>
    public bool HasChildren
    {
      get
      {
        foreach (var item in Source)
        {
          if (item.ParentUrl == Url)
            return true;
        }
        return false;
      }
    }

    public object Item
    {
      get
      {
        return this;
      }
    }

    public string Path
    {
      get
      {
        return Url;
      }
    }

    public string Type
    {
      get
      {
        return ContentType;
      }
    }

    public override string ToString()
    {
      return Name;
    }
  }
}
