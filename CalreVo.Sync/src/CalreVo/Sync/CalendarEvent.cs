using System;
using System.Collections.Generic;

namespace CalreVo.Sync
{
   /// <summary>Classe représentant un événement de calendrier sous forme de modèle.</summary>
   public class CalendarEvent
   {
      /// <summary>Séparateur servant à espacer deux mots dans une phrase.</summary>
      private const string cSepMot = " ";

      /// <summary>Séparateur servant à séparer plusieurs attributs dans une même phrase.</summary>
      private const string cSepAttr = ";";

      /// <summary>Format des dates utilisé par les UID des événements récurrents.</summary>
      private const string cFmtUidRecurr = "yyyy-MM-ddTHH:mm";

      /// <summary>Séparateur entre l'UID parent et la date dans l'UID d'une occurrence.</summary>
      private const string cSepUidOcc = "@CybeNo_CEI_";

      /// <summary>Liste d'objet de type <seealso cref="claParticipant"/>.</summary>
      private List<claParticipant> mListeParticipant;

      /// <summary>Heure de modification de l'événement.</summary>
      /// <remarks>Doit être en UTC!</remarks>
      private DateTime mDateModifUtc;

      /// <summary>
      /// Heure de début théorique reçue à l'initialisation (pour les événements récurrents: heure
      /// de début de l'occurrence).
      /// </summary>
      private DateTime? mDateDebTheoriqueUtc;

      /// <summary>
      /// Attribut servant à s'assurer que la valeur des propriétés ne seront pas modifiées avec un
      /// objet de type CalendarEvent dont le contenu est invalide.
      /// </summary>
      private bool mEstInit;

      /// <summary>UID de l'événement.</summary>
      private string mICalUid;

      /// <summary>UID original de l'événement donné par son concepteur/créateur.</summary>
      private string mIcalUidOriginal;

      /// <summary>UID de l'événement du point de vue de l'organisateur.</summary>
      private string mIcalUidOrganisateur;

      /// <summary>UID brut de l'événement, tel que reçu.</summary>
      private string mIcalUidBrut;

      /// <summary>Titre de l'événement.</summary>
      private string mTitre;

      /// <summary>Description de l'événement.</summary>
      private string mDescription;

      /// <summary>Heure de début de l'événement.</summary>
      /// <remarks>Doit être en UTC!</remarks>
      private DateTime mDateDebUtc;

      /// <summary>Heure de fin de l'événement.</summary>
      /// <remarks>Doit être en UTC!</remarks>
      private DateTime mDateFinUtc;

      /// <summary>Lieu de l'événement.</summary>
      private string mLieu;

      /// <summary>Valeur indiquant si l'événement dure toute la journée sans horaire précis.</summary>
      private bool mTouteJournee;

      /// <summary>Valeur indiquant l'importance de l'événement.</summary>
      private eTypeEvt mTypeEvt;

      /// <summary>Valeur indiquant si l'utilisateur synchronisé est celui qui a organisé l'événement.</summary>
      private bool mUserSyncEstOrganisateur;

      /// <summary>Adresse courriel de l'utilisateur considéré comme l'organisateur de l'événement.</summary>
      private string mAdrEmailOrganisateur;

      /// <summary>Valeur indiquant si l'événement est considéré annulé.</summary>
      private bool mEvtEstAnnule;

      /// <summary>Valeur indiquant si l'événement est récurrent.</summary>
      private bool mEstRecurrence;

      /// <summary>
      /// Heure de début théorique de l'événement (pour les événements récurrents: heure de début
      /// de l'occurrence de l'événement représenté par l'événement réel).
      /// </summary>
      private DateTime? mDateDebTheoriqueOccUtc;

      /// <summary>Liste des participants de l'événement.</summary>
      public List<claParticipant> ListeParticipant
      {
         get
         {
            return mListeParticipant;
         }
      }

      /// <summary>UID de l'événement.</summary>
      public string ICalUid
      {
         get { return mICalUid; }
         internal set { mICalUid = value; }
      }

      /// <summary>UID original de l'événement donné par son concepteur/créateur.</summary>
      public string IcalUidOriginal
      {
         get { return mIcalUidOriginal; }
         internal set { mIcalUidOriginal = value; }
      }

