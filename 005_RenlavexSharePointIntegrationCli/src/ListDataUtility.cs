using System;
using System.Data;
using System.Linq;
using Renlavex.SharePointConnector.Data;
using Renlavex.SharePointIntegration.IntegrationService.Entities;

namespace Renlavex.SharePointIntegration.Client
{
  /// <summary>
  /// Reads a task's list through the SharePoint connector: its description, schema and rows.
  /// </summary>
  public static class ListDataUtility
  {
    public static ListData CreateListData(Task task)
    {
      return CreateListData(task, "SELECT * FROM " + ListName(task));
    }

    /// <summary>
    /// The description is the SHOW TABLES row whose Title is the list name (none when no row
    /// matches), the schema is SHOW FIELDS and the rows are what the select returns.
    /// </summary>
    internal static ListData CreateListData(Task task, string select)
    {
      var result = new ListData { Content = new DataSet("Content") };
      using (var conn = new SharePointConnection(task.Command.ConnectionString))
      {
        conn.Open();
        DataRow list = Fetch(conn, "SHOW TABLES", "Tables").AsEnumerable()
          .FirstOrDefault(r => String.Equals(Convert.ToString(r["Title"]), task.Command.ListName, StringComparison.OrdinalIgnoreCase));
        if (list != null)
          result.Description = new ListDescription
          {
            ID = new Guid(Convert.ToString(list["ID"])),
            Title = Convert.ToString(list["Title"]),
            Description = Convert.ToString(list["Description"]),
            Created = Convert.ToDateTime(list["Created"]),
            Modified = Convert.ToDateTime(list["Modified"]),
            LastDeleted = Convert.ToDateTime(list["LastDeleted"]),
            ItemCount = Convert.ToInt32(list["ItemCount"]),
            // A number or a ListType name
            BaseType = (ListType)Enum.Parse(typeof(ListType), Convert.ToString(list["BaseType"]))
          };
        result.Content.Tables.Add(Fetch(conn, "SHOW FIELDS FROM " + ListName(task), "Schema"));
        result.Content.Tables.Add(Fetch(conn, select, "Rows"));
      }
      return result;
    }

    /// <summary>
    /// The list name as a bracketed identifier; a closing bracket in it is doubled.
    /// </summary>
    internal static string ListName(Task task)
    {
      return "[" + task.Command.ListName.Replace("]", "]]") + "]";
    }

    private static DataTable Fetch(SharePointConnection conn, string sql, string tableName)
    {
      var table = new DataTable(tableName);
      using (var cmd = new SharePointCommand(sql, conn))
      using (var adapter = new SharePointDataAdapter(cmd))
        adapter.Fill(table);
      return table;
    }
  }

  public static class DocumentLibraryDataUtility
  {
    /// <summary>
    /// Selects the fields DocumentLibraryData reads, by their internal names.
    /// </summary>
    public static DocumentLibraryData CreateDocumentLibraryData(Task task)
    {
      using (ListData data = ListDataUtility.CreateListData(task, "SELECT ServerUrl, ContentType, BaseName, ID, GUID, Created, Modified, File_x0020_Type, Created_x0020_By, Modified_x0020_By, CheckoutUser, FileSizeDisplay FROM " + ListDataUtility.ListName(task)))
        return DocumentLibraryData.CreateDocumentLibraryData(data);
    }
  }
}
