/*
 * Turns the flat rows of a list into document nodes for a hierarchical view.
 * CreateDocumentLibraryData checks that the list is a document library, then builds one node per
 * row through CreateDocumentLibraryNode, putting folders ahead of other items. Each node takes its
 * name, parent path and depth from its server URL. The node collection ties each added node to
 * itself and can return the depth-zero nodes.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web.UI;

namespace Renlavex.SharePointIntegration.Client
{
	public class DocumentLibraryData
	{
		#region Properties

		public ListDescription Description { get; protected internal set; }
		public DocumentLibraryNodeCollection Documents { get; protected internal set; }

		#endregion

		#region Static methods

		/// <summary>
		/// With a leading slash, as in "/sites/lib/a.doc", the split gives "", "sites", "lib",
		/// "a.doc": Name becomes "a.doc", ParentUrl "/sites/lib", ProcedureUrl "lib/a.doc" and
		/// Level 1. Without a leading slash, Level is the segment count minus one and ProcedureUrl
		/// is the whole URL. Nullable columns that hold DBNull become null, or 0 for FileSize.
		/// </summary>
		protected internal static DocumentLibraryNode CreateDocumentLibraryNode(System.Data.DataRow row)
		{
			string[] nodes = ((String)row["ServerUrl"]).Split('/');
			return new DocumentLibraryNode
			{
				Id = (int)row["ID"],
				Guid = (Guid)row["GUID"],
				Name = nodes.Last(),
				Url = (String)row["ServerUrl"],
				ParentUrl = String.Join("/", nodes, 0, nodes.Length - 1),
				ContentType = (String)row["ContentType"],
				FileType = Convert.IsDBNull(row["File Type"]) ? null : (String)row["File Type"],
				FileSize = Convert.IsDBNull(row["FileSizeDisplay"]) ? 0 : Convert.ToInt32(row["FileSizeDisplay"]),
				Created = (DateTime)row["Created"],
				CreatedBy = Convert.IsDBNull(row["Created By"]) ? null : (String)row["Created By"],
				Modified = (DateTime)row["Modified"],
				ModifiedBy = Convert.IsDBNull(row["Modified By"]) ? null : (String)row["Modified By"],
				CheckedOutBy = Convert.IsDBNull(row["CheckoutUser"]) ? null : (String)row["CheckoutUser"],
				ProcedureUrl = nodes[0] == "" ? String.Join("/", nodes, 2, nodes.Length - 2) : (String)row["ServerUrl"],
				Level = nodes[0] == "" ? nodes.Length - 3 : nodes.Length - 1
			};
		}

		public static DocumentLibraryData CreateDocumentLibraryData(ListData listData)
		{
			var result = new DocumentLibraryData {
				Description = listData.Description
			};
			var desc = result.Description;
			// A null description skips this check.
			if (desc != null && desc.BaseType != ListType.DocumentLibrary)
				throw new Exception("Expected list of type document library");

			DocumentLibraryNodeCollection docNodes = new DocumentLibraryNodeCollection();
			// Folders are added first and other items after them, each group ordered by BaseName.
			foreach (var row in from item in listData.Rows.AsEnumerable()
								where (string)item["ContentType"] == "Folder"
								orderby item["BaseName"]
								select item)
			{
				docNodes.Add(DocumentLibraryData.CreateDocumentLibraryNode(row));
			}
			foreach (var row in from item in listData.Rows.AsEnumerable()
								where (string)item["ContentType"] != "Folder"
								orderby item["BaseName"]
								select item)
			{
				docNodes.Add(DocumentLibraryData.CreateDocumentLibraryNode(row));
			}
			result.Documents = docNodes;

			return result;
		}

		#endregion
	}

	public class DocumentLibraryNodeCollection : List<DocumentLibraryNode>, IHierarchicalEnumerable
	{
		public IHierarchyData GetHierarchyData(object enumeratedItem)
		{
			// An item that does not implement IHierarchyData yields null.
			return enumeratedItem as IHierarchyData;
		}

		public new void Add(DocumentLibraryNode item)
		{
			// Only an unset Source is filled, so a node keeps the first collection it joined.
			if (item.Source == null) item.Source = this;
			base.Add(item);
		}

		public DocumentLibraryNodeCollection GetRootDocuments()
		{
			DocumentLibraryNodeCollection result = new DocumentLibraryNodeCollection();
			// AddRange does not call the Add above, so these nodes keep their existing Source.
			result.AddRange(this.Where(doc => doc.Level == 0));
			return result;
		}
	}
}