      /// <summary>UID de l'événement du point de vue de l'organisateur.</summary>
      public string IcalUidOrganisateur
      {
         get { return mIcalUidOrganisateur; }
         internal set { mIcalUidOrganisateur = value; }
      }

      /// <summary>UID brut de l'événement, tel que reçu.</summary>
      public string IcalUidBrut
      {
         get { return mIcalUidBrut; }
         internal set { mIcalUidBrut = value; }
      }

      /// <summary>Titre de l'événement.</summary>
      public string Titre
      {
         get { return mTitre; }
         private set { mTitre = value; }
      }

      /// <summary>Description de l'événement.</summary>
      public string Description
      {
         get { return mDescription; }
         private set { mDescription = value; }
      }

      /// <summary>Heure de début de l'événement.</summary>
      /// <remarks>L'heure est en UTC.</remarks>
      public DateTime DateDebUtc
      {
         get { return mDateDebUtc; }
         private set { mDateDebUtc = value; }
      }

      /// <summary>Heure de fin de l'événement.</summary>
      /// <remarks>L'heure est en UTC.</remarks>
      public DateTime DateFinUtc
      {
         get { return mDateFinUtc; }
         private set { mDateFinUtc = value; }
      }

      /// <summary>
      /// Heure de la dernière modification apportée à l'événement.
      /// </summary>
      public DateTime DateModifUtc
      {
         get
         {
            return mDateModifUtc;
         }
      }

      public string Lieu
      {
         get { return mLieu; }
         private set { mLieu = value; }
      }

      public bool TouteJournee
      {
         get { return mTouteJournee; }
         private set { mTouteJournee = value; }
      }

      /// <summary>
      /// Valeur indiquant l'importance de l'événement.
      /// </summary>
      public eTypeEvt TypeEvt
      {
         get { return mTypeEvt; }
         private set { mTypeEvt = value; }
      }

      /// <summary>Valeur indiquant si l'utilisateur synchronisé est celui qui a organisé l'événement.
      /// </summary>
      public bool UserSyncEstOrganisateur
      {
         get { return mUserSyncEstOrganisateur; }
         private set { mUserSyncEstOrganisateur = value; }
      }

      /// <summary>Adresse courriel de l'utilisateur considéré comme l'organisateur de l'événement.
      /// </summary>
      public string AdrEmailOrganisateur
      {
         get { return mAdrEmailOrganisateur; }
         private set { mAdrEmailOrganisateur = value; }
      }

      /// <summary>Valeur indiquant si l'événement est annulé ou non.</summary>
      public bool EvtEstAnnule
      {
         get { return mEvtEstAnnule; }
         internal set { mEvtEstAnnule = value; }
      }

      /// <summary>Valeur indiquant si l'événement est une récurrence</summary>
      public bool EstRecurrence
      {
         get { return mEstRecurrence; }
         private set { mEstRecurrence = value; }
      }

      /// <summary>
      /// Heure de début théorique de l'événement (pour les événements récurrents: heure de début
      /// de l'occurrence de l'événement représenté par l'événement réel).
      /// </summary>
      public DateTime? DateDebTheoriqueUtc
      {
         get { return mDateDebTheoriqueOccUtc; }
         private set { mDateDebTheoriqueOccUtc = value; }
      }

      public CalendarEvent()
      {
         mEstInit = false;
      }

