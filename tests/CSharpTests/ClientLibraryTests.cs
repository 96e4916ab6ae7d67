/*
 * Exercises the client library with no server involved. List data is built in memory, written with
 * CreateXml and read back with ReadXml, turned into a document library tree, and checked through
 * the deflate and MD5 string helpers. GivenListData lets tests set Content and Description
 * directly. RowsOnly wraps a rows table in a DataSet named Content, and tests add Attachments or
 * Schema tables to that set to change what CreateXml writes.
 */
using System;
using System.Data;
using System.Linq;
using Renlavex.SharePointIntegration.Client;
using Xunit;

namespace CSharpTests
{
  /// <summary>ListData whose content a test supplies (Content has a protected internal setter).</summary>
  public class GivenListData : ListData
  {
    /// <summary>
    /// Deriving from ListData is what lets this assembly reach the protected internal Content
    /// setter; the description may be null.
    /// </summary>
    public GivenListData(DataSet content, ListDescription description)
    {
      Content = content;
      Description = description;
    }
  }

  public class ClientLibraryTests
  {
    /// <summary>
    /// The table keeps the name the caller gave it; the set is named Content.
    /// </summary>
    static DataSet RowsOnly(DataTable rows)
    {
      var ds = new DataSet("Content");
      ds.Tables.Add(rows);
      return ds;
    }

    [Fact]
    public void ListXmlRoundTripKeepsDescriptionColumnsAndValues()
    {
      // One column per kind of value the format must carry: int, text with a space in its name,
      // DateTime, double, bool, string and int arrays, and Guid.
      var rows = new DataTable("Rows");
      rows.Columns.Add("ID", typeof(int));
      rows.Columns.Add("File Type", typeof(string));
      rows.Columns.Add("Created", typeof(DateTime));
      rows.Columns.Add("Price", typeof(double));
      rows.Columns.Add("Done", typeof(bool));
      rows.Columns.Add("Tags", typeof(string[]));
      rows.Columns.Add("Refs", typeof(int[]));
      rows.Columns.Add("UniqueId", typeof(Guid));
      var id = Guid.NewGuid();
      rows.Rows.Add(7, "docx", new DateTime(2024, 2, 3, 4, 5, 6), 1.5, true, new[] { "a", "b" }, new[] { 1, 2 }, id);
      // The second row leaves File Type as DBNull to check that nulls survive the round trip. Both
      // rows share one Guid, which is allowed because the column has no unique constraint.
      rows.Rows.Add(8, DBNull.Value, new DateTime(2024, 2, 4), 2.25, false, new[] { "c" }, new[] { 3 }, id);
      var description = new ListDescription
      {
        ID = Guid.NewGuid(), Title = "Tasks", Description = "All tasks",
        Created = new DateTime(2024, 1, 1, 10, 0, 0, DateTimeKind.Utc),
        Modified = new DateTime(2024, 1, 2, 10, 0, 0, DateTimeKind.Utc),
        LastDeleted = new DateTime(2024, 1, 3, 10, 0, 0, DateTimeKind.Utc),
        ItemCount = 2, BaseType = ListType.GenericList
      };

      // The first row has an attachment, written inside its row.
      var content = RowsOnly(rows);
      // The relation ties Attachments.ItemID to Rows.ID, and that link is what makes CreateXml
      // write attachment rows as part of row 7, seen as <AttachmentRows> in the output.
      var attachments = content.Tables.Add("Attachments");
      attachments.Columns.Add("ItemID", typeof(int));
      attachments.Columns.Add("Name", typeof(string));
      attachments.Rows.Add(7, "spec.pdf");
      content.Relations.Add("Attachments", rows.Columns["ID"], attachments.Columns["ItemID"]);

      var xml = RenlavexXml.CreateXml(new GivenListData(content, description), true);
      // Column names are XML-encoded, so the space in "File Type" becomes _x0020_.
      Assert.Contains("<File_x0020_Type>", xml);
      Assert.Contains("<AttachmentRows>", xml);
      var read = RenlavexXml.ReadXml(xml);

      Assert.Equal(description.ID, read.Description.ID);
      Assert.Equal("Tasks", read.Description.Title);
      Assert.Equal("All tasks", read.Description.Description);
      // The read value is turned to UTC before comparing, so only the instant has to match, not
      // the DateTimeKind.
      Assert.Equal(description.Modified, read.Description.Modified.ToUniversalTime());
      Assert.Equal(2, read.Description.ItemCount);
      Assert.Equal(ListType.GenericList, read.Description.BaseType);
      // No Schema table was in the set, so none is read back.
      Assert.Null(read.Schema);
      // Names and CLR types must match column by column and in order, so the XML must carry each
      // column's type, array types included.
      Assert.Equal(rows.Columns.Cast<DataColumn>().Select(c => c.ColumnName + c.DataType),
                   read.Rows.Columns.Cast<DataColumn>().Select(c => c.ColumnName + c.DataType));
      Assert.Equal(2, read.Rows.Rows.Count);
      var first = read.Rows.Rows[0];
      Assert.Equal(7, first["ID"]);
      Assert.Equal("docx", first["File Type"]);
      Assert.Equal(new DateTime(2024, 2, 3, 4, 5, 6), first["Created"]);
      Assert.Equal(1.5, first["Price"]);
      Assert.Equal(true, first["Done"]);
      Assert.Equal(new[] { "a", "b" }, (string[])first["Tags"]);
      Assert.Equal(new[] { 1, 2 }, (int[])first["Refs"]);
      Assert.Equal(id, first["UniqueId"]);
      // An empty value reads back as DBNull, not as an empty string.
      Assert.True(Convert.IsDBNull(read.Rows.Rows[1]["File Type"]));
    }

