using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;


using Google.Apis.Calendar.v3.Data;

using Google.Contacts;
using Google.GData.Extensions;
using Google.GData.Contacts;
using CalreVo.Sync;
using CalreVo.Sync.General;

/// <summary>
/// classe locale chargée d'effectuer les conversions de types des objets des APIs utilisées pour synchroniser les données
/// vers le type propre au logiciel de synchronisation
/// </summary>
internal class ContactCalendarSync
{ 

    #region propriétés publiques

    /// <summary>
    /// journal des messages produits lors des conversions
    /// </summary>
    internal Journal Log { get; private set; }

    #endregion

    #region constructeur

    /// <summary>
    /// constructeur
    /// </summary>
    internal ContactCalendarSync()
    {

        Log = new Journal();

    }

    #endregion

    #region methodes privées

    /// <summary>
    /// renvoi l'énuméré eAgendaReponse à partir de la 
    /// chaine de caractère rendue par les réponses aux dates (dans les invitations)
    /// </summary>
    /// <param name="LaReponse"></param>
    /// <returns></returns>
    private eAgendaReponse ConversionReponseAgenda(string LaReponse)
    {
        // Values not listed below, including null and differently-cased strings, fall back to
        // Non_repondu because the switch is case-sensitive.
        var resultat = eAgendaReponse.Non_repondu; 

        switch (LaReponse)
        {
            case "needsaction":

                {

                    resultat = eAgendaReponse.Non_repondu;
                    break;

                }

            case "declined":

                {

                    resultat = eAgendaReponse.NON;
                    break;

                }

            case "tentative":

                {

                    resultat = eAgendaReponse.Peut_etre;
                    break;

                }

            case "accepted":

                {

                    resultat = eAgendaReponse.OUI;
                    break;

                }
        }
        return resultat;

    }



    /// <summary>
    /// renvoi un objet claParticipant à partir d'un objet EventAttendee
    /// </summary>
    /// <param name="ParticipProprioCalend"></param>
    /// <returns></returns>
    private bool ConversionEventAttendee(EventAttendee ParticipProprioCalend, out claParticipant ConvertiParticipant)
    {
        // The conversion cannot fail except by exception; a null attendee throws back to the
        // caller.
        ConvertiParticipant = null;

        ConvertiParticipant = new claParticipant(ParticipProprioCalend.Email,
                ConversionReponseAgenda(ParticipProprioCalend.ResponseStatus));

        return true;

    }

    /// <summary>
    /// convertit un objet claParticipant en un objet EventAttendee
    /// </summary>
    private bool ConversionParticipant(claParticipant ParticipProprioCalend, out EventAttendee ConvertiParticipant)
    {


        var resultat = false;
        string msg;
        ConvertiParticipant = null;

        try
        {
            ConvertiParticipant = new EventAttendee();

            ConvertiParticipant.Email = ParticipProprioCalend.AdresseEmail;
            // The label comes from ResponseLabel, so an unanswered participant is sent as
            // "NoResponseStatus".
            ConvertiParticipant.ResponseStatus = ResponseLabel(ParticipProprioCalend.Reponse);

            resultat = true;


        }

        catch (Exception ex)
        {

            resultat = false;
            msg = "erreur conversion claParticipant -> objet EventAttendee" + ex.Message;
            Log.Add(LogLevel.ErreurControleable, msg);


        }
 

        return resultat;

    }


    /// <summary>
    /// réinitialise les champs d'un objet Contact (gcontact)
    /// </summary>
    /// <param name="contact"></param>
    private void ReinitialiserContact(ref Contact contact)
    {


        if (contact != null)
        {
            //propriété nom de famille
            contact.Name.FamilyName = string.Empty;
            contact.Title = string.Empty;
            contact.Content = string.Empty;
            contact.Name.GivenName = string.Empty;
            contact.PostalAddresses.Clear();
          
            contact.Emails.Clear();
            contact.Name.FullName = string.Empty;
            contact.Organizations.Clear();
            contact.Phonenumbers.Clear();
            //supprime les appartenances à des groupes
            contact.GroupMembership.Clear();
        }


    }


