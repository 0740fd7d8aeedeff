/*
 * Three model classes each hold the state of one kind of agenda entry, and all derive from
 * CRM.modelEntiteBase. Most properties store into a private backing field through the base class's
 * SetProperty(ref field, value), so their assignments pass through one shared base method.
 * Identifiers, external-agenda UIDs, Id_origine_creation and
 * lbl_Info_Creation_Annonce/lbl_Info_Creation_Absence are auto-properties that skip it. Properties
 * tagged [NoChangeControl] carry labels, icons, pick lists and sync flags next to the stored
 * values. The classes share no state with one another; each repeats the chk_uid_non_trouve,
 * chk_recreer_agenda_externe and Est_Sync_Agenda_Externe trio.
 */
using System.Collections.Generic;
using System;
using System.ComponentModel;
using MahApps.Metro.IconPacks;
using System.Collections.ObjectModel;
using System.Windows.Media.Imaging;
using LiveCharts;

namespace ReflexClient.Models
{
  /// <summary>
  /// Holds one task record, with ids paired to [NoChangeControl] labels (id_societe/lib_societe,
  /// id_statut/lib_statut, id_priorite/lib_priorite), planning dates and external agenda UID state.
  /// No string field is initialised here, so titre, Description and the labels read null until
  /// assigned. The two classes below default most of their strings to empty text.
  /// </summary>
  public class modelDetailTache : CRM.modelEntiteBase
  {
    private string _lib_id_tache;
    private int _id_type_tache;
    private int _id_societe;
    private string _lib_societe;
    private int _id_opport;
    private string _lib_opport;
    private int _id_statut;
    private string _lib_statut;
    private PackIconMaterialKind _kind_img_statut;
    /// <summary>
    /// A plain List, not an ObservableCollection, so editing its items raises no collection
    /// notification. Only assigning a new list goes through SetProperty.
    /// </summary>
    private List<eStatutTache> _list_statut_basculable;
    private int _id_priorite;
    private string _lib_priorite;
    private BitmapImage _img_priorite;
    private string _Titre;
    private string _Description;
    private string _Note;
    /// <summary>
    /// DateTime is not nullable here, so an unassigned date reads as DateTime.MinValue rather than
    /// as an absent value.
    /// </summary>
    private DateTime _date_echeance;
    private string _text_date_echeance;
    private DateTime _date_planif;
    private DateTime _date_fin_planif;
    private bool _chk_journee_entiere;
    private string _text_date_planif;
    /// <summary>
    /// Int16, while the other ids are int, so a value coming from an int needs an explicit cast and
    /// anything above 32767 does not fit.
    /// </summary>
    private Int16 _id_user_agenda;
    private string _prenom_nom_user_agenda;
    private bool _chk_uid_non_trouve;
    private bool _chk_recreer_agenda_externe;
    private bool _Est_Sync_Agenda_Externe;
    private ObservableCollection<modelPJ> _List_PJ;
    private ObservableCollection<modelItemCboImg> _List_Statut;
    private ObservableCollection<modelItemCboImg> _List_Priorite;

    /// <summary>
    /// These three auto-properties bypass SetProperty, so assigning them does not go through the
    /// base class's handling.
    /// </summary>
    public int id_tache { get; set; }
    public string agenda_uid { get; set; }
    public string agenda_uid_orga { get; set; }

    [NoChangeControl]
    public string lib_id_tache
    {
      get { return _lib_id_tache; }
      set { SetProperty(ref _lib_id_tache, value); }
    }
    public int id_type_tache
    {
      get { return _id_type_tache; }
      set { SetProperty(ref _id_type_tache, value); }
    }

    public int id_societe
    {
      get { return _id_societe; }
      set { SetProperty(ref _id_societe, value); }
    }
    [NoChangeControl]
    public string lib_societe
    {
      get { return _lib_societe; }
      set { SetProperty(ref _lib_societe, value); }
    }