    [Fact]
    public void ListXmlWritesOnlyVisibleSchemaFieldsAndReadsTheSchemaBack()
    {
      var rows = new DataTable("Rows");
      rows.Columns.Add("Title", typeof(string));
      rows.Columns.Add("Secret", typeof(string));
      rows.Rows.Add("first", "hidden");
      // A Schema table lists one row per field with its flags; VisibleInView is true for Title and
      // false for Secret.
      var schema = new DataTable("Schema");
      schema.Columns.Add("Name", typeof(string));
      schema.Columns.Add("DecodedName", typeof(string));
      schema.Columns.Add("VisibleInView", typeof(bool));
      schema.Columns.Add("ID", typeof(Guid));
      schema.Columns.Add("DisplayName", typeof(string));
      schema.Columns.Add("Type", typeof(string));
      foreach (var flag in new[] { "Required", "ReadOnly", "PrimaryKey", "Percentage", "RichText", "AppendOnly", "FillInChoice", "HTMLEncode", "Mult", "Filterable", "Sortable" })
        schema.Columns.Add(flag, typeof(bool));
      schema.Rows.Add("Title", "Title", true, Guid.NewGuid(), "Title", "Text", true, false, false, false, false, false, false, false, false, true, true);
      schema.Rows.Add("Secret", "Secret", false, Guid.NewGuid(), "Secret", "Text", false, false, false, false, false, false, false, false, false, true, true);
      var ds = RowsOnly(rows);
      ds.Tables.Add(schema);

      // With a Schema table present, only fields visible in view are written. Secret is left out
      // of the schema and of the rows, and the null description is simply omitted.
      var xml = RenlavexXml.CreateXml(new GivenListData(ds, null));
      Assert.DoesNotContain("<Field Name=\"Secret\"", xml);
      var read = RenlavexXml.ReadXml(xml);

      // No description elements were written, so Description reads back as null.
      Assert.Null(read.Description);
      Assert.Equal(new[] { "Title" }, read.Rows.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
      Assert.Single(read.Schema.Rows);
      Assert.Equal(true, read.Schema.Rows[0]["Required"]);
      Assert.Equal("first", read.Rows.Rows[0]["Title"]);
    }

    [Fact]
    public void ListXmlErrors()
    {
      // A DataSet without any table is refused on write.
      Assert.Throws<ArgumentException>(() => RenlavexXml.CreateXml(new GivenListData(new DataSet(), null)));
      // A Field element without a DataType child is refused on read with a plain Exception
      // carrying exactly this message.
      var noDataType = "<List><Schema><Field Name=\"Title\"></Field></Schema><Content/></List>";
      Assert.Equal("Invalid or incomplete schema. Missing DataType attribute.",
                   Assert.Throws<Exception>(() => RenlavexXml.ReadXml(noDataType)).Message);
    }

    /// <summary>
    /// Rows shaped the way a document library returns them: ServerUrl holds the full path, folders
    /// have no file type or size, and the size is text.
    /// </summary>
    static DataTable LibraryRows()
    {
      var rows = new DataTable("Rows");
      foreach (var name in new[] { "ServerUrl", "ContentType", "BaseName", "File Type", "Created By", "Modified By", "CheckoutUser" })
        rows.Columns.Add(name, typeof(string));
      rows.Columns.Add("ID", typeof(int));
      rows.Columns.Add("GUID", typeof(Guid));
      rows.Columns.Add("Created", typeof(DateTime));
      rows.Columns.Add("Modified", typeof(DateTime));
      rows.Columns.Add("FileSizeDisplay", typeof(string));
      // The local helper fills the fixed user columns and timestamps and leaves CheckoutUser null.
      void Add(string url, string type, string name, string fileType, string size, int id) =>
        rows.Rows.Add(url, type, name, fileType, "ann", "bob", null, id, Guid.NewGuid(), DateTime.Today, DateTime.Today, size);
      Add("/site/Docs/a.txt", "Document", "a", "txt", "10", 1);
      Add("/site/Docs/Sub/b.txt", "Document", "b", "txt", "20", 2);
      Add("/site/Docs/Sub", "Folder", "Sub", null, null, 3);
      Add("/site/Docs/Sub/Deep", "Folder", "Deep", null, null, 4);
      return rows;
    }

    [Fact]
    public void DocumentLibraryTreePutsFoldersFirstAndLinksParentsAndChildren()
    {
      var data = DocumentLibraryData.CreateDocumentLibraryData(new GivenListData(RowsOnly(LibraryRows()),
        new ListDescription { BaseType = ListType.DocumentLibrary }));
      var docs = data.Documents;

      // Folders come before documents, and a document's Name gains its file type as an extension:
      // BaseName a with type txt becomes a.txt.
      Assert.Equal(new[] { "Deep", "Sub", "a.txt", "b.txt" }, docs.Select(d => d.Name));
      var sub = docs.Single(d => d.Name == "Sub");
      // ProcedureUrl drops the leading site segment, so /site/Docs/Sub becomes Docs/Sub. Level is
      // 1 for Sub and 2 for Deep, one folder lower.
      Assert.Equal("Docs/Sub", sub.ProcedureUrl);
      Assert.Equal(1, sub.Level);
      Assert.True(sub.HasChildren);
      // Children are linked by path and include both subfolders and files, the folder listed
      // first.
      Assert.Equal(new[] { "Deep", "b.txt" }, sub.GetChildren().Cast<DocumentLibraryNode>().Select(d => d.Name));
      var b = docs.Single(d => d.Name == "b.txt");
      Assert.Same(sub, b.GetParent());
      // The size text "20" is parsed into a number.
      Assert.Equal(20, b.FileSize);
      Assert.False(b.HasChildren);
      // a.txt sits directly in Docs, which has no row of its own, so it has no parent.
      Assert.Null(docs.Single(d => d.Name == "a.txt").GetParent());
      Assert.Equal(2, docs.Single(d => d.Name == "Deep").Level);
    }

    [Fact]
    public void DocumentLibraryRefusesAnotherListType()
    {
      // The rows match the passing test; only the description's BaseType differs, and that alone
      // causes the refusal.
      var ex = Assert.Throws<Exception>(() => DocumentLibraryData.CreateDocumentLibraryData(
        new GivenListData(RowsOnly(LibraryRows()), new ListDescription { BaseType = ListType.GenericList })));
      Assert.Equal("Expected list of type document library", ex.Message);
    }

    [Fact]
    public void DeflateRoundTripAndMd5()
    {
      // 5000 repeated characters compress to under 200 bytes, and the non-ASCII letters check that
      // the text encoding survives the round trip.
      var text = "<List>åäö " + new string('x', 5000) + "</List>";
      var packed = text.DeflateCompress();
      Assert.True(packed.Length < 200);
      Assert.Equal(text, packed.DeflateDecompress());
      // The digest comes back as lowercase hexadecimal.
      Assert.Equal("900150983cd24fb0d6963f7d28e17f72", "abc".MD5());
    }
  }
}