    /// <summary>
    ///  ajoute au contact un objet EMail à partir d'une chaine de caractères passé en paramètre
    /// </summary>
    /// <param name="AdresseEmail"></param>
    private void AjouterEmail(ref Contact contact, string AdresseEmail, bool Principal, string Libelle)
    {


        if (!string.IsNullOrEmpty(AdresseEmail))
        {
            var email = new EMail(AdresseEmail);
            email.Primary = Principal;
            email.Rel = Libelle;
            contact.Emails.Add(email);

        }



    }


    private void ConversionEMailvsGdata(ref claContact contact, EMail emailgd)
    {
        // Emails whose Rel is not work, home or other are ignored; a second email with the same
        // Rel overwrites the first.
        if (emailgd != null && !string.IsNullOrEmpty(emailgd.Address))
        {


            if (!string.IsNullOrEmpty(emailgd.Rel))
            {
                if (emailgd.Rel == "http://schemas.google.com/g/2005#work")
                   contact.EmailProfessionnel = emailgd.Address;

                if (emailgd.Rel == "http://schemas.google.com/g/2005#home")
                    contact.EmailPersonnel = emailgd.Address;

                if (emailgd.Rel == "http://schemas.google.com/g/2005#other")
                    contact.EmailAutre = emailgd.Address;

            }


        }
    }



    /// <summary>
    /// ajoute un element PhoneNumber à l'object Contact (GDATA)
    /// </summary>
    /// <param name="phone"></param>
    /// <param name="principal"></param>
    /// <param name="LibellePhone"></param>
    private void AjouterPhone(ref Contact contact, string phone, bool principal, string LibellePhone)
    {


        if (!string.IsNullOrEmpty(phone))
        {

            var phoneNumber = new PhoneNumber(phone);
            phoneNumber.Primary = principal;
            phoneNumber.Rel = LibellePhone;
            contact.Phonenumbers.Add(phoneNumber);

        }


    }



    //convertit un object phonenumber en object claContact
    private void ConversionPhonenumbervsGData(ref claContact contact, PhoneNumber phoneGd)
    {

        if (phoneGd != null && !string.IsNullOrEmpty(phoneGd.Value))
        {

            if (!string.IsNullOrEmpty(phoneGd.Rel))
            {

                if (phoneGd.Rel == "http://schemas.google.com/g/2005#work") contact.NumeroTelBureau = phoneGd.Value;
                if (phoneGd.Rel == "http://schemas.google.com/g/2005#home") contact.NumeroTelDomicile = phoneGd.Value;
                if (phoneGd.Rel == "http://schemas.google.com/g/2005#work_fax") contact.NumeroTelTelecopieBureau = phoneGd.Value;
                if (phoneGd.Rel == "http://schemas.google.com/g/2005#home_fax") contact.NumeroTelTelecopieDomicile = phoneGd.Value;
                if (phoneGd.Rel == "http://schemas.google.com/g/2005#mobile") contact.NumeroTelMobile = phoneGd.Value;
                if (phoneGd.Rel == "http://schemas.google.com/g/2005#main") contact.NumeroTelPrincipal = phoneGd.Value;

            }

            // Unlike the other labels, "other" is tested outside the Rel null check; a null Rel
            // simply fails to match. Labels not listed here are dropped.
            if (phoneGd.Rel == "http://schemas.google.com/g/2005#other")
                contact.NumeroTelAutre = phoneGd.Value;

        }

    }



    /// <summary>
    /// ajoute un objet AdresseComplete à un objet contact (format GDATA)
    /// </summary>
    /// <param name="rue"></param>
    /// <param name="ville"></param>
    /// <param name="cp"></param>
    /// <param name="pays"></param>
    private void AjouterAdresse(ref Contact contact, string rue, string ville, string cp, string pays, string libelle)
    {

        // An address is added only when at least one part is filled; empty parts are left unset on
        // the address instead of being written as empty strings.
        if ((!string.IsNullOrEmpty(rue)) || (!string.IsNullOrEmpty(ville)) || (!string.IsNullOrEmpty(cp)) || (!string.IsNullOrEmpty(pays)))
        {

            var adresse = new StructuredPostalAddress();

            if (!string.IsNullOrEmpty(rue)) adresse.Street = rue;

            if (!string.IsNullOrEmpty(ville)) adresse.City = ville;

            if (!string.IsNullOrEmpty(cp)) adresse.Postcode = cp;

            if (!string.IsNullOrEmpty(pays)) adresse.Country = pays;

            adresse.Rel = libelle;

            contact.PostalAddresses.Add(adresse);


        }



    }

