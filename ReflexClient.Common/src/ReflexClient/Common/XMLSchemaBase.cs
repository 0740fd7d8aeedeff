using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;

namespace ReflexClient.Common
{
    /// <summary>
    /// The tables of the CRM schema (id, name, key columns, parent, domain...) as stored in the
    /// Config folder of the application, read by XmlSerializer.
    /// </summary>
    [XmlRoot("SchemaBase")]
    public class XMLSchemaBase
    {
        public const string NomFichier = "SchemaBase.xml";

        [XmlArray("Tables"), XmlArrayItem("Table")]
        public List<claSchemaTable> Tables { get; set; } = new List<claSchemaTable>();
    }

    public partial class claSchemaBase
    {
        /// <summary>
        /// Reads Config\SchemaBase.xml next to the application; without that file the schema has no
        /// table, so lookups report the table as not found.
        /// </summary>
        private void Charger_Schema()
        {
            string l_Chemin = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config", XMLSchemaBase.NomFichier);
            if (!File.Exists(l_Chemin))
            {
                xmlSchema = new XMLSchemaBase();
                return;
            }
            using (FileStream l_Flux = File.OpenRead(l_Chemin))
            {
                xmlSchema = (XMLSchemaBase)new XmlSerializer(typeof(XMLSchemaBase)).Deserialize(l_Flux);
            }
        }
    }
}