      public bool Initialiser(string p_icalUid, string p_titre, string p_description, DateTime p_dateDebUtc, DateTime p_dateFinUtc, string p_lieu, bool p_touteJournee, eTypeEvt p_typeEvt, bool p_userSyncEstOrganisateur, out string p_errMsg, string p_adrEmailOrganiseur = null, DateTime? p_dateModifUtc = null, DateTime? p_dateDebTheoriqueEvtRecurr = null, bool p_evtParentRecurrEstJourneeEntiere = false)
      {
         p_errMsg = String.Empty;

         if (p_titre == null)
         {
            p_titre = String.Empty;
         }

         if (p_description == null)
         {
            p_description = String.Empty;
         }

         DateTime vDateConvert;

         try
         {
            // Validation runs before any field is written, so a bad start, end or all-day
            // combination leaves the object untouched and still uninitialised.
            FValiderEvt(p_dateDebUtc, p_dateFinUtc, p_touteJournee);
         }
         catch (Exception e)
         {
            p_errMsg = e.Message;
            return mEstInit;
         }

         // From here on a failure returns false but keeps whatever was already written, such as
         // the modification time; callers must not reuse a rejected object as if it were
         // unchanged.
         if (p_dateModifUtc != null)
         {
            vDateConvert = p_dateModifUtc.Value;

            if (vDateConvert.Kind == DateTimeKind.Utc)
            {
               mDateModifUtc = vDateConvert;
            }
            else
            {
               p_errMsg = "EXCEPTION - éviter de passer des dates en heure autre que UTC.";

               return mEstInit;
            }
         }

         if (p_dateDebTheoriqueEvtRecurr != null)
         {
            // The raw occurrence start is kept in its own field before the Kind check, while the
            // public property gets the possibly shifted value below.
            mDateDebTheoriqueUtc = p_dateDebTheoriqueEvtRecurr;
            vDateConvert = p_dateDebTheoriqueEvtRecurr.Value;

            if (vDateConvert.Kind == DateTimeKind.Utc)
            {
               if (p_evtParentRecurrEstJourneeEntiere)
               {
                  // Pour un événement récurrent de journées entières, la date de l'occurrence est
                  // convertie en heure locale puis marquée comme UTC.
                  this.DateDebTheoriqueUtc = vDateConvert.ToLocalTime();
                  this.DateDebTheoriqueUtc = DateTime.SpecifyKind(this.DateDebTheoriqueUtc.Value, DateTimeKind.Utc);
               }
               else
               {
                  DateDebTheoriqueUtc = p_dateDebTheoriqueEvtRecurr;
               }

               // The recurrence flag is set only when a UTC occurrence date is accepted, and
               // ComputeOrganizerUid relies on it.
               EstRecurrence = true;
            }
            else
            {
               p_errMsg = "EXCEPTION - éviter de passer des dates en heure autre que UTC.";

               return mEstInit;
            }
         }
         else
         {
            // Both theoretical start fields are cleared so a non-recurring event never carries an
            // occurrence date.
            DateDebTheoriqueUtc = null;
            mDateDebTheoriqueUtc = null;
         }

         if (String.IsNullOrEmpty(p_icalUid))
         {
            ICalUid = null;
            IcalUidBrut = null;
         }
         else
         {
            // An occurrence gets a derived UID, while the raw UID stays the parent's, so the two
            // can be matched later.
            if (p_dateDebTheoriqueEvtRecurr != null)
            {
               ICalUid = FCalculerUidEvtOcc(p_icalUid, p_dateDebTheoriqueEvtRecurr.Value);
               IcalUidBrut = p_icalUid;
            }
            else
            {
               ICalUid = p_icalUid;
               IcalUidBrut = p_icalUid;
            }
         }

         // Note: L'UID original reçoit une valeur par défaut (puisque parfois il peut être impossible
         // de l'obtenir).
         IcalUidOriginal = "[inaccessible]";

         // This must run after the raw UID, the original UID and the recurrence flag are set,
         // because it reads all three.
         ComputeOrganizerUid();

         if (String.IsNullOrEmpty(p_adrEmailOrganiseur))
         {
            AdrEmailOrganisateur = null;
         }
         else
         {
            AdrEmailOrganisateur = p_adrEmailOrganiseur;
         }

         Titre = p_titre;
         Lieu = p_lieu;
         TypeEvt = p_typeEvt;
         // The init flag is raised here, after every check has passed; the participant, edit and
         // date methods throw until it is true.
         mEstInit = true;
         UserSyncEstOrganisateur = p_userSyncEstOrganisateur;
         TouteJournee = p_touteJournee;
         EvtEstAnnule = false;
         Description = p_description;
         DateDebUtc = p_dateDebUtc;
         // Each successful call starts a fresh, empty participant list, which drops any
         // participants added before a re-initialisation.
         mListeParticipant = new List<claParticipant>();
         DateFinUtc = p_dateFinUtc;
         return( mEstInit );
      }

