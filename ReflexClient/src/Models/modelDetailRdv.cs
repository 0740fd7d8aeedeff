/*
 * Models for an appointment's details, its participants and its attachments, together with the
 * change-tracking base class modelBase. modelBase.AcceptChanges stores the result of
 * GetActualValues as a snapshot. HasChanges then compares current property values against that
 * snapshot. The whole-object check skips properties marked NoChangeControl and properties of
 * generic type. Until AcceptChanges runs the snapshot is empty, so HasChanges(name) and the base
 * HasChanges() both return false. modelCube wraps one claCubeDoc_v4, and modelItemCboImg is a
 * plain id, image and label triple.
 */
using ReflexClient.Common;
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Media.Imaging;
using System.Windows;
using System.Windows.Controls;
using ReflexClient.Fenetres;
using System.Collections.ObjectModel;
using CalreVo.Wpf;
using ReflexClient.Models.CRM;


namespace ReflexClient.Models
{
    /// <summary>
    /// Holds one appointment for editing. Setters that call SetProperty go through the base class's
    /// notifying setter; the rest assign the field directly and raise nothing. Lookup and display
    /// values carry NoChangeControl, so a change check that honours the attribute ignores them.
    /// </summary>
    public class modelDetailRdv : modelEntiteBase
    {
        private int _id_rdv;
        public int id_rdv
        {
            get { return _id_rdv; }
            set
            {_id_rdv = value;}
        }

        /// <summary>
        /// Both agenda identifiers start as empty strings rather than null and use direct setters
        /// without SetProperty.
        /// </summary>
        private string _agenda_uid="";
        public string agenda_uid
        {
            get { return _agenda_uid; }
            set{_agenda_uid = value;}
        }

        private string _agenda_uid_orga="";
        public string agenda_uid_orga
        {
            get { return _agenda_uid_orga; }
            set{_agenda_uid_orga = value;}
        }
        
        #region [Propriétés de l'user relatif à l'agenda]
        /// <summary>
        /// All four agenda-user properties use plain setters and carry NoChangeControl, so filling
        /// them in never counts as an edit.
        /// </summary>
        private short _Id_user_agenda = 0; /* id user de l/agenda consulté calendar = > 0/ tache = > id user feuille de tache */
        [NoChangeControl]
        public short Id_user_agenda
        {
            get{return _Id_user_agenda;}
            set{_Id_user_agenda = value;}
        }

        private string _Nom_user_agenda = ""; /* Nom de l'user de l/agenda consulté calendar = > 0/ tache = > id user feuille de tache */
        [NoChangeControl]
        public string Nom_user_agenda
        {
            get{return _Nom_user_agenda;}
            set{_Nom_user_agenda = value;}
        }

        private string _Email_user_agenda = ""; /* Email de l'user de l/agenda consulté calendar = > 0/ tache = > id user feuille de tache */
        [NoChangeControl]
        public string Email_user_agenda
        {
            get{return _Email_user_agenda;}
            set{_Email_user_agenda = value;}
        }

        /// <summary>
        /// No initializer sets this image, so readers must handle null until a caller assigns it.
        /// </summary>
        private byte[] _Image_user_agenda = null; /* image image de l'user de l/agenda consulté calendar = > 0/ tache = > id user feuille de tache */
        [NoChangeControl]
        public byte[] Image_user_agenda
        {
            get{return _Image_user_agenda;}
            set{_Image_user_agenda = value;}
        }
        #endregion

        //Pour pouvoir redemander un rdv venant d'outlook ou d'une autre agenda de la meme origine, on indique l'origine via cette propriété. 
        private int _Id_origine_creation;
        [NoChangeControl]
        public int Id_origine_creation
        {
            get { return _Id_origine_creation; }
            set { _Id_origine_creation = value; }
        }

        private bool _Personne_Invitation_Est_Identifie;
        [NoChangeControl]
        public bool Personne_Invitation_Est_Identifie
        {
            get { return _Personne_Invitation_Est_Identifie; }
            set { _Personne_Invitation_Est_Identifie = value; }
        }