    //conversion de l'adresse
    private void ConversionAdressevsGData(ref claContact contact, StructuredPostalAddress adressegd)
    {

        //adresse bureau
        //--------------------------------------------------------------
        if (adressegd != null && !string.IsNullOrEmpty(adressegd.Rel))
        {


            // Addresses are matched on Rel only; for a recognised label each field is copied,
            // including nulls, so a missing street clears the local value.
            if (adressegd.Rel == "http://schemas.google.com/g/2005#work")
            {

                contact.AdrBureauRue = adressegd.Street;
                contact.AdrBureauVille = adressegd.City;
                contact.AdrBureauCodePostal = adressegd.Postcode;
                contact.AdrBureauPays = adressegd.Country;


            }



            //adresse personnelle
            //--------------------------------------------------------------
            if (!string.IsNullOrEmpty(adressegd.Rel))
            {
                if (adressegd.Rel == "http://schemas.google.com/g/2005#home")
                {

                    contact.AdrDomicileRue = adressegd.Street;
                    contact.AdrDomicileVille = adressegd.City;
                    contact.AdrDomicileCodePostal = adressegd.Postcode;
                    contact.AdrDomicilePays = adressegd.Country;

                }

            }

            //adresse autre
            //--------------------------------------------------------------
            if (adressegd.Rel == "http://schemas.google.com/g/2005#other")
            {
                {

                    contact.AdrAutreRue = adressegd.Street;
                    contact.AdrAutreVille = adressegd.City;
                    contact.AdrAutreCodePostal = adressegd.Postcode;
                    contact.AdrAutrePays = adressegd.Country;

                }

            }


        }

    }

    #endregion

    #region methodes publiques




    #region conversion Contact 


