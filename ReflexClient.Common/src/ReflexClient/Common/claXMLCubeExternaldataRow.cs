using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace ReflexClient.Common
{
    /// <summary>
    /// Représente une ligne de données externe
    /// utilisée par les cubes
    /// </summary>
    public class claXMLCubeExternaldataRow : IComparable
    {
        private string m_Key;
        private List<claXMLCubeExternaldataRowCat> m_Categories;
        private List<claXMLCubeExternaldataColumn> m_Colomnes;

        //La clef
        [XmlIgnore]
        public string Key { get { return m_Key; } set { m_Key = value; } }

        /// <summary>
        /// Obtient ou définie la liste des valeurs de champs de type catégorie
        /// <remarks>Les noms des nodes liés a ce tag ne sont pas ceux des objets ....</remarks>
        /// </summary>
        [XmlArray("fields")]
        [XmlArrayItem("field")]
        public List<claXMLCubeExternaldataRowCat> Categories { get { return m_Categories; } set { m_Categories = value; } }

        /// <summary>
        /// Obtient ou définie la liste des valeurs de champs de type colonnes 
        /// <remarks>Les noms des nodes liés a ce tag ne sont pas ceux des objets ....</remarks>
        /// </summary>
        [XmlArray("columns")]
        [XmlArrayItem("column")]
        public List<claXMLCubeExternaldataColumn> Colonnes { get { return m_Colomnes; } set { m_Colomnes = value; } }

        /// <summary>
        /// Initialise une nouvelle instance de la classe claXMLCubeExternaldataRow
        /// </summary>
        public claXMLCubeExternaldataRow()
        {
            this.Key = "";
            this.Colonnes = new List<claXMLCubeExternaldataColumn>();
            this.Categories = new List<claXMLCubeExternaldataRowCat>();
        }

        /// <summary>
        /// (Interne) Copie la clef et les catégories d'une ligne
        /// </summary>
        /// <param name="p_Source">La ligne a copier</param>
        private void AffectFrom(claXMLCubeExternaldataRow p_Source)
        {
            this.Key = p_Source.Key;
            this.Categories.AddRange(p_Source.Categories);
        }

        /// <summary>
        /// Retourne une copie de la ligne
        /// </summary>
        /// <returns>Une copie de la ligne</returns>
        public claXMLCubeExternaldataRow Clone()
        {
            claXMLCubeExternaldataRow l_r = new claXMLCubeExternaldataRow();
            l_r.AffectFrom(this);
            return l_r;
        }

        /// <summary>
        /// Obtient la valeur du champs de type catégorie, en l'ajoutant si elle n'existe pas
        /// </summary>
        /// <param name="p_FieldName">Le nom du champs</param>
        /// <returns>La valeur du champs specifié</returns>
        public claXMLCubeExternaldataRowCat FindCategorie(string p_FieldName)
        {
            claXMLCubeExternaldataRowCat l_r = null;
            foreach (claXMLCubeExternaldataRowCat c in this.Categories)
            {
                if (c.FieldName == p_FieldName)
                {
                    l_r = c;
                    break;
                }
            }

            if (l_r == null)
            {
                l_r = new claXMLCubeExternaldataRowCat();
                l_r.FieldName = p_FieldName;
                this.Categories.Add(l_r);
            }
            return l_r;
        }

        /// <summary>
        /// Obtient un flag indiquant si le champs de type
        /// mesure specifié se trouve dans la ligne
        /// </summary>
        /// <param name="p_FieldName">Le nom du champs</param>
        /// <returns>true si le champs est dans la ligne, sinon false</returns>
        public bool ContainsMeasure(string p_FieldName)
        {
            foreach (claXMLCubeExternaldataColumn e in this.Colonnes)
            {
                if (e.Mesure.FieldName == p_FieldName) return true;
            }
            return false;
        }
        public void SetKey(string p_FieldName)
        {
            claXMLCubeExternaldataRowCat l_rcat = this.FindCategorie(p_FieldName);
            this.Key = l_rcat.Code;
        }


        #region IComparable Members


        public int CompareTo(object obj)
        {
            claXMLCubeExternaldataRow l_sd = obj as claXMLCubeExternaldataRow;
            if (l_sd != null)
            {
                return string.Compare(this.Key, l_sd.Key, false);
            }
            else
            {
                throw new ArgumentException("");
            }
        }

        #endregion
    }
}