        private string _Email_Invitation = "";
        [NoChangeControl]
        public string Email_Invitation
        {
            get { return _Email_Invitation; }
            set
            { _Email_Invitation  = value; }
        }



        
        /// <summary>
        /// These flags have no initializer and start false; the model only stores them and never
        /// derives them from other fields.
        /// </summary>
        private bool _Est_User_Connecte;
        [NoChangeControl]
        public bool Est_User_Connecte
        {

            get { return _Est_User_Connecte; }
            set { _Est_User_Connecte = value; }
        }


        private bool _Est_Invitation;
        [NoChangeControl]
        public bool Est_Invitation
        {

            get { return _Est_Invitation; }
            set { _Est_Invitation = value; }
        }

        private bool _Est_Occurrence;
        [NoChangeControl]
        public bool Est_Occurrence
        {

            get { return _Est_Occurrence; }
            set { _Est_Occurrence = value; }
        }

         private string _Lib_Occurrence="";
        [NoChangeControl]
        public string Lib_Occurrence
        {

            get { return _Lib_Occurrence; }
            set { _Lib_Occurrence = value; }
        }
        


        /*Texte qui sert de valeur dans le cbo outlook*/
        private string _lib_id_rdv = "";
        [NoChangeControl]
        public string lib_id_rdv
        {
            get { return _lib_id_rdv; }
            // The setter notifies through SetProperty, but NoChangeControl still keeps this
            // property out of the whole-object change check.
            set { SetProperty(ref _lib_id_rdv, value); }
        }

        private int _id_fam_rdv ;
        public int id_fam_rdv
        {
            get{return  _id_fam_rdv ;}
            set{SetProperty(ref _id_fam_rdv ,value);}
        }

        /// <summary>
        /// The company is tracked through its id only: lib_Societe is NoChangeControl, so picking
        /// another company shows as a change through id_Societe alone.
        /// </summary>
        private int _id_Societe;
        public int id_Societe
        {
            get { return _id_Societe; }
            set { SetProperty(ref _id_Societe, value); }
        }

        private string _lib_Societe = "";
        [NoChangeControl]
        public string lib_Societe
        {
            get { return _lib_Societe; }
            set {SetProperty(ref _lib_Societe, value); }
        }

        /// <summary>
        /// The same pairing applies to the opportunity: id_Opport is compared, while lib_Opport is
        /// ignored by the change check.
        /// </summary>
        private int _id_Opport;
        public int id_Opport
        {
            get { return _id_Opport; }
            set { SetProperty(ref _id_Opport, value); }
        }

        private string _lib_Opport = "";
        [NoChangeControl]
        public string lib_Opport
        {
            get { return _lib_Opport; }
            set { SetProperty(ref _lib_Opport, value); }
        }


        private string _Titre = "";
        public string Titre
        { 
            get { return _Titre; }
            set { SetProperty(ref _Titre, value); } 
        }

        

        private string _Lieu = "";
        public string Lieu
        { 
            get { return _Lieu; }
            set { SetProperty(ref _Lieu, value); } 
        }

        private string _Description = "";
        public string Description
        { 
            get { return _Description; }
            set { SetProperty(ref _Description, value); } 
        }

        private string _Note = "";
        public string Note
        { 
            get { return _Note; }
            set { SetProperty(ref _Note, value); } 
        }
        

        private bool _chk_Confirme;
        public bool chk_Confirme
        {
            get { return _chk_Confirme; }
            set {SetProperty(ref _chk_Confirme, value); }
        }

        /// <summary>
        /// Both dates start at Constantes.ctDATE_MIN. Nothing here checks that Date_fin is not
        /// earlier than Date_debut.
        /// </summary>
        private DateTime _Date_debut = Constantes.ctDATE_MIN;
        public DateTime Date_debut
        {
            get { return _Date_debut; }
            set { SetProperty(ref _Date_debut, value); }
        }

        private DateTime _Date_fin = Constantes.ctDATE_MIN;
        public DateTime Date_fin
        {
            get { return _Date_fin; }
            set { SetProperty(ref _Date_fin, value); }
        }