    /// <summary>
    /// reporte un objet claContact dans un objet Contact, renvoi false en cas d'échec
    /// </summary>
    /// <param name="contact"></param>
    /// <param name="IdGroupe"></param>
    /// <param name="ConvertiContact"></param>
    /// <returns></returns>
    internal bool ApplyToContact(claContact contact, claGroupeContact IdGroupe, ref Contact ConvertiContact)
    {


        var resultat = false;
        Google.Contacts.Group objetGroup;
        string msg;

        // TryBuildGroup also clears the journal, so a message written by it remains readable after
        // this call returns.
        Log.Clear();

        // The target must already exist; its fields are wiped and refilled rather than a new
        // Contact being created.
        if (ConvertiContact == null)

            return false;

        if (!TryBuildGroup(IdGroupe, out objetGroup))

            return false;


        // The reset happens before the try, so on a later failure the target has already been
        // emptied; the catch then sets the caller's reference to null.
        ReinitialiserContact(ref ConvertiContact);



        try
        {



            resultat = true;

            #region nom du contact

            if (!string.IsNullOrEmpty(contact.Nom))
            {

                ConvertiContact.Name.FamilyName = contact.Nom;
                // Title is built as "Nom Prenom", or from whichever of the two is set; with both
                // empty it stays the empty string set by the reset.
                ConvertiContact.Title = contact.Nom;

            }

            //sauvegarde le prenom dans le nom complet
            if (!string.IsNullOrEmpty(contact.Prenom))
            {

                ConvertiContact.Name.GivenName = contact.Prenom;


                if (string.IsNullOrEmpty(ConvertiContact.Title)) 
                    ConvertiContact.Title = contact.Prenom;
                else
                    ConvertiContact.Title += @" " + contact.Prenom;

            }


            #endregion

            #region note

            if (!string.IsNullOrEmpty(contact.Note))
                ConvertiContact.Content = contact.Note;



            #endregion

            #region adresse email

            // The work email and the work phone are the only entries flagged Primary; at most one
            // of each is added, and empty values are skipped.
            AjouterEmail(ref ConvertiContact, contact.EmailProfessionnel, true, "http://schemas.google.com/g/2005#work");
            AjouterEmail(ref ConvertiContact, contact.EmailPersonnel, false, "http://schemas.google.com/g/2005#home");
            AjouterEmail(ref ConvertiContact, contact.EmailAutre, false, "http://schemas.google.com/g/2005#other");


            #endregion

            #region téléphone

            AjouterPhone(ref ConvertiContact, contact.NumeroTelTelecopieDomicile, false, "http://schemas.google.com/g/2005#home_fax");
            AjouterPhone(ref ConvertiContact, contact.NumeroTelMobile, false, "http://schemas.google.com/g/2005#mobile");
            AjouterPhone(ref ConvertiContact, contact.NumeroTelPrincipal, false, "http://schemas.google.com/g/2005#main");
            AjouterPhone(ref ConvertiContact, contact.NumeroTelDomicile, false, "http://schemas.google.com/g/2005#home");
            AjouterPhone(ref ConvertiContact, contact.NumeroTelTelecopieBureau, false, "http://schemas.google.com/g/2005#work_fax");

            AjouterPhone(ref ConvertiContact, contact.NumeroTelAutre, false, "http://schemas.google.com/g/2005#other");

            AjouterPhone(ref ConvertiContact, contact.NumeroTelBureau, true, "http://schemas.google.com/g/2005#work");




            #endregion

            #region adresse

            AjouterAdresse(ref ConvertiContact, contact.AdrBureauRue, contact.AdrBureauVille, contact.AdrBureauCodePostal, contact.AdrBureauPays, "http://schemas.google.com/g/2005#work");

            //adresse personnelle
            //-------------------
            AjouterAdresse(ref ConvertiContact, contact.AdrDomicileRue, contact.AdrDomicileVille, contact.AdrDomicileCodePostal, contact.AdrDomicilePays, "http://schemas.google.com/g/2005#home");

            // adresse autre
            //--------------
            AjouterAdresse(ref ConvertiContact, contact.AdrAutreRue, contact.AdrAutreVille, contact.AdrAutreCodePostal, contact.AdrAutrePays, "http://schemas.google.com/g/2005#other");


            #endregion

            #region entreprise

            // A single work organization is written, only when a company name or a job title is
            // present; reading back takes only the first organization.
            if ((!string.IsNullOrEmpty(contact.NomSociete)) || (!string.IsNullOrEmpty(contact.Fonction)))
            {

                var organisation = new Organization();

                if (!string.IsNullOrEmpty(contact.NomSociete)) organisation.Name = contact.NomSociete;

                if (!string.IsNullOrEmpty(contact.Fonction)) organisation.Title = contact.Fonction;


                organisation.Rel = "http://schemas.google.com/g/2005#work";
                ConvertiContact.Organizations.Add(organisation);

            }

            #endregion

            #region groupe de contacts

            // The contact is put in exactly one group, the one built from IdGroupe; earlier
            // memberships were cleared by the reset. A group without an Id leaves HRef unset.
            var gmemb = new GroupMembership();
            gmemb.HRef = objetGroup.Id;
            ConvertiContact.GroupMembership.Add(gmemb);

            #endregion

            
        }

        catch (Exception ex)
        {

            ConvertiContact = null;
            msg = "erreur convertion objet claContact -> GDATA objet Contact : " + ex.Message;
            Log.Add(LogLevel.ErreurControleable, msg);

            resultat = false;

        }


        return resultat;



    }