    public int id_opport
    {
      get { return _id_opport; }
      set { SetProperty(ref _id_opport, value); }
    }
    [NoChangeControl]
    public string lib_opport
    {
      get { return _lib_opport; }
      set { SetProperty(ref _lib_opport, value); }
    }
    public int id_statut
    {
      get { return _id_statut; }
      set { SetProperty(ref _id_statut, value); }
    }
    [NoChangeControl]
    public string lib_statut
    {
      get { return _lib_statut; }
      set { SetProperty(ref _lib_statut, value); }
    }
    [NoChangeControl]
    public PackIconMaterialKind kind_img_statut
    {
      get { return _kind_img_statut; }
      set { SetProperty(ref _kind_img_statut, value); }
    }
    [NoChangeControl]
    public List<eStatutTache> list_statut_basculable
    {
      get { return _list_statut_basculable; }
      set { SetProperty(ref _list_statut_basculable, value); }
    }
    public int id_priorite
    {
      get { return _id_priorite; }
      set { SetProperty(ref _id_priorite, value); }
    }
    [NoChangeControl]
    public string lib_priorite
    {
      get { return _lib_priorite; }
      set { SetProperty(ref _lib_priorite, value); }
    }
    [NoChangeControl]
    public BitmapImage img_priorite
    {
      get { return _img_priorite; }
      set { SetProperty(ref _img_priorite, value); }
    }

    public string titre
    {
      get { return _Titre; }
      set { SetProperty(ref _Titre, value); }
    }

    public string Description
    {
      get { return _Description; }
      set { SetProperty(ref _Description, value); }
    }
    public string Note
    {
      get { return _Note; }
      set { SetProperty(ref _Note, value); }
    }

    /// <summary>
    /// date_echeance and text_date_echeance are separate stored fields, so setting the date leaves
    /// the text unchanged until it is assigned too. The same holds for date_planif and
    /// text_date_planif.
    /// </summary>
    public DateTime date_echeance
    {
      get { return _date_echeance; }
      set { SetProperty(ref _date_echeance, value); }
    }
    public string text_date_echeance
    {
      get { return _text_date_echeance; }
      set { SetProperty(ref _text_date_echeance, value); }
    }
    public DateTime date_planif
    {
      get { return _date_planif; }
      set { SetProperty(ref _date_planif, value); }
    }
    public DateTime date_fin_planif
    {
      get { return _date_fin_planif; }
      set { SetProperty(ref _date_fin_planif, value); }
    }
    public bool chk_journee_entiere
    {
      get { return _chk_journee_entiere; }
      set { SetProperty(ref _chk_journee_entiere, value); }
    }
    public string text_date_planif
    {
      get { return _text_date_planif; }
      set { SetProperty(ref _text_date_planif, value); }
    }
    public Int16 id_user_agenda
    {
      get { return _id_user_agenda; }
      set { SetProperty(ref _id_user_agenda, value); }
    }
    public string prenom_nom_user_agenda
    {
      get { return _prenom_nom_user_agenda; }
      set { SetProperty(ref _prenom_nom_user_agenda, value); }
    }
    public bool chk_uid_non_trouve
    {
      get { return _chk_uid_non_trouve; }
      set { SetProperty(ref _chk_uid_non_trouve, value); }
    }
    public bool chk_recreer_agenda_externe
    {
      get { return _chk_recreer_agenda_externe; }
      set { SetProperty(ref _chk_recreer_agenda_externe, value); }
    }
    /// <summary>
    /// Auto-property, so its value is stored without passing through SetProperty, the same as on
    /// modelDetailAbsence.
    /// </summary>
    [NoChangeControl]
    public int Id_origine_creation { get; set; }
    [NoChangeControl]
    public bool Est_Sync_Agenda_Externe
    {
      get { return _Est_Sync_Agenda_Externe; }
      set { SetProperty(ref _Est_Sync_Agenda_Externe, value); }
    }
    /// <summary>
    /// The three collection setters assign the field directly instead of calling SetProperty, so
    /// replacing a whole collection skips SetProperty. Additions and removals inside a collection
    /// are reported only by ObservableCollection's own CollectionChanged event.
    /// </summary>
    [NoChangeControl]
    public ObservableCollection<modelPJ> List_PJ
    {
      get { return _List_PJ; }
      set { _List_PJ = value; }
    }
    [NoChangeControl]
    public ObservableCollection<modelItemCboImg> List_Statut
    {
      get { return _List_Statut; }
      set { _List_Statut = value; }
    }
    [NoChangeControl]
    public ObservableCollection<modelItemCboImg> List_Priorite
    {
      get { return _List_Priorite; }
      set { _List_Priorite = value; }
    }
  }