        /// <summary>
        /// A new instance is all-day by default, and chk_Agenda_a_synchroniser below also starts
        /// true.
        /// </summary>
        private bool _chk_Journee_entiere = true;
        public bool chk_Journee_entiere
        {
            get { return _chk_Journee_entiere; }
            set { SetProperty(ref _chk_Journee_entiere, value); }
        }


        private string _TimeZone = "";
        public string TimeZone
        {
            get { return _TimeZone; }
            set { SetProperty(ref _TimeZone, value); }
        }

        private bool _chk_Agenda_a_synchroniser = true;
        public bool chk_Agenda_a_synchroniser
        {
            get { return _chk_Agenda_a_synchroniser; }
            set { SetProperty(ref _chk_Agenda_a_synchroniser, value); }
        }
        
        
             

        private bool _chk_uid_non_trouve = false;
        public bool chk_uid_non_trouve
        { 
            get { return _chk_uid_non_trouve; }
            set { SetProperty(ref _chk_uid_non_trouve, value); } 
        }

        private bool _chk_recreer_agenda_externe = false;
        public bool chk_recreer_agenda_externe
        {
            get { return _chk_recreer_agenda_externe; }
            set { SetProperty(ref _chk_recreer_agenda_externe, value); }
        }

        /// <summary>
        /// Without an initializer this holds the enum's zero value.
        /// </summary>
        private eReponseRdv _Reponse ;
        public eReponseRdv Reponse
        {
            get { return _Reponse; }
            set
            {
                SetProperty(ref _Reponse, value);
            }
        }

        /// <summary>
        /// LibReponse is a separate field and is never derived from Reponse, so whoever sets one
        /// must keep the other in step. Only Reponse counts toward HasChanges.
        /// </summary>
        private string _LibReponse = "";
        /// <summary>
        /// corespond à _Reponse pour le sérialiser en xml
        /// </summary>
        [NoChangeControl]
        public string LibReponse
        {
            get { return _LibReponse; }
            set
            {
                SetProperty(ref _LibReponse, value);
            }
         }

        /// <summary>
        /// The dates text is not recomputed when Date_debut or Date_fin change; a caller has to set
        /// it.
        /// </summary>
        private string _TextDatesDebFin = "";
        [NoChangeControl]
        public string TextDatesDebFin
        {
            get { return _TextDatesDebFin; }
            set
            {
                 SetProperty(ref _TextDatesDebFin, value);
            }
         }

        //Info opérateur concernant agenda 
        private int _Id_Table_Personne_Invitation = 0;
        [NoChangeControl]
        public int Id_Table_Personne_Invitation
        {
            get{ return _Id_Table_Personne_Invitation;}
            set{ SetProperty(ref _Id_Table_Personne_Invitation, value);}
        }

        private int _Id_Personne_Invitation = 0;
        [NoChangeControl]
        public int Id_Personne_Invitation
        {
            get { return _Id_Personne_Invitation; }
            set { SetProperty(ref _Id_Personne_Invitation, value); }
        }

        /// <summary>
        /// Unlike the other invitation fields, this name has no NoChangeControl, so editing it
        /// counts as a change.
        /// </summary>
        private string _Nom_Personne_Invitation="";
        public string Nom_Personne_Invitation
        {
			get { return _Nom_Personne_Invitation; }
            set { SetProperty(ref _Nom_Personne_Invitation , value); }
        }
        


        private byte[] _Image_Personne_Invitation;
        [NoChangeControl]
        public byte[] Image_Personne_Invitation
        {
            get { return _Image_Personne_Invitation; }
            set{ SetProperty(ref _Image_Personne_Invitation , value); }

        }


        /// <summary>
        /// Replacing either collection assigns the field directly and raises no SetProperty
        /// notification. Generic collections are also skipped by the whole-object change check, so
        /// edits inside them are not reported there.
        /// </summary>
        private ObservableCollection<modelDetailRdvParticip> _List_Particip;
         [NoChangeControl]
        public ObservableCollection<modelDetailRdvParticip> List_Particip
        {
            get { return _List_Particip; }
            set { _List_Particip = value; }
        }

