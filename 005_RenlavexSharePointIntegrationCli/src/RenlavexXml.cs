using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;

namespace Renlavex.SharePointIntegration.Client
{
	/// <summary>
	/// This class is responsible for serialization/deserialization of ListData object
	/// from/to specially created XML
	/// </summary>
	/// <remarks>
	/// <para>
	/// This class is for internal use in Renlavex.SharePointIntegration project only. This code
	/// can be modified in the future.
	/// </para>
	/// </remarks>
	public static class RenlavexXml
	{
		/// <summary>
		/// This class allows Xml to be written into a stream as UTF-8 encoded text
		/// </summary>
		/// <remarks>
		/// <para>
		/// This class is for internal use in Renlavex.SharePointIntegration project only. This code
		/// can be modified in the future.
		/// </para>
		/// </remarks>
		private class Utf8StringWriter : StringWriter
		{
			#region Overrides

			/// <summary>
			/// Specifies the encoding that the output should use
			/// </summary>
			public override Encoding Encoding
			{
				// StringWriter reports UTF-16 by default, which would make XmlWriter declare
				// encoding="utf-16" in the header; overriding it makes the declaration say UTF-8
				// to match the writer settings.
				get	{ return Encoding.UTF8; }
			}

			#endregion
		}

		/// <summary>
		/// Creates Xml from given list data
		/// </summary>
		/// <param name="data">List data</param>
		/// <param name="writeCData">If true writes strings to CDATA, if false writes node value</param>
		/// <returns>String with created xml</returns>
		public static string CreateXml(ListData data, bool writeCData)
		{
			// Only Rows is required; Description, Schema and Attachments may each be null and
			// their sections are then skipped.
			if (data == null || data.Rows == null)
				throw new ArgumentException("This method requires valid list data", "data");

			var xmlWriterSettings = new XmlWriterSettings {Encoding = Encoding.UTF8, Indent = true };

			string result;
			using (StringWriter writer = new Utf8StringWriter())
			{
				using (var xml = XmlWriter.Create(writer, xmlWriterSettings))
				{
					xml.WriteStartDocument();
					xml.WriteStartElement("List");

					// Serialize list description first if exists
					if (data.Description != null)
					{
						xml.WriteStartElement("ID");
						xml.WriteValue(data.Description.ID.ToString());
						xml.WriteEndElement();
						xml.WriteStartElement("Title");
						if (writeCData)
							xml.WriteCData(data.Description.Title);
						else
							xml.WriteValue(data.Description.Title);
						xml.WriteEndElement();
						xml.WriteStartElement("Description");
						if (writeCData)
							xml.WriteCData(data.Description.Description);
						else
							xml.WriteValue(data.Description.Description);
						xml.WriteEndElement();
						xml.WriteStartElement("Created");
						// Dates are stored in UTC with a trailing Z and the same pattern is used
						// by ReadXml, so both sides must change together.
						xml.WriteValue(data.Description.Created.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ssZ"));
						xml.WriteEndElement();
						xml.WriteStartElement("Modified");
						xml.WriteValue(data.Description.Modified.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ssZ"));
						xml.WriteEndElement();
						xml.WriteStartElement("LastDeleted");
						xml.WriteValue(data.Description.LastDeleted.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ssZ"));
						xml.WriteEndElement();
						xml.WriteStartElement("ItemCount");
						xml.WriteValue(data.Description.ItemCount);
						xml.WriteEndElement();
						xml.WriteStartElement("BaseType");
						xml.WriteValue((int)data.Description.BaseType);
						xml.WriteEndElement();
					}

					// Serialize schema
					xml.WriteStartElement("Schema");
					// If we have actual schema just save it without modifications
					if (data.Schema != null)
					{
						// Only fields visible in views are written, so a hidden field gets no
						// schema entry: ReadXml creates no column for it and skips its cells in
						// the rows.
						foreach (DataRow row in data.Schema.AsEnumerable().Where(m => (bool)m["VisibleInView"]))
						{
							DataColumn col;
							xml.WriteStartElement("Field");
							xml.WriteStartAttribute("Name");
							// Names are encoded so that spaces and other characters invalid in
							// element names survive, e.g. "File Type" becomes File_x0020_Type;
							// ReadXml decodes them back.
							xml.WriteValue(XmlConvert.EncodeLocalName(row["DecodedName"].ToString()));
							xml.WriteEndAttribute();
							foreach (DataColumn column in data.Schema.Columns)
							{
								// Name is skipped because the field name is already written as the
								// Name attribute; null cells produce no element at all.
								if (column.ColumnName != "Name" && !Convert.IsDBNull(row[column]))
								{
									xml.WriteStartElement(XmlConvert.EncodeLocalName(column.ColumnName));
									if (writeCData && row[column] is string)
									{
										xml.WriteCData((string)row[column]);
									}
									else
									{
										xml.WriteValue(row[column].ToString());
									}
									xml.WriteEndElement();
								}
							}
							// DataType is taken from the matching Rows column; ReadXml needs it
							// for every field and throws when it is missing.
							col = data.Rows.Columns.Cast<DataColumn>().Where(m => m.ColumnName == row["DecodedName"].ToString()).FirstOrDefault();
							if (col != null)
							{
								xml.WriteStartElement("DataType");
								xml.WriteValue(col.DataType.Name);
								xml.WriteEndElement();
							}
							xml.WriteEndElement();
						}
					}
					// otherwise just construct the schema from the content using type information from the content columns
					else
					{
						foreach (DataColumn col in data.Rows.Columns)
						{
							xml.WriteStartElement("Field");
							xml.WriteStartAttribute("Name");
							xml.WriteValue(XmlConvert.EncodeLocalName(col.ColumnName));
							xml.WriteEndAttribute();
							xml.WriteStartElement("DataType");
							xml.WriteValue(col.DataType.Name);
							xml.WriteEndElement();
							xml.WriteEndElement();
						}
					}

					xml.WriteEndElement();  // end schema

					// Serialize all rows
					int rowIndex = 0;
					xml.WriteStartElement("Content");
					foreach (DataRow dataRow in data.Rows.Rows)
					{
						xml.WriteStartElement("Row");
						xml.WriteStartAttribute("Index");
						xml.WriteValue(rowIndex);
						xml.WriteEndAttribute();
						foreach (DataColumn column in data.Rows.Columns)
						{
							xml.WriteStartElement(XmlConvert.EncodeLocalName(column.ColumnName));
							// Null and DBNull cells still produce an empty element, which ReadXml
							// turns back into DBNull.
							if (dataRow[column] != null && !Convert.IsDBNull(dataRow[column]))
							{
								if (dataRow[column] is DateTime)
								{
									// Row dates use a different pattern from the list header dates
									// and carry no zone; ReadXml parses this exact format.
									xml.WriteValue(((DateTime)dataRow[column]).ToString("yyyy-MM-dd HH:mm:ss"));
								}
								else if (writeCData && dataRow[column] is string)
								{
									xml.WriteCData((string)dataRow[column]);
								}
								else if (dataRow[column] is Array && !(dataRow[column] is byte[]))
								{
									// Note: byte[] means attachment binary data - which must be stored in the related attachment row
									if (((Array)dataRow[column]).Length > 0)
									{
										xml.WriteStartElement("Values");
										foreach (var entry in (Array)dataRow[column])
										{
											xml.WriteStartElement("Value");
											// Each entry is written as a separate Value so ReadXml
											// can rebuild int[] or String[] columns.
											xml.WriteValue(entry);
											xml.WriteEndElement();
										}
										xml.WriteEndElement();
									}
								}
								else if (dataRow[column] is Guid)
								{
									xml.WriteValue(((Guid)dataRow[column]).ToString());
								}
								else
								{
									xml.WriteValue(dataRow[column]);
								}
							}
							xml.WriteEndElement();
						}

						if (data.Attachments != null)
						{
							// Requires a data relation named Attachments on the rows table
							// whenever Attachments is set.
							DataRow[] attachmentRows = dataRow.GetChildRows("Attachments");
							if (attachmentRows != null && attachmentRows.Length > 0)
							{
								int attachmentIndex = 0;
								xml.WriteStartElement("AttachmentRows");
								foreach (DataRow attachmentRow in attachmentRows)
								{
									xml.WriteStartElement("Row");
									xml.WriteStartAttribute("Index");
									xml.WriteValue(attachmentIndex);
									xml.WriteEndAttribute();
									foreach (DataColumn column in attachmentRow.Table.Columns)
									{
										xml.WriteStartElement(XmlConvert.EncodeLocalName(column.ColumnName));
										xml.WriteValue(attachmentRow[column]);
										xml.WriteEndElement();
									}
									xml.WriteEndElement();
									attachmentIndex++;
								}
								xml.WriteEndElement();
							}
						}

						xml.WriteEndElement();  // end row
						rowIndex++;
					}
					xml.WriteEndElement();  // end content
					xml.WriteEndElement();  // end list
					xml.WriteEndDocument();
				}
				result = writer.ToString();
			}

			return result;
		}

		/// <summary>
		/// Writes plain node values without CDATA.
		/// </summary>
		public static string CreateXml(this ListData data)
		{
			return CreateXml(data, false);
		}

		/// <summary>
		/// Creates list data from given xml
		/// </summary>
		/// <param name="xml">Xml that is adheres to the schema required for serialized list data</param>
		/// <returns>List data deserialized from given xml</returns>
		public static ListData ReadXml(string xml)
		{
			var xmlDoc = new XmlDocument();
			// With no resolver, external entities and DTDs in the input are not fetched.
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(xml);
			var nodeId = xmlDoc.SelectSingleNode("List/ID");
			var nodeTitle = xmlDoc.SelectSingleNode("List/Title");
			var nodeDescription = xmlDoc.SelectSingleNode("List/Description");
			var nodeCreated = xmlDoc.SelectSingleNode("List/Created");
			var nodeModified = xmlDoc.SelectSingleNode("List/Modified");
			var nodeLastDeleted = xmlDoc.SelectSingleNode("List/LastDeleted");
			var nodeItemCount = xmlDoc.SelectSingleNode("List/ItemCount");
			var nodeBaseType = xmlDoc.SelectSingleNode("List/BaseType");

			// Description is only built when an ID node exists; missing dates fall back to
			// MinValue, a missing ItemCount to -1 and a missing BaseType to Unspecified.
			ListData result = new ListData
				{
					Description = nodeId != null ? new ListDescription
					{
						ID = new Guid(nodeId.InnerText),
						Title = nodeTitle != null ? nodeTitle.InnerText : null,
						Description = nodeDescription != null ? nodeDescription.InnerText : null,
						Created = nodeCreated != null ? DateTime.ParseExact(nodeCreated.InnerText, "yyyy-MM-ddTHH:mm:ssZ", null) : DateTime.MinValue,
						Modified = nodeModified != null ? DateTime.ParseExact(nodeModified.InnerText, "yyyy-MM-ddTHH:mm:ssZ", null) : DateTime.MinValue,
						LastDeleted = nodeLastDeleted != null ? DateTime.ParseExact(nodeLastDeleted.InnerText, "yyyy-MM-ddTHH:mm:ssZ", null) : DateTime.MinValue,
						ItemCount = nodeItemCount != null ? Int32.Parse(nodeItemCount.InnerText) : -1,
						BaseType = nodeBaseType != null ? (ListType)Int32.Parse(nodeBaseType.InnerText) : ListType.Unspecified
					} : null,
					Content = new DataSet("Content")
				};

			// If we have schema
			var nodes = xmlDoc.SelectNodes("List/Schema/Field");
			// * Currently expects that all not actual attributes are fetched if this argument is omitted schema wont be added *
			if (xmlDoc.SelectSingleNode("List/Schema/Field/ID") != null)
			{
				// Setup schema table
				DataTable schemaTable = new DataTable("Schema");
				// Column order must match the argument order of Rows.Add below, and every Field
				// must carry all these child elements or the lookups throw.
				DataColumn[] columns = {
				new DataColumn("ID", typeof(Guid)),
				new DataColumn("DecodedName", typeof(String)),
				new DataColumn("DisplayName", typeof(String)),
				new DataColumn("Type", typeof(String)),
				new DataColumn("Required", typeof(Boolean)),
				new DataColumn("ReadOnly", typeof(Boolean)),
				new DataColumn("PrimaryKey", typeof(Boolean)),
				new DataColumn("Percentage", typeof(Boolean)),
				new DataColumn("RichText", typeof(Boolean)),
				new DataColumn("VisibleInView", typeof(Boolean)),
				new DataColumn("AppendOnly", typeof(Boolean)),
				new DataColumn("FillInChoice", typeof(Boolean)),
				new DataColumn("HTMLEncode", typeof(Boolean)),
				new DataColumn("Mult", typeof(Boolean)),
				new DataColumn("Filterable", typeof(Boolean)),
				new DataColumn("Sortable", typeof(Boolean))
			};
				schemaTable.Columns.AddRange(columns);
				foreach (XmlNode node in nodes)
				{
					schemaTable.Rows.Add(
						new Guid(node.SelectSingleNode("ID").InnerText),
						node.SelectSingleNode("DecodedName").InnerText,
						node.SelectSingleNode("DisplayName").InnerText,
						node.SelectSingleNode("Type").InnerText,
						Boolean.Parse(node.SelectSingleNode("Required").InnerText),
						Boolean.Parse(node.SelectSingleNode("ReadOnly").InnerText),
						Boolean.Parse(node.SelectSingleNode("PrimaryKey").InnerText),
						Boolean.Parse(node.SelectSingleNode("Percentage").InnerText),
						Boolean.Parse(node.SelectSingleNode("RichText").InnerText),
						Boolean.Parse(node.SelectSingleNode("VisibleInView").InnerText),
						Boolean.Parse(node.SelectSingleNode("AppendOnly").InnerText),
						Boolean.Parse(node.SelectSingleNode("FillInChoice").InnerText),
						Boolean.Parse(node.SelectSingleNode("HTMLEncode").InnerText),
						Boolean.Parse(node.SelectSingleNode("Mult").InnerText),
						Boolean.Parse(node.SelectSingleNode("Filterable").InnerText),
						Boolean.Parse(node.SelectSingleNode("Sortable").InnerText));
				}
				result.Content.Tables.Add(schemaTable);
			}

			// Setup data table
			DataTable dataTable = new DataTable("Rows");
			// * Currently expects that all not actual attributes are fetched
			foreach (XmlNode node in nodes)
			{
				if (node.SelectSingleNode("DataType") == null) throw new Exception("Invalid or incomplete schema. Missing DataType attribute.");
				if (node.Attributes["Name"] == null) throw new Exception("Invalid or incomplete schema. Missing Name attribute.");
				var type = node.SelectSingleNode("DataType").InnerText;
				// DataType holds a short type name such as Int32 or String[], and only System
				// types resolve; an unknown name throws.
				var nodeType = Type.GetType("System." + type, true);
				var nodeName = XmlConvert.DecodeName(node.Attributes["Name"].Value);
				dataTable.Columns.Add(nodeName, nodeType);
			}

			// Add rows
			var xmlNodes = xmlDoc.SelectNodes("List/Content/Row");
			foreach (XmlNode xmlNode in xmlNodes)
			{
				DataRow dataRow = dataTable.NewRow();
				foreach (XmlNode node in xmlNode.ChildNodes)
				{
					// A cell of a field with no schema entry has no column.
					if (!dataTable.Columns.Contains(node.XmlDecodeName())) continue;
					// An empty element means a null cell, written as such by CreateXml.
					if (((System.Xml.XmlElement)node).IsEmpty)
					{
						dataRow[node.XmlDecodeName()] = DBNull.Value;
						continue;
					}
					// Each check below matches at most one column type; if none matches, the cell
					// stays DBNull and the check after them throws.
					if (dataTable.Columns[node.XmlDecodeName()].DataType == typeof(Guid))
					{
						dataRow[node.XmlDecodeName()] = new Guid(node.InnerText);
					}
					if (dataTable.Columns[node.XmlDecodeName()].DataType == typeof(DateTime))
					{
						dataRow[node.XmlDecodeName()] = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", null);
					}
					if (dataTable.Columns[node.XmlDecodeName()].DataType == typeof(String))
					{
						dataRow[node.XmlDecodeName()] = node.InnerText;
					}
					if (dataTable.Columns[node.XmlDecodeName()].DataType == typeof(Boolean))
					{
						dataRow[node.XmlDecodeName()] = Boolean.Parse(node.InnerText);
					}
					if (dataTable.Columns[node.XmlDecodeName()].DataType == typeof(int))
					{
						dataRow[node.XmlDecodeName()] = int.Parse(node.InnerText);
					}
					if (dataTable.Columns[node.XmlDecodeName()].DataType == typeof(double))
					{
						// en-US number format is used so the decimal separator does not depend on
						// the current culture.
						dataRow[node.XmlDecodeName()] = double.Parse(node.InnerText, CultureInfo.GetCultureInfo("en-US").NumberFormat);
					}
					if (dataTable.Columns[node.XmlDecodeName()].DataType == typeof(int[]))
					{
						var valueNodes = node.SelectNodes("Values/Value");
						if (valueNodes != null)
							dataRow[node.XmlDecodeName()] = valueNodes.OfType<XmlNode>().Select(m => int.Parse(m.InnerText)).ToArray();
					}
					if (dataTable.Columns[node.XmlDecodeName()].DataType == typeof(String[]))
					{
						var valueNodes = node.SelectNodes("Values/Value");
						if (valueNodes != null) dataRow[node.XmlDecodeName()] = valueNodes.OfType<XmlNode>().Select(m => m.InnerText).ToArray();
					}
					if (dataTable.Columns[node.XmlDecodeName()].DataType == typeof(Byte[]))
					{
						dataRow[node.XmlDecodeName()] = Convert.FromBase64String(node.InnerText);
					}
					// Also fires when a supported type parses to nothing, such as an array column
					// with no Values element.
					if (Convert.IsDBNull(dataRow[node.XmlDecodeName()])) throw new Exception($"System type not supported: {dataTable.Columns[node.XmlDecodeName()].DataType.Name}");
				}
				dataTable.Rows.Add(dataRow);
			}
			result.Content.Tables.Add(dataTable);

			return result;
		}
	}
}