  /// <summary>
  /// Holds one annonce record with a Date_debut/Date_fin pair and a Planifie flag. Unlike the other
  /// two classes, it has no id_user_agenda and no Id_origine_creation. Its strings start as empty
  /// text, except _TextDatesDebFin, which starts null.
  /// </summary>
  public class modelDetailAnnonce : CRM.modelEntiteBase
  {
    private string _lib_id_annonce = "";
    /// <summary>
    /// A fresh instance holds -5, not 0, here until Id_Groupe_User is assigned.
    /// </summary>
    private int _Id_Groupe_User = -5;
    private string _Titre = "";
    private bool _Planifie;
    private DateTime _Date_debut;
    private DateTime _Date_fin;
    private string _TextDatesDebFin;
    private string _Description = "";
    private bool _chk_uid_non_trouve;
    private bool _chk_recreer_agenda_externe;
    private bool _Est_Sync_Agenda_Externe;

    public int id_annonce { get; set; }
    /// <summary>
    /// Initialised to empty text, so a record without an external UID reads "" rather than null. In
    /// contrast, modelDetailTache.agenda_uid starts null.
    /// </summary>
    public string agenda_uid { get; set; } = "";

    [NoChangeControl]
    public string lib_id_annonce
    {
      get { return _lib_id_annonce; }
      set { SetProperty(ref _lib_id_annonce, value); }
    }

    public int Id_Groupe_User
    {
      get { return _Id_Groupe_User; }
      set { SetProperty(ref _Id_Groupe_User, value); }
    }
    public string Titre
    {
      get { return _Titre; }
      set { SetProperty(ref _Titre, value); }
    }

    public bool Planifie
    {
      get { return _Planifie; }
      set { SetProperty(ref _Planifie, value); }
    }
    public DateTime Date_debut
    {
      get { return _Date_debut; }
      set { SetProperty(ref _Date_debut, value); }
    }
    public DateTime Date_fin
    {
      get { return _Date_fin; }
      set { SetProperty(ref _Date_fin, value); }
    }
    /// <summary>
    /// TextDatesDebFin is stored, not computed from Date_debut and Date_fin, so changing either
    /// date leaves it as it was until it is assigned itself.
    /// </summary>
    [NoChangeControl]
    public string TextDatesDebFin
    {
      get { return _TextDatesDebFin; }
      set { SetProperty(ref _TextDatesDebFin, value); }
    }

    public string Description
    {
      get { return _Description; }
      set { SetProperty(ref _Description, value); }
    }
    
    /// <summary>
    /// Auto-property defaulted to empty text; its assignments skip SetProperty.
    /// </summary>
    [NoChangeControl]
    public string lbl_Info_Creation_Annonce { get; set; } = "";
    public bool chk_uid_non_trouve
    {
      get { return _chk_uid_non_trouve; }
      set { SetProperty(ref _chk_uid_non_trouve, value); }
    }
    public bool chk_recreer_agenda_externe
    {
      get { return _chk_recreer_agenda_externe; }
      set { SetProperty(ref _chk_recreer_agenda_externe, value); }
    }
    [NoChangeControl]
    public bool Est_Sync_Agenda_Externe
    {
      get { return _Est_Sync_Agenda_Externe; }
      set { SetProperty(ref _Est_Sync_Agenda_Externe, value); }
    }
  }

