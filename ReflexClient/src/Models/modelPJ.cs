/*
 * Describes one attachment: document and memo identifiers, the creating user, the file name and
 * extension, a new-file path, the original size and an icon image, plus flags for how a list shows
 * it. It is a plain class with no base type, so every setter only stores its value and raises no
 * change notification. modelDetailRdv keeps these items in its List_PJ collection.
 */
using ReflexClient.Common;
using System.Windows.Media.Imaging;


namespace ReflexClient.Models
{
    public class modelPJ
    {
        
        /// <summary>
        /// The identifiers start at -1, so an id that was never assigned can be told apart from
        /// zero.
        /// </summary>
        private int _Id_doc = -1;
        public int Id_doc
        {
            get { return _Id_doc; }
            set { _Id_doc = value; }
        }

        private int _Id_memo=-1;
        public int Id_memo
        {
            get { return _Id_memo; }
            set { _Id_memo = value; }
        }
        
        private int _Id_user_creation = -1;
        public int Id_user_creation
        {
            get { return _Id_user_creation; }
            set { _Id_user_creation = value; }
        }
        
        private string _Extension_doc = "";
        public string Extension_doc
        {
            get { return _Extension_doc; }
            set { _Extension_doc = value; }
        }

        private string _Chemin_Nouveau_fichier = "";
        public string Chemin_Nouveau_fichier
        {
            get { return _Chemin_Nouveau_fichier; }
            set { _Chemin_Nouveau_fichier = value; }
        }

        private string _Nom_fichier = "";
        public string Nom_fichier
        {
            get { return _Nom_fichier; }
            set { _Nom_fichier = value; }
        }

        private string _Nom_fichier_avec_extension = "";
        [NoChangeControl]
        public string Nom_fichier_avec_extension
        {
            get{ return _Nom_fichier_avec_extension;}
            set{ _Nom_fichier_avec_extension = value; }
        }
        
        private string _Libelle_complement="";
        public string Libelle_complement
        {
            get { return _Libelle_complement; }
            set { _Libelle_complement = value; }
        }
        
        /// <summary>
        /// The size has no initializer and starts at 0 until a caller sets it.
        /// </summary>
        private int _Taille_ori_ko;
        public int Taille_ori_ko
        {
            get { return _Taille_ori_ko; }
            set{ _Taille_ori_ko = value; }
        }

        private BitmapImage _Image_fichier;
        public BitmapImage Image_fichier
        {
            get{return _Image_fichier;}
            set { _Image_fichier = value; }
        }

        /// <summary>
        /// These display flags all start false, and nothing here computes them from the file
        /// fields, so a caller must set each one.
        /// </summary>
        private bool _IsFirstItem = false;
        public bool IsFirstItem
        { get { return this._IsFirstItem; }
            set { this._IsFirstItem = value; }
        }

        private bool _Bouton_Menu_est_visible = false;
        public bool Bouton_Menu_est_visible
        { get { return this._Bouton_Menu_est_visible; }
            set { this._Bouton_Menu_est_visible = value; }
        }

        private bool _Existe_dans_base_locale = false;
        public bool Existe_dans_base_locale
        { get { return this._Existe_dans_base_locale; }
            set { this._Existe_dans_base_locale = value; }
        }

        private bool _Est_Consultable = false;
        public bool Est_Consultable
        { get { return this._Est_Consultable; }
            set { this._Est_Consultable = value; }
        }

        private bool _Est_Supprimable = false;
        public bool Est_Supprimable
        { get { return this._Est_Supprimable; }
            set { this._Est_Supprimable = value; }
        }

        public modelPJ()
        {
        }
    }
}
