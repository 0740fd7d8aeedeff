using System.Collections.Generic;
using System.Xml.Serialization;

namespace ReflexClient.Common
{
    [XmlRoot("sections")]
    public class claXMLBlocFiltres
    {
        public const int Version_Doc = 1;

        /// <summary>
        /// Bloc d'entête de fichier ET de version
        /// </summary>
        private claXMLBlocFiltresHeader _Header;

        /// <summary>
        /// Bloc décrivant la sélection des données réalisées par le filtre avancé
        /// </summary>
        private claXMLBlocFiltresSelection _Selection;

        /// <summary>
        /// Tableau du listing des Filtrages que l'utilisateur a appliqué sur les données
        /// </summary>
        private List<claXMLListeFiltre> _Tableau_Filtres;


        public claXMLBlocFiltresHeader Header
        {
            get { return _Header; }
            set { _Header = value; }
        }
        public claXMLBlocFiltresSelection Selection
        {
            get { return _Selection; }
            set { _Selection = value; }
        }
        [XmlArray("Tableau_Filtres"), XmlArrayItem("Filtre")]
        public List<claXMLListeFiltre> Tableau_Filtres
        {
            get { return _Tableau_Filtres; }
            set { _Tableau_Filtres = value; }
        }




        public claXMLBlocFiltres()
        {
            this.Header = new claXMLBlocFiltresHeader();
            this.Tableau_Filtres = new List<claXMLListeFiltre>();
            this.Selection = new claXMLBlocFiltresSelection();
        }
    }






    public class claXMLBlocFiltresSelection
    {
        private bool _activerfiltreavance;
        private string _filtreavance;

        public bool activerfiltreavance
        {
            get { return _activerfiltreavance; }
            set { _activerfiltreavance = value; }
        }
        public string filtreavance
        {
            get { return _filtreavance; }
            set { _filtreavance = value; }
        }

        public claXMLBlocFiltresSelection()
        {
            this.activerfiltreavance = false;
            this.filtreavance = "";
        }
    }

    /// <summary>Version of a saved filter block.</summary>
    public class claXMLBlocFiltresHeader
    {
        public int Version { get; set; }
    }
}