      /// <summary>Méthode utilisée pour calculer l'UID de l'événement du point de vue de
      /// l'organisateur.</summary>
      /// <remarks>
      /// Utilise l'UID original s'il est renseigné, sinon l'UID brut; pour une occurrence, l'UID
      /// d'occurrence est calculé à partir de celui-ci.
      /// </remarks>
      internal void ComputeOrganizerUid()
      {
         if (string.IsNullOrWhiteSpace(IcalUidOriginal))
         {
            // A blank original UID falls back to the raw UID received.
            IcalUidOrganisateur = IcalUidBrut;
         }
         else
         {
            IcalUidOrganisateur = IcalUidOriginal;
         }

         if (this.EstRecurrence)
         {
            // Gérer le cas où DateDebTheoriqueUtc est null.
            DateTime? vDateTimeOccRecurrEvt = this.DateDebTheoriqueUtc;

            // A recurring event without an occurrence date keeps the plain organiser UID instead
            // of an occurrence UID.
            if (vDateTimeOccRecurrEvt != null)
            {
               IcalUidOrganisateur = FCalculerUidEvtOcc(IcalUidOrganisateur, vDateTimeOccRecurrEvt.Value);
            }
         }
      }

      /// <summary>
      /// Méthode utilisée pour ajouter un participant à la liste de participants si ce dernier
      /// repond les critères de validés établis.
      /// </summary>
      /// <param name="p_participant">
      /// Paramètre de type <seealso cref="claParticipant"/>, il s'agit du participant que l'on veut
      /// ajouter à l'événement.
      /// </param>
      ///
      /// <returns>
      /// La méthode retourne une valeur de type booléen indiquant si le participant a été ajouté à
      /// la liste des participants ou non.
      /// </returns>
      ///
      /// <exception cref="ArgumentNullException">
      /// Exception qui sera lancée si le paramètre <paramref name="p_participant"/> est null.
      /// </exception>
      public bool AjouterParticipant(claParticipant p_participant)
      {
         bool vAjoute = false;

         if (mEstInit == false)
         {
            throw new ArgumentNullException("EXCEPTION - utiliser la fonction Initialiser(...) avant de pouvoir modifier un événement.");
         }

         if (p_participant == null)
         {
            throw new ArgumentNullException("EXCEPTION - éviter de passer des paramètres null.");
         }

         // Participants are unique by email address, compared exactly and case-sensitively; two
         // participants with a null address count as duplicates.
         if (mListeParticipant.Exists(i => i.AdresseEmail == p_participant.AdresseEmail) == false)
         {
            mListeParticipant.Add(p_participant);
            vAjoute = true;
         }

         return vAjoute;
      }

      /// <summary>
      /// Méthode utilisée pour modifier la réponse d'un participant si ce dernier est déjà présent
      /// dans la liste des participants.
      /// </summary>
      /// <param name="p_participant">
      /// Paramètre de type <seealso cref="claParticipant"/>, il s'agit du participant que l'on veut
      /// modifier l'événement.
      /// </param>
      ///
      /// <returns>
      /// La méthode retourne une valeur de type booléen indiquant si l'attribut
      /// <seealso cref="claParticipant.Reponse"/> du participant a été modifié ou non.
      /// </returns>
      ///
      /// <exception cref="ArgumentNullException">
      /// Exception qui sera lancée si le paramètre <paramref name="p_participant"/> est null.
      /// </exception>
      public bool ModifierReponseParticipant(claParticipant p_participant)
      {
         bool vModifie = false;

         if (mEstInit == false)
         {
            throw new ArgumentNullException("EXCEPTION - utiliser la fonction Initialiser(...) avant de pouvoir modifier un événement.");
         }

         if (p_participant == null)
         {
            throw new ArgumentNullException("EXCEPTION - éviter de passer des paramètres null.");
         }

         claParticipant vPersonne;

         // Only the response is copied onto the stored participant; its other fields stay as first
         // added.
         vPersonne = mListeParticipant.Find(i => i.AdresseEmail == p_participant.AdresseEmail);

         if (vPersonne != null)
         {
            vPersonne.Reponse = p_participant.Reponse;
            vModifie = true;
         }

         return vModifie;
      }

