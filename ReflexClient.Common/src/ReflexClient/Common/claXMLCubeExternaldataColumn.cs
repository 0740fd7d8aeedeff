using System.Collections.Generic;
using System.Xml.Serialization;

namespace ReflexClient.Common
{
    /// <summary>
    /// Représente une colonne de valeurs pour une ligne (claXMLCubeExternaldataRow)
    /// </summary>
    public class claXMLCubeExternaldataColumn
    {
        private List<claXMLCubeExternaldataColumnDate> m_Dates;
        private claXMLCubeExternaldataColumnMeasure m_Mesures;

        /// <summary>
        /// Obtient ou définie la liste des valeurs de champs de type date
        /// <remarks>Les noms des nodes liés a ce tag ne sont pas ceux des objets ....</remarks>
        /// </summary>
        [XmlArray("dates")]
        [XmlArrayItem("date")]
        public List<claXMLCubeExternaldataColumnDate> Dates { get { return m_Dates; } set { m_Dates = value; } }

        /// <summary>
        /// Obtient ou définie la VALEUR du champs de type mesure
        /// <remarks>Les noms des nodes liés a ce tag ne sont pas ceux des objets ....</remarks>
        /// </summary>
        [XmlElement("measure")]
        public claXMLCubeExternaldataColumnMeasure Mesure { get { return m_Mesures; } set { m_Mesures = value; } }

        /// <summary>
        /// Initialise une nouvelle instance de la classe claXMLCubeExternaldataColumn
        /// </summary>
        public claXMLCubeExternaldataColumn()
        {
            this.Dates = new List<claXMLCubeExternaldataColumnDate>();
            this.Mesure = new claXMLCubeExternaldataColumnMeasure();
        }

        /// <summary>
        /// Obtient la valeur du champs de type date
        /// </summary>
        /// <param name="p_FieldName">Le nom du champs</param>
        /// <returns>La valeur du champs specifié, c'est a dire une date</returns>
        public claXMLCubeExternaldataColumnDate FindDate(string p_FieldName)
        {
            claXMLCubeExternaldataColumnDate r_v = null;
            foreach (claXMLCubeExternaldataColumnDate c in this.Dates)
            {
                if (c.FieldName == p_FieldName)
                {
                    r_v = c;
                    break;
                }
            }

            if (r_v == null)
            {
                r_v = new claXMLCubeExternaldataColumnDate();
                r_v.FieldName = p_FieldName;
                this.Dates.Add(r_v);
            }
            return r_v;
        }

    }
}
