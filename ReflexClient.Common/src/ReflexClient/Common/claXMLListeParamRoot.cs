/*
 * Holds list settings that XmlSerializer turns into and out of XML: a header, lists of Champ,
 * Filtre and Tri entries, and Impression and Fenetre sections. Each property simply gets or sets
 * its backing field, and the public parameterless constructor lets the serializer create the
 * object.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace ReflexClient.Common
{
    public class claXMLListeParamRoot
    {
        private claXMLListeParamHeader header;
        private List<claXMLListeParamChamp> tableauChamps;
        private List<claXMLListeFiltre> tableauFiltres;
        private List<claXMLListeParamTri> tableauTri;
        private claXMLListeParamImpression impression;
        private claXMLListeParamFenetre fenetre;

        public claXMLListeParamHeader Header
        {
            get { return this.header; }
            set { this.header = value; }
        }
        /// <summary>
        /// Written as a Tableau_Champs wrapper element with one Champ child per entry; the filter
        /// and sort lists follow the same pattern under their own names.
        /// </summary>
        [XmlArray("Tableau_Champs"), XmlArrayItem("Champ")]
        public List<claXMLListeParamChamp> Tableau_Champs
        {
            get { return this.tableauChamps; }
            set { this.tableauChamps = value; }
        }
        [XmlArray("Tableau_Filtres"), XmlArrayItem("Filtre")]
        public List<claXMLListeFiltre> Tableau_Filtres
        {
            get { return this.tableauFiltres; }
            set { this.tableauFiltres = value; }
        }
        [XmlArray("Tableau_Tri"), XmlArrayItem("Tri")]
        public List<claXMLListeParamTri> Tableau_Tri
        {
            get { return this.tableauTri; }
            set { this.tableauTri = value; }
        }
        public claXMLListeParamImpression Impression
        {
            get { return this.impression; }
            set { this.impression = value; }
        }

        public claXMLListeParamFenetre Fenetre
        {
            get { return this.fenetre; }
            set { this.fenetre = value; }
        }

        /// <summary>
        /// Sets every member to an empty instance, so callers can add to the lists without null
        /// checks. When the object is read back from XML, any section missing from the XML keeps
        /// these defaults.
        /// </summary>
        public claXMLListeParamRoot()
        {
            this.Header = new claXMLListeParamHeader();
            this.Tableau_Champs = new List<claXMLListeParamChamp>();
            this.Tableau_Filtres = new List<claXMLListeFiltre>();
            this.Tableau_Tri = new List<claXMLListeParamTri>();
            this.Impression = new claXMLListeParamImpression();
            this.Fenetre = new claXMLListeParamFenetre();
        }
    }
}