      /// <summary>Supprimer un participant de la liste des participants.</summary>
      /// <param name="p_participant">Le participant à retirer de l'événement.</param>
      /// <returns>Valeur indiquant si le participant a été retiré de la liste.</returns>
      /// <exception cref="ArgumentNullException">
      /// Exception qui sera lancée si le paramètre <paramref name="p_participant"/> est null.
      /// </exception>
      public bool SupprimerParticipant(claParticipant p_participant)
      {
         bool vSuppr = false;

         if (mEstInit == false)
         {
            throw new ArgumentNullException("EXCEPTION - utiliser la fonction Initialiser(...) avant de pouvoir modifier un événement.");
         }

         if (p_participant == null)
         {
            throw new ArgumentNullException("EXCEPTION - éviter de passer des paramètres null.");
         }

         claParticipant vPersonne;

         // The match is by email address, so a different object with the same address still
         // removes the stored entry.
         vPersonne = mListeParticipant.Find(i => i.AdresseEmail == p_participant.AdresseEmail);

         if (vPersonne != null)
         {
            mListeParticipant.Remove(vPersonne);
            vSuppr = true;
         }

         return vSuppr;
      }

      /// <summary>Méthode utilisée pour modifier les trois attributs DateDebUtc, DateFinUtc et
      /// TouteJournee en même temps.</summary>
      /// <param name="p_dateDebUtc">Heure de début de l'événement, en UTC.</param>
      /// <param name="p_dateFinUtc">Heure de fin de l'événement, en UTC.</param>
      /// <param name="p_touteJournee">Valeur indiquant si l'événement dure toute la journée.</param>
      public void ModifierDatesDebFin(DateTime p_dateDebUtc, DateTime p_dateFinUtc, bool p_touteJournee)
      {
         if (mEstInit == false)
         {
            throw new ArgumentNullException("EXCEPTION - utiliser la fonction Initialiser(...) avant de pouvoir modifier un événement.");
         }

         // Validation comes before any assignment, so a rejected call leaves the start, end and
         // all-day flag unchanged.
         FValiderEvt(p_dateDebUtc, p_dateFinUtc, p_touteJournee);

         DateFinUtc = p_dateFinUtc;
         DateDebUtc = p_dateDebUtc;
         TouteJournee = p_touteJournee;
      }

      /// <summary>
      /// Méthode utilisée pour vérifier les paramètres d'une journée d'événement soient valides.
      /// </summary>
      /// <param name="p_dateDebUtc">Paramètre de type <seealso cref="DateTime"/> servant à spécifier
      /// l'heure de début de l'événement.</param>
      /// <param name="p_dateFinUtc">Paramètre de type <seealso cref="DateTime"/> servant à spécifier
      /// l'heure de fin de l'événement.</param>
      /// <param name="p_touteJournee">
      /// Paramètre booléen servant à déterminer si l'événement dure toute la journée.
      /// </param>
      ///
      /// <exception cref="ArgumentException">
      /// Exception lancée si les conditions sont invalides:
      ///    * Si l'une des deux date n'est pas en temps universel.
      ///    * Si le début de l'événement se produit après la fin de l'événement.
      ///    * Si le paramètre p_touteJournee indiquant que l'événement dure toute la journée est
      /// vrai, mais que la partie de temps d'une des dates ne correspond pas à 00:00.
      ///</exception>
      private bool FValiderEvt(DateTime p_dateDebUtc, DateTime p_dateFinUtc, bool p_touteJournee)
      {
         DateTimeKind vKindDeb = p_dateDebUtc.Kind;
         DateTimeKind vKindFin = p_dateFinUtc.Kind;

         // Both dates must carry Kind Utc; Local and Unspecified are rejected even if their values
         // are already in universal time.
         if (vKindDeb != DateTimeKind.Utc || vKindFin != DateTimeKind.Utc)
         {
            throw new ArgumentException("EXCEPTION - les dates d'événement doivent être en temps universel (UTC).");
         }

         // La date de début doit être égale ou antérieure à la date de fin.
         Int32 vResultComp = DateTime.Compare(p_dateDebUtc, p_dateFinUtc);
         // Equal start and end are accepted, so a zero-length event is valid.
         if (vResultComp > 0)
         {
            throw new ArgumentException("EXCEPTION - la date de l'heure de début de l'événement doit se passer avant ou au même temps que l'heure de fin de l'événement.");
         }

         if (p_touteJournee)
         {
            // Le paramètre TouteJournee est vrai, donc les dates de début et de fin doivent être
            // à minuit.
            TimeSpan vDebTimeSpan = p_dateDebUtc.TimeOfDay;

            // Any time of day above midnight is rejected, down to a fraction of a second, because
            // TotalSeconds is then greater than zero.
            if (vDebTimeSpan.TotalSeconds > 0)
            {
               throw new ArgumentException("EXCEPTION - la date de début d'un événement de toute la journée doit se finir à minuit soit 00:00.");
            }

            TimeSpan vFinTimeSpan = p_dateFinUtc.TimeOfDay;

            if (vFinTimeSpan.TotalSeconds > 0)
            {
               throw new ArgumentException("EXCEPTION - la date de début d'un événement de toute la journée doit se finir à minuit soit 00:00.");
            }
         }

         return true;
      }

