/*
 * Carries the editable fields of one restriction: labels, an active flag, a collection of
 * visibility filters and an optional advanced filter text. Scalar setters go through SetProperty
 * from modelBase. The identifier is marked NoChangeControl, and the filter collection's setter
 * replaces the reference directly.
 */
using ReflexClient.Common;
using System;
using System.Collections.ObjectModel;

namespace ReflexClient.Models
{
    public class modelAdminDetailRestriction : modelBase
    {
        string _lib_id_restriction = "";
        string _Lib_restriction = "";
        string _Lib_sous_domaine = "";
        Boolean _chk_actif;
        /// <summary>
        /// Starts as an empty collection, so filters can be enumerated or added at once, without
        /// first assigning a collection.
        /// </summary>
        ObservableCollection<claXMLListeFiltre> _list_filtres_visibilite = new ObservableCollection<claXMLListeFiltre>();
        Boolean _activer_filtre_avance;
        string _filtre_avance = "";


        /// <summary>
        /// This identifier is the only property here that carries NoChangeControl.
        /// </summary>
        [NoChangeControl]
        public string lib_id_restriction
        {
            get { return this._lib_id_restriction; }
            set { SetProperty(ref this._lib_id_restriction, value); }
        }

        public string Lib_restriction
        {
            get { return this._Lib_restriction; }
            set { SetProperty(ref this._Lib_restriction, value); }
        }

        public string Lib_sous_domaine
        {
            get { return this._Lib_sous_domaine; }
            set { SetProperty(ref this._Lib_sous_domaine, value); }
        }

        public Boolean chk_actif
        {
            get { return this._chk_actif; }
            set { SetProperty(ref this._chk_actif, value); }
        }

        public ObservableCollection<claXMLListeFiltre> list_filtres_visibilite
        {
            get { return this._list_filtres_visibilite; }
            // The reference is swapped without SetProperty, so replacing the whole collection
            // bypasses modelBase's handling, while the ObservableCollection still reports its own
            // item changes.
            set { this._list_filtres_visibilite = value; }
        }

        /// <summary>
        /// Stored independently of filtre_avance; turning this flag off does not clear the advanced
        /// filter text.
        /// </summary>
        public Boolean activer_filtre_avance
        {
            get { return this._activer_filtre_avance; }
            set { SetProperty(ref this._activer_filtre_avance, value); }
        }
        
        public string filtre_avance
        {
            get { return this._filtre_avance; }
            set { SetProperty(ref this._filtre_avance, value); }
        }

    }
}