        private ObservableCollection<modelPJ> _List_PJ;
        [NoChangeControl]
        public ObservableCollection<modelPJ> List_PJ
        {
            get { return _List_PJ; }
            set { _List_PJ = value; }
        }

        /// <summary>
        /// Both collections start empty rather than null; the setters still accept any value,
        /// including null.
        /// </summary>
        public modelDetailRdv()
        {
            /*Pour la gestion des particip*/
            List_Particip = new ObservableCollection<modelDetailRdvParticip>();
             /*Pour la gestion des pj*/
            List_PJ = new ObservableCollection<modelPJ>();
        }
    }

    /// <summary>
    /// One participant of an appointment. Its identifiers start at -1 rather than 0, while Email,
    /// Reponse and IsFirstItem use direct setters that raise no SetProperty notification.
    /// </summary>
    public class modelDetailRdvParticip : modelEntiteBase
    {
       
        private int _Id_rdv_particip = -1;
        public int Id_rdv_particip
        {
            get{return _Id_rdv_particip;}
            set
            {_Id_rdv_particip = value;}
        }

        private Int16 _Id_table = -1;
        public Int16 Id_table
        {
            get{return _Id_table; }
            set{SetProperty(ref _Id_table, value);}
        }

        private int _Id_enreg = -1;
        public int Id_enreg
        {
            get{return _Id_enreg; }
            set{ SetProperty(ref  _Id_enreg ,value);}
        }

        private bool _Est_Identifie = false;
        public bool Est_Identifie
        {
            get{return _Est_Identifie; }
            set{SetProperty(ref _Est_Identifie, value);}
        }

        private string _Nom_prenom = "";
         public string Nom_prenom
         { 
            get { return _Nom_prenom; }
            set { SetProperty(ref _Nom_prenom, value); } 
         }

        private string _Email = "";
        public string Email
        { 
            get { return _Email; }
            set {_Email = value;} 
        }

        /// <summary>
        /// The image starts null until a caller supplies the bytes.
        /// </summary>
        private byte[] _Image_personne = null;
        public byte[] Image_personne
        {
            get { return _Image_personne; }
            set { SetProperty(ref _Image_personne, value); }
        }

        private eReponseRdv _Reponse ;
        public eReponseRdv Reponse
        {
            get { return _Reponse; }
            set { _Reponse = value; }
        }
        private bool _IsFirstItem = false;
        public bool IsFirstItem
        { get { return _IsFirstItem; }
            set { _IsFirstItem = value; }
        }
        public modelDetailRdvParticip()
        {


        }
    }
 
    
    /// <summary>
    /// A marker attribute that HasChanges(Dictionary) reads to skip a property. GetActualValues
    /// still records marked properties, and HasChanges(string) does not consult the attribute.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class NoChangeControl : Attribute
    {


    }

    public partial class modelBase :ObservableObject
    {
         //**  les valeurs d'origines lors de l'affectation du modèle. */
         protected Dictionary<string, object> _OriginalValues = new Dictionary<string, object>();
         public  modelBase(){}
 

         /// <summary>
         /// Replaces the snapshot with a fresh dictionary. Calling it after loading or saving makes
         /// later HasChanges calls compare against that state.
         /// </summary>
         public void AcceptChanges()
         { _OriginalValues = GetActualValues(); }

         /// <summary>
         /// The current value of each property; a collection is copied into a list of its items,
         /// so later changes to it stay visible to HasChanges.
         /// </summary>
         public Dictionary<string, object> GetActualValues()
         {
             var values = new Dictionary<string, object>();
             foreach (System.Reflection.PropertyInfo property in this.GetType().GetProperties())
             {
                 // Write-only properties and indexers are skipped, since GetValue with no index
                 // arguments fails on an indexer. A name seen twice, such as a property hidden
                 // with new, keeps only the first one GetProperties returns.
                 if (!property.CanRead || property.GetIndexParameters().Length > 0 || values.ContainsKey(property.Name))
                 { continue; }
                 object value = property.GetValue(this, null);
                 // Strings are enumerable characters but are stored as they are, so they compare
                 // by value.
                 if (value is System.Collections.IEnumerable items && !(value is string))
                 {
                     // The list holds the same item references, so a change inside an item's own
                     // fields leaves the snapshot matching.
                     var list = new List<object>();
                     foreach (object item in items) { list.Add(item); }
                     value = list;
                 }
                 values[property.Name] = value;
             }
             return values;
         }