      /// <summary>
      /// Méthode utilisée pour obtenir l'UID d'un événement spécifique d'occurrence à l'aide de son
      /// critère canonique, soit: UID + "@CybeNo_CEI_" + DateTimeUid.
      /// </summary>
      /// <param name="p_icalUid"> L'UID de l'événement parent de l'occurrence à traiter.</param>
      /// <param name="p_recurDT"> La DateTime de l'occurrence à traiter.</param>
      private string FCalculerUidEvtOcc(string p_icalUid, DateTime p_recurDT)
      {
         // A blank parent UID returns a marker text instead of throwing, so callers get a string
         // either way.
         if (String.IsNullOrWhiteSpace(p_icalUid))
         {
            return "!!! | EXCEPTION: ERREUR D'IMPLÉMENTATION DES LIBRAIRIES CYBENO, NE DEVRAIT PAS ARRIVER - UID D'OCCURRENCE INVALIDE (P_ICALUID NUL) | !!!";
         }

         // Example: parent UID "abc" with an occurrence at 09:30 gives "abc@CybeNo_CEI_"
         // followed by the date in yyyy-MM-ddTHH:mm. Seconds are dropped, so two occurrences in
         // the same minute share a UID.
         return p_icalUid + cSepUidOcc + p_recurDT.ToString(cFmtUidRecurr);
      }

      /// <summary>
      /// Méthode utilisée pour vérifier si le UID recherché est un UID d'occurrence.
      /// </summary>
      /// <param name="p_uidCybeno">
      /// L'UID à vérifier.
      /// </param>
      public static bool EstRecurrentParId(string p_uidCybeno)
      {
         // Any UID containing this marker counts as an occurrence UID; a null argument throws.
         return p_uidCybeno.Contains("_CEI_"); // CEI: Custom event occurrence ID
      }

      /// <summary>
      /// Méthode utilisée pour récupérer les informations importantes contenues dans un UID d'une
      /// occurrence d'un événement récurrent.
      /// </summary>
      /// <param name="p_uidCybeno">
      /// L'UID de l'occurrence à décomposer.
      /// </param>
      public static bool DecomposeUidRecurr(string p_uidCybeno, out Tuple<string, DateTime> p_tupleResult)
      {
         string vUidScinder = null;
         DateTime vDateTimeScind;
         bool vResult = false;

         p_tupleResult = null;

         // Only UIDs that carry the occurrence marker are split; any other UID returns false with
         // a null result.
         if (p_uidCybeno.Contains("_CEI_"))
         {
            // On bris les informations dans 2 index différents d'un tableau, de part et d'autre du
            // séparateur.
            var vString = p_uidCybeno.Split(new[] { cSepUidOcc }, StringSplitOptions.None);
            vUidScinder = vString[0];

            // Le découpage doit donner exactement deux parties et la date doit être lisible.
            if (vString.Length != 2 || DateTime.TryParseExact(vString[1], cFmtUidRecurr, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out vDateTimeScind) == false)
            {
               return false;
            }

            p_tupleResult = new Tuple<string, DateTime>(vUidScinder, vDateTimeScind);
            vResult = true;
         }

         return vResult;
      }
   }
}