    /// <summary>
    /// Conversion d'un contact de GDATA vers le format dont le logiciel s'apparente :claContact
    /// </summary>
    /// <param name="contact">contact à convertir </param>
    /// <param name="ConvertiContact"> contact. converti au format claContact </param>
    /// <param name="IdentifiantSeul">si vrai, seul l'identifiant du contact est repris</param>
    /// <returns></returns>
    internal bool TryReadContact(Contact contact, out claContact ConvertiContact, bool IdentifiantSeul)
    {


        //renvoi false en cas d'erreur de convertion

        var resultat = true;
        ConvertiContact = null;
        string msg;

        Log.Clear();



        try
        {

            ConvertiContact = new claContact();


            //id
            if (!string.IsNullOrEmpty(contact.Id))
                ConvertiContact.Id = contact.Id;

            // With IdentifiantSeul set, only the Id is copied and every other field of the local
            // contact keeps its default.
            if (!IdentifiantSeul)
            {

                if (!string.IsNullOrEmpty(contact.Name.FamilyName))
                    ConvertiContact.Nom = contact.Name.FamilyName;



                if (!string.IsNullOrEmpty(contact.Name.GivenName))

                    ConvertiContact.Prenom = contact.Name.GivenName;


                #region note du contact

                if (!string.IsNullOrEmpty(contact.Content))
                    ConvertiContact.Note = contact.Content;



                #endregion

                //-------------------
                //email
                //-------------------
                //pour les emails, ils ne sont pas typés comme tel; il faut se référer au champ Rel 


                foreach (EMail email in contact.Emails)
                    ConversionEMailvsGdata(ref ConvertiContact, email);


                //-------------------
                //téléphone
                //-------------------
                //il n'y a pas de propriété clairement identifée pour un numéro de téléphone pro ou personnel
                //il est donc nécessaire de se référer à l'attribut REL

                foreach (PhoneNumber phone in contact.Phonenumbers)

                    ConversionPhonenumbervsGData(ref ConvertiContact, phone);



                //-------------------
                //adresses
                //-------------------
                //même problème que précédemment,
                // le champ Rel permet de savoir à qui appartient cette adresse


                foreach (StructuredPostalAddress adresse in contact.PostalAddresses)

                    ConversionAdressevsGData(ref ConvertiContact, adresse);



                //-------------------
                //entreprise
                //-------------------
                //j'utilise l'info de la première entreprise indiquée dans la fiche
                //GDATA permet de stocker plusieurs entreprises d'où la notion d'objet organization
                if (contact.Organizations != null)
                {
                    if (contact.Organizations.Count > 0)
                    {

                        //premier objet organisation de la fiche contact renseignée
                        var objetCompany = contact.Organizations[0];

                        if (!string.IsNullOrEmpty(objetCompany.Name))

                            ConvertiContact.NomSociete = objetCompany.Name;


                        if (!string.IsNullOrEmpty(objetCompany.Title))

                            ConvertiContact.Fonction = objetCompany.Title;


                    }
                }

            }

        }
    



        catch (Exception ex)
        {

            msg = "erreur convertion objet GDATA Contact l-> claContact: " + ex.Message;
            Log.Add(LogLevel.ErreurControleable, msg);

            resultat = false;



        }




        return resultat;




    }
    #endregion

    #region conversions Groupes

    /// <summary>
    /// convertit un objet groupeContact en un objet Google.Contacts.Group , renvoi false en cas d'échec
    /// </summary>
    /// <param name="groupe"></param>
    /// <param name="ConvertiGroupe"></param>
    /// <returns></returns>
    internal bool TryBuildGroup(claGroupeContact groupe, out Google.Contacts.Group ConvertiGroupe)
    {
        var resultat = true;
        string msg;
        ConvertiGroupe = null;

        Log.Clear();


        try
        {



            ConvertiGroupe = new Google.Contacts.Group();

            // An empty Id is left unset so the service treats the group as new; the title is
            // copied as it is, even when it is null.
            if (!string.IsNullOrEmpty(groupe.Id)) ConvertiGroupe.Id = groupe.Id;

            ConvertiGroupe.Title  = groupe.Nom;




        }

        catch (Exception ex)
        {

            ConvertiGroupe = null;
            msg = "erreur convertion claGroupeContact -> Google groupe contact  : "+ ex.Message;
            Log.Add(LogLevel.ErreurControleable, msg);

            resultat = false;
     

        }

        return resultat;


    }



    /// <summary>
    /// convertit un group google en claGroupeContact , renvoi false en cas d'échec
    /// </summary>
    /// <param name="groupeGdata"></param>
    /// <param name="ConvertiClaGroupe"></param>
    /// <returns></returns>
    internal bool TryReadGroup(Google.Contacts.Group groupeGdata, out claGroupeContact ConvertiClaGroupe)

    {




        ConvertiClaGroupe = null;
        var resultat = false;
        string msg;

        Log.Clear();

        try
        {
            //on vérifie que les deux champs utiles à l'opération de transfert sont renseignés
            if (!string.IsNullOrEmpty(groupeGdata.Id))

                if (!string.IsNullOrEmpty(groupeGdata.Title))
                {


                    ConvertiClaGroupe = new claGroupeContact(groupeGdata.Id, groupeGdata.Title);


                    resultat = true;

                }


        }
        catch (Exception ex)
        {
            ConvertiClaGroupe = null;

            msg = "erreur convertion google groupe contact -> claGroupeContact : "+ ex.Message;
            Log.Add(LogLevel.ErreurControleable, msg);

            resultat = false;


        }

        return resultat;

    }

    #endregion

