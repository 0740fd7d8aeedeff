/*
 * Models an external data file for cubes as a header, a schema and a list of rows. It is mapped
 * for XmlSerializer to a "sections" root, with the rows as "row" items under "rows". The
 * constructor creates all three parts, so none starts null.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace ReflexClient.Common
{
	[XmlRoot("sections")]
	public class claXMLCubeExternaldata
	{
		private claXMLCubeExternaldataHeader header;

		private claXMLCubeExternaldataSchema schema;

		private List<claXMLCubeExternaldataRow> lignes;

		public const string ROOT_DATAMART_XML = "reflexcubeexternaldata";

		public const string DATE_DEFAUT = "default";

		[XmlElement("header")]
		public claXMLCubeExternaldataHeader Header
		{
			get
			{
				return header;
			}
			set
			{
				header = value;
			}
		}

		[XmlElement("schema")]
		public claXMLCubeExternaldataSchema Schema
		{
			get
			{
				return schema;
			}
			set
			{
				schema = value;
			}
		}

		[XmlArray("rows")]
		[XmlArrayItem("row")]
		public List<claXMLCubeExternaldataRow> Lignes
		{
			get
			{
				return lignes;
			}
			set
			{
				lignes = value;
			}
		}

		public claXMLCubeExternaldata()
		{
			Header = new claXMLCubeExternaldataHeader();
			Schema = new claXMLCubeExternaldataSchema();
			Lignes = new List<claXMLCubeExternaldataRow>();
		}

		/// <summary>
		/// Throws ArgumentException for a category the schema lacks. Otherwise SetKey gives every
		/// row that field as its key before List.Sort runs, and List.Sort uses the rows' default
		/// comparison.
		/// </summary>
		public void Sort(string p_FieldName)
		{
			if (!Schema.ContainsCategorie(p_FieldName))
			{
				throw new ArgumentException(string.Format(k.dai("", 59672), p_FieldName));
			}
			foreach (claXMLCubeExternaldataRow row in Lignes)
			{
				row.SetKey(p_FieldName);
			}
			Lignes.Sort();
		}
	}
}