  /// <summary>
  /// Holds one absence record with id_motif_absence, ComplementPublic and TitrePrive, a
  /// Date_debut/Date_fin pair with chk_Journee_entiere, and the id_user_agenda it belongs to. It
  /// also carries the same external-sync flags as the other two classes.
  /// </summary>
  public class modelDetailAbsence : CRM.modelEntiteBase
  {
    private string _lib_id_absence = "";
    private int _id_motif_absence;
    private string _ComplementPublic = "";
    private string _TitrePrive = "";
    private DateTime _Date_debut;
    private DateTime _Date_fin;
    private string _TextDatesDebFin;
    private bool _chk_Journee_entiere;
    private Int16 _id_user_agenda;
    private string _prenom_nom_user_agenda = "";
    private bool _chk_uid_non_trouve;
    private bool _chk_recreer_agenda_externe;
    private bool _Est_Sync_Agenda_Externe;

    /// <summary>
    /// id_absence and agenda_uid are auto-properties set without SetProperty, and agenda_uid starts
    /// as empty text.
    /// </summary>
    public int id_absence { get; set; }
    public string agenda_uid { get; set; } = "";

    [NoChangeControl]
    public string lib_id_absence
    {
      get { return _lib_id_absence; }
      set { SetProperty(ref _lib_id_absence, value); }
    }

    public int id_motif_absence
    {
      get { return _id_motif_absence; }
      set { SetProperty(ref _id_motif_absence, value); }
    }

    public string ComplementPublic
    {
      get { return _ComplementPublic; }
      set { SetProperty(ref _ComplementPublic, value); }
    }
    public string TitrePrive
    {
      get { return _TitrePrive; }
      set { SetProperty(ref _TitrePrive, value); }
    }

    public DateTime Date_debut
    {
      get { return _Date_debut; }
      set { SetProperty(ref _Date_debut, value); }
    }
    public DateTime Date_fin
    {
      get { return _Date_fin; }
      set { SetProperty(ref _Date_fin, value); }
    }
    /// <summary>
    /// As in modelDetailAnnonce, this text is kept apart from the two dates and is not refreshed
    /// when they change.
    /// </summary>
    [NoChangeControl]
    public string TextDatesDebFin
    {
      get { return _TextDatesDebFin; }
      set { SetProperty(ref _TextDatesDebFin, value); }
    }
    public bool chk_Journee_entiere
    {
      get { return _chk_Journee_entiere; }
      set { SetProperty(ref _chk_Journee_entiere, value); }
    }
    /// <summary>
    /// Int16, like modelDetailTache.id_user_agenda, so both classes store the agenda user id in the
    /// same narrower type.
    /// </summary>
    public Int16 id_user_agenda
    {
      get { return _id_user_agenda; }
      set { SetProperty(ref _id_user_agenda, value); }
    }
    public string prenom_nom_user_agenda
    {
      get { return _prenom_nom_user_agenda; }
      set { SetProperty(ref _prenom_nom_user_agenda, value); }
    }
    /// <summary>
    /// Auto-property defaulted to empty text and tagged [NoChangeControl]; assigning it skips
    /// SetProperty.
    /// </summary>
    [NoChangeControl]
    public string lbl_Info_Creation_Absence { get; set; } = "";
    public bool chk_uid_non_trouve
    {
      get { return _chk_uid_non_trouve; }
      set { SetProperty(ref _chk_uid_non_trouve, value); }
    }
    public bool chk_recreer_agenda_externe
    {
      get { return _chk_recreer_agenda_externe; }
      set { SetProperty(ref _chk_recreer_agenda_externe, value); }
    }
    /// <summary>
    /// Stored without SetProperty, like the same property on modelDetailTache.
    /// </summary>
    [NoChangeControl]
    public int Id_origine_creation { get; set; }
    [NoChangeControl]
    public bool Est_Sync_Agenda_Externe
    {
      get { return _Est_Sync_Agenda_Externe; }
      set { SetProperty(ref _Est_Sync_Agenda_Externe, value); }
    }
  }



}