    /// <summary>
    /// Convertit la réponse aux événements de l'agenda par un contact à un événement lors de l'envoi d'une invitation à la participation à un événement
    /// </summary>
    /// <param name="action"></param>
    /// <returns></returns>
    internal string ResponseLabel(eAgendaReponse action)
    {


        // Aucun, Non_repondu and any unlisted value all map to "NoResponseStatus"; this text is
        // sent as the attendee response status.
        string resultat = "NoResponseStatus" ;

        switch (action)
        {
            case eAgendaReponse.Aucun:
                resultat = "NoResponseStatus";
                break;
            case eAgendaReponse.Non_repondu:
                resultat =  "NoResponseStatus";
                break;
            case eAgendaReponse.Peut_etre:
                 resultat =  "tentative";
                 break;
            case eAgendaReponse.OUI:
                resultat =  "accepted";
                break;
            case eAgendaReponse.NON:
                 resultat =  "declined";
                 break;
            default:
                 resultat =  "NoResponseStatus";
                 break;
        }

        return resultat;




    }




    /// <summary>
    /// Convertit un CalendarListEntry en objet claCalend et renvoi vrai en cas de succes sinon faux
    /// </summary>
    /// <param name="ctlAgendaGdata"></param>
    /// <param name="ConvertiClaAgenda"></param>
    /// <returns></returns>
    internal bool TryReadCalendar(CalendarListEntry ctlAgendaGdata, out claCalend ConvertiClaAgenda)
    {

        var resultat = false;
        string msg;
        ConvertiClaAgenda = null;

        Log.Clear();

        try
        {

            var AgendaPrincipal = false;

            // Primary is optional on a calendar list entry; when it is absent the calendar counts
            // as not primary.
            if (ctlAgendaGdata.Primary != null)
                AgendaPrincipal = ctlAgendaGdata.Primary.Value;


            ConvertiClaAgenda = new claCalend(ctlAgendaGdata.Id, ctlAgendaGdata.Summary, AgendaPrincipal);
            resultat = true;
            


        }

        catch (Exception ex)
        {

            msg = "erreur convertion  claCalend : " + ex.Message;
            Log.Add(LogLevel.ErreurControleable, msg);

            resultat = false;

        }

        return resultat;



    }



