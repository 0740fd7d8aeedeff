using System.Collections.Generic;
using System.Xml.Serialization;

namespace ReflexClient.Common
{
    /// <summary>
    /// Représente une définition de la source de données externe
    /// utilisée par les cubes
    /// </summary>
    public class claXMLCubeExternaldataSchema
    {
        private List<claXMLCubeExternaldataSchemaCat>     m_Categories;
        private List<claXMLCubeExternaldataSchemaDate>    m_Dates;
        private List<claXMLCubeExternaldataSchemaMeasure> m_Mesures;

        /// <summary>
        /// Obtient ou définie la liste des capmps de type catégorie ou nivinter
        /// <remarks>Les noms des nodes liés à se tag ne sont pas les mêmes que des objets ....</remarks>
        /// </summary>
        [XmlArray("fields")]
        [XmlArrayItem("field")]
        public List<claXMLCubeExternaldataSchemaCat> Categories { get { return m_Categories; } set { m_Categories = value; } }

        /// <summary>
        /// Obtient ou définie la liste des champs de type date
        /// <remarks>Les noms des nodes liés à se tag ne sont pas les mêmes que des objets ....</remarks>
        /// </summary>
        [XmlArray("dates")]
        [XmlArrayItem("date")]
        public List<claXMLCubeExternaldataSchemaDate> Dates { get { return m_Dates; } set { m_Dates = value; } }

        /// <summary>
        /// Obtient ou définie la liste des colonnes de type mesure
        /// <remarks>Les noms des nodes liés à se tag ne sont pas les mêmes que des objets ....</remarks>
        /// </summary>
        [XmlArray("measures")]
        [XmlArrayItem("measure")]
        public List<claXMLCubeExternaldataSchemaMeasure> Mesures { get { return m_Mesures; } set { m_Mesures = value; } }
           
        /// <summary>
        /// Initialise une nouvelle instance de la classe claXMLCubeExternaldataSchema
        /// </summary>
        public claXMLCubeExternaldataSchema()
        {
            this.Categories = new List<claXMLCubeExternaldataSchemaCat>();
            this.Dates = new List<claXMLCubeExternaldataSchemaDate>();
            this.Mesures = new List<claXMLCubeExternaldataSchemaMeasure>();
        }

        /// <summary>
        /// Ajoute la definition d'un champs de type catégorie si elle n'existe pas
        /// </summary>
        /// <param name="p_FieldName">Le nom du champs</param>
        public void AddCategorie(string p_FieldName)
        {
            if (ContainsCategorie(p_FieldName) == false)
            {
                claXMLCubeExternaldataSchemaCat e = new claXMLCubeExternaldataSchemaCat();
                Categories.Add(e);
                e.FieldName = p_FieldName;
            }
        }

        /// <summary>
        /// Obtient un flag indiquant si le champs de type
        /// catégorie specifié se trouve dans la définition
        /// </summary>
        /// <param name="p_FieldName">Le nom du champs</param>
        /// <returns>true si le champs est dans la définition, sinon false</returns>
        public bool ContainsCategorie(string p_FieldName)
        {
            foreach (claXMLCubeExternaldataSchemaCat e in this.Categories)
            {
                if (e.FieldName == p_FieldName) return true;
            }
            return false;
        }

        /// <summary>
        /// Ajoute la definition d'un champs de type mesure si elle n'existe pas
        /// </summary>
        /// <param name="p_FieldName">Le nom du champs</param>
        public void AddMeasure(string p_FieldName)
        {
            if (ContainsMeasure(p_FieldName) == false)
            {
                claXMLCubeExternaldataSchemaMeasure e = new claXMLCubeExternaldataSchemaMeasure();
                Mesures.Add(e);
                e.FieldName = p_FieldName;
            }
        }

        /// <summary>
        /// Obtient un flag indiquant si le champs de type
        /// mesure specifié se trouve dans la définition
        /// </summary>
        /// <param name="p_FieldName">Le nom du champs</param>
        /// <returns>true si le champs est dans la définition, sinon false</returns>
        public bool ContainsMeasure(string p_FieldName)
        {
            foreach (claXMLCubeExternaldataSchemaMeasure e in this.Mesures)
            {
                if (e.FieldName == p_FieldName) return true;
            }
            return false;
        }

        /// <summary>
        /// Ajoute la definition d'un champs de type date si elle n'existe pas
        /// </summary>
        /// <param name="p_FieldName">Le nom du champs</param>
        public void AddDate(string p_FieldName)
        {
            if (ContainsDate(p_FieldName) == false)
            {
                claXMLCubeExternaldataSchemaDate e = new claXMLCubeExternaldataSchemaDate();
                Dates.Add(e);
                e.FieldName = p_FieldName;
            }
        }

        /// <summary>
        /// Obtient un flag indiquant si le champs de type
        /// date specifié se trouve dans la définition
        /// </summary>
        /// <param name="p_FieldName">Le nom du champs</param>
        /// <returns>true si le champs est dans la définition, sinon false</returns>
        public bool ContainsDate(string p_FieldName)
        {
            foreach (claXMLCubeExternaldataSchemaDate e in this.Dates)
            {
                if (e.FieldName == p_FieldName) return true;
            }
            return false;
        }
    }
}
