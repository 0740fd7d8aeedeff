/*
 * Defines two data holders that derive from modelBase. modelGroupeToolTip sends most of its
 * properties through SetProperty and marks them with NoChangeControl, but writes id_groupe
 * directly. modelMemoToolTip stores every property straight into its field, without SetProperty.
 * Neither constructor assigns anything, so values start at their field defaults until a caller
 * sets them.
 */
using System;
using System.Collections.ObjectModel;

namespace ReflexClient.Models
{
    public class modelGroupeToolTip : modelBase
    {
        private int _id_groupe;
        /// <summary>
        /// This is the only field with an initializer: lib_id_groupe starts as an empty string,
        /// while the other string fields start as null.
        /// </summary>
        private string _lib_id_groupe = "";
        private string _lib_groupe;
        private string _lib_nationalite;
        private int _nb_sites;
        private int _nb_salaries;
        private bool _est_favoris;
        private string _site_web;


        public modelGroupeToolTip()
        {
        }


        /// <summary>
        /// This setter writes the field directly instead of using SetProperty, and unlike the other
        /// properties of this class it has no NoChangeControl attribute.
        /// </summary>
        public int id_groupe
        {
            get => _id_groupe;
            set => _id_groupe = value;
        }

        /// <summary>
        /// From here to the end of the class, each property carries NoChangeControl and writes
        /// through SetProperty with a nameof string.
        /// </summary>
        [NoChangeControl]
        public string lib_id_groupe
        {
            get => _lib_id_groupe;
            set => this.SetProperty(ref _lib_id_groupe, value, nameof(lib_id_groupe));
        }

        [NoChangeControl]
        public string lib_groupe
        {
            get => _lib_groupe;
            set => this.SetProperty(ref _lib_groupe, value, nameof(lib_groupe));
        }

        [NoChangeControl]
        public string lib_nationalite
        {
            get => _lib_nationalite;
            set => this.SetProperty(ref _lib_nationalite, value, nameof(lib_nationalite));
        }

        [NoChangeControl]
        public int nb_sites
        {
            get => _nb_sites;
            set => this.SetProperty(ref _nb_sites, value, nameof(nb_sites));
        }

        [NoChangeControl]
        public int nb_salaries
        {
            get => _nb_salaries;
            set => this.SetProperty(ref _nb_salaries, value, nameof(nb_salaries));
        }

        [NoChangeControl]
        public bool est_favoris
        {
            get => _est_favoris;
            set => this.SetProperty(ref _est_favoris, value, nameof(est_favoris));
        }

        [NoChangeControl]
        public string site_web
        {
            get => _site_web;
            set => this.SetProperty(ref _site_web, value, nameof(site_web));
        }

    }




    /// <summary>
    /// Every property in this class is a plain wrapper around its field. Nothing goes through
    /// SetProperty, and no property has an attribute.
    /// </summary>
    public class modelMemoToolTip : modelBase
    {

        private int _id_memo;
        private string _lib_id_memo;
        private int _id_env;
        private int _id_table;
        private string _lib_table;
        private int _id_cle_table;
        private string _lib_soc_rattachee;
        private bool _annule;
        private int _id_categorie_memo;
        private string _lib_categorie_memo;
        private string _titre;
        private string _memo;
        /// <summary>
        /// The DateTime fields hold DateTime.MinValue until they are assigned, and the int ids hold
        /// 0.
        /// </summary>
        private DateTime _date_creation;
        private int _id_user_creation;
        private string _lib_user_creation;
        private DateTime _date_modif;
        private int _id_user_modif;
        private string _lib_user_modif;
        /// <summary>
        /// The collection stays null until list_pj is assigned. The setter keeps the reference it
        /// is given, so later changes the caller makes to that same collection are visible here.
        /// </summary>
        private ObservableCollection<modelPJ> _list_pj;

        public modelMemoToolTip()
        {
        }


        public int id_memo
        {
            get => _id_memo;
            set => _id_memo = value;
        }

        public string lib_id_memo
        {
            get => _lib_id_memo;
            set => _lib_id_memo = value;
        }

        public int id_env
        {
            get => _id_env;
            set => _id_env = value;
        }

        public int id_table
        {
            get => _id_table;
            set => _id_table = value;
        }

        public string lib_table
        {
            get => _lib_table;
            set => _lib_table = value;
        }

        public int id_cle_table
        {
            get => _id_cle_table;
            set => _id_cle_table = value;
        }

        public string lib_soc_rattachee
        {
            get => _lib_soc_rattachee;
            set => _lib_soc_rattachee = value;
        }

        public bool annule
        {
            get => _annule;
            set => _annule = value;
        }

        public int id_categorie_memo
        {
            get => _id_categorie_memo;
            set => _id_categorie_memo = value;
        }

        public string lib_categorie_memo
        {
            get => _lib_categorie_memo;
            set => _lib_categorie_memo = value;
        }

        public string titre
        {
            get => _titre;
            set => _titre = value;
        }

        public string memo
        {
            get => _memo;
            set => _memo = value;
        }

        public DateTime date_creation
        {
            get => _date_creation;
            set => _date_creation = value;
        }

        public int id_user_creation
        {
            get => _id_user_creation;
            set => _id_user_creation = value;
        }

        public string lib_user_creation
        {
            get => _lib_user_creation;
            set => _lib_user_creation = value;
        }

        public DateTime date_modif
        {
            get => _date_modif;
            set => _date_modif = value;
        }

        public int id_user_modif
        {
            get => _id_user_modif;
            set => _id_user_modif = value;
        }

        public string lib_user_modif
        {
            get => _lib_user_modif;
            set => _lib_user_modif = value;
        }

        /// <summary>
        /// Read list_pj on a new instance and you get null, not an empty collection, because
        /// neither the constructor nor the field creates one.
        /// </summary>
        public ObservableCollection<modelPJ> list_pj
        {
            get => _list_pj;
            set => _list_pj = value;
        }
    }

}