    /// <summary>
    ///  convertit un object événement (objet Event de API google Calendar) 
    ///  en un objet événement d'JalvaRel, renvoi vrai en cas de succes;
    ///  les erreurs éventuelles sont inscrites dans le journal
    /// </summary>
    /// <param name="AdressEmailAgendaUsed"></param>
    /// <param name="EventGD"></param>
    /// <param name="ConvertiClaEvt"></param>
    /// <returns></returns>
    internal bool TryReadEvent(string AdressEmailAgendaUsed, Event EventGD, out CalendarEvent ConvertiClaEvt)
    {

        var resultat = false;
        DateTime DateDebutUtc, DateFinUtc, UpdateUtc;
        string CoupleParam;
        string msg;

        //détermine si l'organisateur est l'adresse email de l'agenda en cours
        var MaitreRdv = false;
        var TouteJournee = false;
        var Description = "";

        ConvertiClaEvt = null;

        // Each public conversion clears the journal first, so Log only holds the messages of the
        // last call; callers must read it before the next conversion.
        Log.Clear();

        try
        {

            //récupère la description complète
            if (EventGD.Description != null)
            {

                Description = EventGD.Description;
                // Strips HTML tags and &nbsp; entities from the description so the local record
                // holds plain text. Other entities such as &amp; are left as they are.
                Description = Regex.Replace(Description, @"<[^>]+>|&nbsp;", string.Empty);
            }



            // An event is treated as timed only when both Start and End carry a DateTime; in every
            // other case the Date strings are parsed, which throws if either of them is missing.
            if ((EventGD.Start.DateTime != null) && (EventGD.End.DateTime != null))
            {

                TouteJournee = false;
                // Timed start and end are taken as local wall-clock times and converted to UTC
                // with the machine's time zone, so the stored instants depend on the zone of the
                // computer running the sync.
                DateDebutUtc = TimeZoneInfo.ConvertTimeToUtc(EventGD.Start.DateTime.Value, TimeZoneInfo.Local);
                DateFinUtc = TimeZoneInfo.ConvertTimeToUtc(EventGD.End.DateTime.Value, TimeZoneInfo.Local);

            }
            else
            {

                //événement sur la journée entière
                TouteJournee = true;
                // All-day dates arrive as "yyyy-MM-dd" text with no time zone; they are parsed to
                // midnight and only relabelled as UTC, not shifted. For example "2024-03-10"
                // becomes 2024-03-10 00:00 UTC. A malformed or null date throws and ends up in the
                // catch.
                DateDebutUtc = DateTime.ParseExact(EventGD.Start.Date, "yyyy-MM-dd", null);
                DateDebutUtc = DateTime.SpecifyKind(DateDebutUtc, DateTimeKind.Utc);
                DateFinUtc = DateTime.ParseExact(EventGD.End.Date, "yyyy-MM-dd", null);
                DateFinUtc = DateTime.SpecifyKind(DateFinUtc, DateTimeKind.Utc);

            }



            // Updated is read with .Value, so an event without an update stamp throws and the
            // whole conversion fails.
            UpdateUtc = TimeZoneInfo.ConvertTimeToUtc(EventGD.Updated.Value, TimeZoneInfo.Local);


            // Organizer and its Email are dereferenced without checks; an event with no organizer,
            // or no organizer email, ends in the catch. The comparison below is case-insensitive
            // through ToLower on both sides.
            string Organiser = EventGD.Organizer.Email;

            if (Organiser.ToLower() == AdressEmailAgendaUsed.ToLower())
                MaitreRdv = true;

            DateTime? DateOccurrenceInitiale = null;

            //DateOccurrenceInitiale - champ qui permet de définir si un RDV actuel est l'occurrence d'"un autre" RDV
            if (!string.IsNullOrEmpty(EventGD.RecurringEventId))
            {

                if (EventGD.OriginalStartTime != null)
                {
                    if (EventGD.OriginalStartTime.DateTime != null)
                        DateOccurrenceInitiale = TimeZoneInfo.ConvertTimeToUtc(EventGD.OriginalStartTime.DateTime.Value, TimeZoneInfo.Local);

                    else if (!string.IsNullOrEmpty(EventGD.OriginalStartTime.Date))
                    {

                        DateOccurrenceInitiale = DateTime.ParseExact(EventGD.OriginalStartTime.Date, "yyyy-MM-dd", null);
                        DateOccurrenceInitiale = DateTime.SpecifyKind((DateTime)DateOccurrenceInitiale, DateTimeKind.Utc);

                    }

                }
                else
                {

                    DateOccurrenceInitiale = null;
                    msg = "occurrence sans date de début d'origine : " + EventGD.Summary + " (" + EventGD.ICalUID + ")";

                    if (!string.IsNullOrEmpty(EventGD.Id))
                        msg = msg + " id : " + EventGD.Id;

                    Log.Add(LogLevel.EffacerApresSync, msg);

                }

            }



            ConvertiClaEvt = new CalendarEvent();
            // Initialiser reports failure through CoupleParam rather than an exception; that text
            // is logged as an error and the method returns false before any participant is added,
            // leaving ConvertiClaEvt non-null but incomplete.
            if (!ConvertiClaEvt.Initialiser(EventGD.ICalUID, EventGD.Summary, Description, DateDebutUtc, DateFinUtc, EventGD.Location,
                TouteJournee, eTypeEvt.Inconnu, MaitreRdv, out CoupleParam, Organiser, UpdateUtc, DateOccurrenceInitiale, false))
            {

                Log.Add(LogLevel.ErreurControleable, CoupleParam);
                return false;

            }

           
        #region participants 

            if (EventGD.Attendees != null)
            {

                foreach (var part in EventGD.Attendees)
                {

                    //invitation envoyé par soi même 
                    // ignorer si l'adresse email de l'agenda GDATA utilisée est identique
                    if ((MaitreRdv) && (part.Email.ToLower() == AdressEmailAgendaUsed.ToLower())) continue;
                    
                    claParticipant pr;
                    // ConversionEventAttendee always returns true, so every attendee that is not
                    // skipped is added.
                    if (ConversionEventAttendee(part, out pr))
                    {

                        //AJOUT DES PARTICIPANTS DANS LE CLA LOCAL
                        ConvertiClaEvt.AjouterParticipant(pr);

                    }

                }

            }

#endregion

            resultat = true;


        }

        catch (Exception ex)
        {

            msg = "erreur convertion objet EVENT - GDATA -> claEvt extrait complet :" + ex.Message;
            Log.Add(LogLevel.ErreurControleable, msg);

            resultat = false;

        }




        return resultat;


    }
  


