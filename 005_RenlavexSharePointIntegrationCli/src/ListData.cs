/*
 * Wraps a DataSet read from a list, together with its description. The tables named "Schema",
 * "Attachments" and "Rows" are exposed as properties that return null when the DataSet is unset or
 * lacks that table. Disposal follows the standard dispose pattern: Dispose releases the DataSet
 * and suppresses finalization, while the finalizer only clears the description.
 */
using System;
using System.Data;

namespace Renlavex.SharePointIntegration.Client
{
  public class ListData : IDisposable
  {
    #region Property: Content
    protected internal DataSet Content { get; set; }
    #endregion

    #region Property: Description
    public ListDescription Description { get; protected internal set; }
    #endregion

    #region Property: Schema
    public DataTable Schema
    {
      get
      {
        if (Content != null && Content.Tables.Contains("Schema"))
          return Content.Tables["Schema"];
        else
          return null;
      }
    }
    #endregion

    #region Property: Attachments
    public DataTable Attachments
    {
      get
      {
        if (Content != null && Content.Tables.Contains("Attachments"))
          return Content.Tables["Attachments"];
        else
          return null;
      }
    }
    #endregion

    #region Property Rows
    /// <summary>
    /// Return the read data rows
    /// </summary>
    public DataTable Rows
    {
      get
      {
        if (Content != null && Content.Tables.Contains("Rows"))
          return Content.Tables["Rows"];
        else
          return null;
      }
    }
    #endregion

    #region IDisposable

    private bool disposed = false;

    /// <summary>
    /// Does its work once. The DataSet is disposed only on the Dispose path, because during
    /// finalization it may already have been finalized.
    /// </summary>
    void Dispose(bool disposing)
    {
      if (!this.disposed)
      {
        if (disposing)
        {
          if (Content != null)
          {
            Content.Dispose();
            Content = null;
          }
        }
        Description = null;
      }
      disposed = true;
    }

    public void Dispose()
    {
      Dispose(true);
      GC.SuppressFinalize(this);
    }

    ~ListData()
    {
      Dispose(false);
    }
    #endregion
  }
}