        /// <summary>
        /// Checks one property against the AcceptChanges snapshot, whatever its attributes or type.
        /// </summary>
        public bool HasChanges(string p_PropertyName)
        { return HasChanges(this._OriginalValues, p_PropertyName); }

         /// <summary>
         /// Verify if the property has been modified.
         /// </summary>
         /// <param name="p_Values"></param>
         /// <param name="p_PropertyName"></param>
         /// <returns></returns>
         public bool HasChanges(Dictionary<string, object> p_Values, string p_PropertyName)
         {
             System.Reflection.PropertyInfo property = this.GetType().GetProperty(p_PropertyName);
             // An unknown name, or one absent from the snapshot, gives false instead of throwing.
             if (!p_Values.ContainsKey(p_PropertyName) || property == null)
             { return false; }


             // Static Equals treats two nulls as equal and otherwise uses the stored value's
             // Equals. For example, Titre snapshotted as "A" and set to "B" gives true; set back
             // to "A" it gives false again.
             return !(Equals(p_Values[p_PropertyName], property.GetValue(this, null)));
         }
 
         /// <summary>
         /// Verify if any property has been modified.
         /// </summary>
         /// <returns></returns>
         public bool HasChanges()
         {   return HasChanges(this._OriginalValues);}
 


         /// <summary>
         /// Verify if any property has been modified.
         /// </summary>
         /// <param name="p_Values"></param>
         /// <returns></returns>
         public virtual bool HasChanges(Dictionary<string, object> p_Values)
         {
             System.Reflection.PropertyInfo[] properties = this.GetType().GetProperties();
             for (int i = 0; i < properties.Length; i++)
             {

                 System.Reflection.PropertyInfo property = properties[i];
 
                 // Passing false reads only attributes declared on the property itself.
                 if (property.GetCustomAttribute(typeof(NoChangeControl), false) != null)
                 { continue; }
 
                 // IsGenericType also matches Nullable types such as int?, so those properties are
                 // never compared here.
                 if (!p_Values.ContainsKey(property.Name) || property.PropertyType.IsGenericType)
                 { continue; }
 
                 // Stops at the first differing property and returns true without checking the
                 // rest.
                 if (!Equals(p_Values[property.Name], property.GetValue(this, null)))
                 {   return true; }
             }
 
             // Reached when nothing differs, which also covers an empty snapshot.
             return false;
         }
    }

    /// <summary>
    /// Builds its claCubeDoc_v4 from the cube type given to the constructor. The Doc setter swaps
    /// the document without notification.
    /// </summary>
    public class modelCube : modelBase
    {
        private claCubeDoc_v4 _Doc;
        public modelCube(eTypeCube p_TypeCube)
        {
            this._Doc = new claCubeDoc_v4(p_TypeCube);
        }
        public claCubeDoc_v4 Doc
        {
            get { return this._Doc; }
            set { this._Doc = value; }
        }
    }


    public class modelItemCboImg
    {
        private int _id;
        public int Id
        {
            get{return _id;}
            set{_id = value;}
        }
        
        private BitmapImage _Img;
        public BitmapImage Img
        {
            get{return _Img;}
            set{_Img = value;}
        }
        
        private string _Lib="";
        public string Lib
        {
            get{return _Lib;}
            set{_Lib = value;}
        }

        /// <summary>
        /// All three values are fixed at construction, and the setters stay public for later
        /// changes.
        /// </summary>
        public modelItemCboImg(int p_id, BitmapImage p_img, string p_lib)
        {
            Id = p_id;
            Lib = p_lib;
            Img = p_img;
        }
    }
}