    /// <summary>
    /// renvoi un objet GDATA Event à partir d'un événement d'Agenda JalvaRel
    /// </summary>
    /// <param name="Evt"></param>
    /// <returns></returns>
    internal bool TryBuildEvent(CalendarEvent Evt, out Event EvtGd)
    {

        var resultat = true;
        EvtGd = null;
        string msg;
        List<EventAttendee> listParticipants = null;

        Log.Clear();


        try
        {


            EvtGd = new Event();

            // Guests of events created from local records are never allowed to invite others.
            EvtGd.GuestsCanInviteOthers = false;


                //--------------------------
                //spécifie le lieu du RDV
                //--------------------------
                EvtGd.Location = Evt.Lieu;




                //--------------------------
                //spécifie la date de début et la date de fin du RDV
                //-------------------------
                SetEventTimes(ref EvtGd, Evt.TouteJournee, Evt.DateDebUtc, Evt.DateFinUtc);

                //--------------------------
                //construit la liste des personnes concernées par le RDV
                //--------------------------
                listParticipants = new List<EventAttendee>();

                // One failed participant conversion clears the whole list, so the event is still
                // built but with no attendees, and false is returned. Evt.ListeParticipant must
                // not be null.
                foreach (var prt in Evt.ListeParticipant)
                {

                    EventAttendee ConvertiParticipant;

                    if (ConversionParticipant(prt, out ConvertiParticipant)) listParticipants.Add(ConvertiParticipant);
                    else
                    {

                        resultat = false;
                        listParticipants.Clear();
                        break;

                    }

                }

              
               

                EvtGd.Attendees = listParticipants;

                //--------------------------
                //spécifie la description et le titre du RDV
                //--------------------------
                EvtGd.Description = Evt.Description;

                EvtGd.Summary = Evt.Titre; 



        }

          catch (Exception ex)
        {
            msg = "erreur convertion informations claEvt - > EVENT - GDATA : " + ex.Message;
            Log.Add(LogLevel.ErreurControleable, msg);

            resultat = false;



        }



        return resultat;


    }




    /// <summary>
    /// permet de notifier un ev-t de type Event (de l'API google calendar) des dates de début de fin d'un événement
    /// en format DateTime de systeme .NET
    /// </summary>
    internal void SetEventTimes(ref Event EvtGd, bool DateTypeOccurrence, DateTime DateDeb, DateTime DateFin)
    {


        // DateTypeOccurrence is the all-day flag: false writes DateTime values, true writes
        // "yyyy-MM-dd" dates with no time zone.
        if (!DateTypeOccurrence)
        {



            //indique la date de début


            var DebutRDV = new EventDateTime();
            DebutRDV.DateTime = DateDeb;
            EvtGd.Start = DebutRDV;


            // TimeZone : type de fuseau horaire
            EvtGd.Start.TimeZone = "Europe/Paris";


            //indique la date de fin


            var FinRDV = new EventDateTime();
            EvtGd.End = FinRDV;
            FinRDV.DateTime = DateFin;
            EvtGd.End.TimeZone = "Europe/Paris";


        }


        else
        {


            //une journée et plus
            var DebutRDV = new EventDateTime();
            DebutRDV.Date = DateDeb.ToString("yyyy-MM-dd");

            EvtGd.Start = DebutRDV;


            var FinRDV = new EventDateTime();
            // The end date is written as given; it is not advanced by a day here, so callers must
            // supply the end in the form the service expects.
            FinRDV.Date = DateFin.ToString("yyyy-MM-dd");


            EvtGd.End = FinRDV;


        }



    }


    /// <summary>
    /// renvoie le dernier segment d'un chemin séparé par des '/', sinon une chaîne vide
    /// </summary>
    /// <param name="chemin"></param>
    /// <returns></returns>
    internal static string LastPathSegment(string chemin)
    {

        var resultat = string.Empty;

        if (string.IsNullOrEmpty(chemin))
            return resultat;

        // Only the text after the last '/' is kept; a path ending with '/' yields an empty string,
        // for example "a/b/" gives "" and "a/b" gives "b".
        var segments = chemin.Split('/');
        var dernier = segments[segments.Length - 1];

        if (!string.IsNullOrEmpty(dernier))
            resultat = dernier;

        return resultat;

    }


    #endregion

}
