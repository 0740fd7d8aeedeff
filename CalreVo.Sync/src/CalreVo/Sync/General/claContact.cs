namespace CalreVo.Sync.General
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Contact
    /// </summary>
    public class claContact : IEquatable<claContact>
    {
        #region Properties

        /// <summary>
        /// GetSet de l'Id du contact Google
        /// </summary>
        private string m_id = string.Empty;
        /// <summary>
        /// GetSet de l'Id du contact Google
        /// </summary>
        public string Id
        {
            get { return m_id; }
            // Setters in this class store any value, including null, without checking. Fields
            // start as the empty string, so a property later set to null makes the contact unequal
            // to one left empty, because Equals tells null and empty apart.
            set { m_id = value; }
        }

        /// <summary>
        /// Nom du contact
        /// </summary>
        private string m_nom = string.Empty;

        /// <summary>
        /// GetSet du Nom du contact Google
        /// </summary>
        public string Nom
        {
            get { return m_nom; }
            set { m_nom = value; }
        }

        /// <summary>
        /// Prenom du contact
        /// </summary>
        private string m_prenom = string.Empty;

        /// <summary>
        /// GetSet du prenom du contact
        /// </summary>
        public string Prenom
        {
            get { return m_prenom; }
            set { m_prenom = value; }
        }

        /// <summary>
        /// Adresse email du contact
        /// </summary>
        private string m_emailProfessionnel = string.Empty;
        /// <summary>
        /// GetSet de l'adresse email du contact
        /// </summary>
        public string EmailProfessionnel
        {
            get { return m_emailProfessionnel; }
            set { m_emailProfessionnel = value; }
        }

        /// <summary>
        /// Adresse email personnel du contact
        /// </summary>
        private string m_emailPersonnel = string.Empty;

        /// <summary>
        /// GetSet de l'adresse email du contact
        /// </summary>
        public string EmailPersonnel
        {
            get { return m_emailPersonnel; }
            set { m_emailPersonnel = value; }
        }

        /// <summary>
        /// Autre adresse email du contact
        /// </summary>
        private string m_emailAutre = string.Empty;

        /// <summary>
        /// GetSet de l'adresse email du contact
        /// </summary>
        public string EmailAutre
        {
            get { return m_emailAutre; }
            set { m_emailAutre = value; }
        }

        /// <summary>
        /// Numero tel principal du contact
        /// </summary>
        private string m_NumeroTelBureau = string.Empty;

        /// <summary>
        /// GetSet du numero de telephone du contact
        /// </summary>
        public string NumeroTelBureau
        {
            get { return m_NumeroTelBureau; }
            set { m_NumeroTelBureau = value; }
        }

        /// <summary>
        /// Numero tel domicile du contact
        /// </summary>
        private string m_NumeroTelDomicile = string.Empty;

        /// <summary>
        /// GetSet du numero de telephone du contact
        /// </summary>
        public string NumeroTelDomicile
        {
            get { return m_NumeroTelDomicile; }
            set { m_NumeroTelDomicile = value; }
        }

        /// <summary>
        /// Numero de telecopie professionnel du contact
        /// </summary>
        private string m_numeroTelCopieBureau = string.Empty;

        /// <summary>
        /// GetSet du numero de telecopie du contact
        /// </summary>
        public string NumeroTelTelecopieBureau
        {
            get { return m_numeroTelCopieBureau; }
            set { m_numeroTelCopieBureau = value; }
        }

        /// <summary>
        /// Numero tel mobile du contact
        /// </summary>
        private string m_NumeroTelMobile = string.Empty;

        /// <summary>
        /// GetSet du numero de telephone du contact
        /// </summary>
        public string NumeroTelMobile
        {
            get { return m_NumeroTelMobile; }
            set { m_NumeroTelMobile = value; }
        }

        /// <summary>
        /// Numero de telecopie domicile du contact
        /// </summary>
        private string m_numeroTelCopieDomicile = string.Empty;

        /// <summary>
        /// GetSet du numero de telecopie du contact
        /// </summary>
        public string NumeroTelTelecopieDomicile
        {
            get { return m_numeroTelCopieDomicile; }
            set { m_numeroTelCopieDomicile = value; }
        }

        /// <summary>
        /// Numero tel autre du contact
        /// </summary>
        private string m_NumeroTelAutre = string.Empty;

        /// <summary>
        /// GetSet du numero de telephone du contact
        /// </summary>
        public string NumeroTelAutre
        {
            get { return m_NumeroTelAutre; }
            set { m_NumeroTelAutre = value; }
        }

        /// <summary>
        /// Numero tel principal du contact
        /// </summary>
        private string m_NumeroTelPrincipal = string.Empty;

        /// <summary>
        /// GetSet du numero de telephone du contact
        /// </summary>
        public string NumeroTelPrincipal
        {
            get { return m_NumeroTelPrincipal; }
            set { m_NumeroTelPrincipal = value; }
        }

        /// <summary>
        /// Notes
        /// </summary>
        private string m_note = string.Empty;

        /// <summary>
        /// Notes
        /// </summary>
        public string Note
        {
            get { return m_note; }
            set { m_note = value; }
        }

        /// <summary>
        /// Fonction
        /// </summary>
        private string m_fonction = string.Empty;

        /// <summary>
        /// Fonction
        /// </summary>
        public string Fonction
        {
            get { return m_fonction; }
            set { m_fonction = value; }
        }

        /// <summary>
        /// Nom Société
        /// </summary>
        private string m_nomSociete = string.Empty;

        /// <summary>
        /// Nom Société
        /// </summary>
        public string NomSociete
        {
            get { return m_nomSociete; }
            set { m_nomSociete = value; }
        }

        /// <summary>
        /// Adresse professionnelle
        /// </summary>
        private string m_adrBureauRue = string.Empty;

        /// <summary>
        /// Adresse professionnelle
        /// </summary>
        public string AdrBureauRue
        {
            get { return m_adrBureauRue; }
            set { m_adrBureauRue = value; }
        }

        /// <summary>
        /// Ville adresse professionnelle
        /// </summary>
        private string m_adrBureauVille = string.Empty;
        /// <summary>
        /// Ville adresse professionnelle
        /// </summary>
        public string AdrBureauVille
        {
            get { return m_adrBureauVille; }
            set { m_adrBureauVille = value; }
        }

        /// <summary>
        /// Code Postal adresse professionnelle
        /// </summary>
        private string m_adrBureauCodePostal = string.Empty;
        /// <summary>
        /// Code Postal adresse professionnelle
        /// </summary>
        public string AdrBureauCodePostal
        {
            get { return m_adrBureauCodePostal; }
            set { m_adrBureauCodePostal = value; }
        }

        /// <summary>
        /// Pays adresse professionnelle
        /// </summary>
        private string m_adrBureauPays = string.Empty;

        /// <summary>
        /// Pays adresse professionnelle
        /// </summary>
        public string AdrBureauPays
        {
            get { return m_adrBureauPays; }
            set { m_adrBureauPays = value; }
        }

        /// <summary>
        /// Adresse domicile
        /// </summary>
        private string m_AdrDomicileRue = string.Empty;
        /// <summary>
        /// Adresse domicile
        /// </summary>
        public string AdrDomicileRue
        {
            get { return m_AdrDomicileRue; }
            set { m_AdrDomicileRue = value; }
        }

        /// <summary>
        /// Ville adresse domicile
        /// </summary>
        private string m_adrDomicileVille = string.Empty;
        /// <summary>
        /// Ville adresse domicile
        /// </summary>
        public string AdrDomicileVille
        {
            get { return m_adrDomicileVille; }
            set { m_adrDomicileVille = value; }
        }

        /// <summary>
        /// Code Postal adresse domicile
        /// </summary>
        private string m_adrDomicileCodePostal = string.Empty;
        /// <summary>
        /// Code Postal adresse domicile
        /// </summary>
        public string AdrDomicileCodePostal
        {
            get { return m_adrDomicileCodePostal; }
            set { m_adrDomicileCodePostal = value; }
        }

        /// <summary>
        /// Pays adresse domicile
        /// </summary>
        private string m_adrDomicilePays = string.Empty;

        /// <summary>
        /// Pays adresse domicile
        /// </summary>
        public string AdrDomicilePays
        {
            get { return m_adrDomicilePays; }
            set { m_adrDomicilePays = value; }
        }

        /// <summary>
        /// Autre adresse
        /// </summary>
        private string m_AdrAutreRue = string.Empty;
        /// <summary>
        /// Adresse Autre adresse
        /// </summary>
        public string AdrAutreRue
        {
            get { return m_AdrAutreRue; }
            set { m_AdrAutreRue = value; }
        }

        /// <summary>
        /// Ville autre adresse
        /// </summary>
        private string m_adrAutreVille = string.Empty;
        /// <summary>
        /// Ville autre adresse
        /// </summary>
        public string AdrAutreVille
        {
            get { return m_adrAutreVille; }
            set { m_adrAutreVille = value; }
        }

        /// <summary>
        /// Code Postal autre adresse
        /// </summary>
        private string m_adrAutreCodePostal = string.Empty;
        /// <summary>
        /// Code Postal autre adresse
        /// </summary>
        public string AdrAutreCodePostal
        {
            get { return m_adrAutreCodePostal; }
            set { m_adrAutreCodePostal = value; }
        }

        /// <summary>
        /// Pays autre adresse
        /// </summary>
        private string m_adrAutrePays = string.Empty;

        /// <summary>
        /// Pays autre adresse
        /// </summary>
        public string AdrAutrePays
        {
            get { return m_adrAutrePays; }
            set { m_adrAutrePays = value; }
        }
        #endregion

        #region Constructors

        /// <summary>
        /// Construit un contact vide
        /// </summary>
        public claContact() { }
        #endregion

        #region Members

        /// <summary>
        /// Affiche le nom complet du contact
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // Shows only the names, so distinct contacts with the same Nom and Prenom print the
            // same. Example: Nom "A" and Prenom "B" give "[A][B]"; a null Nom concatenates as
            // empty, giving "[][B]".
            return "[" + Nom + "][" + Prenom + "]";
        }
        #endregion

        /// <summary>Retourne une valeur indiquant si l'objet actuel est égal à un autre objet de même type.
        /// </summary>
        /// <param name="obj">Objet à comparer avec cette instance.
        /// </param>
        /// <returns>
        /// <see cref="T:System.Boolean"/> vrai si l'objet actuel est égal au paramètre <paramref name="obj"/> ; sinon, faux.
        /// </returns>
        public override bool Equals(object obj)
        {
            // The as cast gives null for a null argument or any other type, and the typed overload
            // turns that into false instead of throwing.
            return this.Equals(obj as claContact);
        }

        /// <summary>Retourne une valeur indiquant si l'objet actuel est égal à un autre objet de même type.
        /// </summary>
        /// <param name="p_secondContact">Objet à comparer avec cette instance.
        /// </param>
        /// <returns>
        /// <see cref="T:System.Boolean"/> vrai si l'objet actuel est égal au paramètre <paramref name="p_secondContact"/> ; sinon, faux.
        /// </returns>
        public bool Equals(claContact p_secondContact)
        {
            #region Gestion des objets null
            // A null argument is never equal. ReferenceEquals compares references without going
            // through the overloaded == below. The type check is exact, so an instance of a
            // derived type never equals a claContact, even with the same field values. Strings are
            // compared with ==, which is ordinal and case-sensitive. "Paris" and "paris", or a
            // trailing space, count as a difference, and null differs from the empty string each
            // field starts with. Id takes part, so the same person stored under two Ids is not
            // equal. A property hashed in GetHashCode must also be compared here, or equal
            // contacts could get different hashes.
            if (ReferenceEquals(p_secondContact, null)) return false;
            #endregion

            // Optimization for a common success case.
            if (ReferenceEquals(this, p_secondContact))
                return true;

            // If run-time types are not exactly the same, return false.
            if (this.GetType() != p_secondContact.GetType())
                return false;

            // Return true if the fields match.
            // Note that the base class is not invoked because it is
            // System.Object, which defines Equals as reference equality.

            return (
                this.Id == p_secondContact.Id &&
                this.Nom == p_secondContact.Nom &&
                this.Prenom == p_secondContact.Prenom &&
                this.EmailProfessionnel == p_secondContact.EmailProfessionnel &&
                this.EmailPersonnel == p_secondContact.EmailPersonnel &&
                this.EmailAutre == p_secondContact.EmailAutre &&
                this.NumeroTelBureau == p_secondContact.NumeroTelBureau &&
                this.NumeroTelDomicile == p_secondContact.NumeroTelDomicile &&
                this.NumeroTelTelecopieBureau == p_secondContact.NumeroTelTelecopieBureau &&
                this.NumeroTelMobile == p_secondContact.NumeroTelMobile &&
                this.NumeroTelTelecopieDomicile == p_secondContact.NumeroTelTelecopieDomicile &&
                this.NumeroTelAutre == p_secondContact.NumeroTelAutre &&
                this.NumeroTelPrincipal == p_secondContact.NumeroTelPrincipal &&
                this.Note == p_secondContact.Note &&
                this.Fonction == p_secondContact.Fonction &&
                this.NomSociete == p_secondContact.NomSociete &&
                this.AdrBureauRue == p_secondContact.AdrBureauRue &&
                this.AdrBureauVille == p_secondContact.AdrBureauVille &&
                this.AdrBureauCodePostal == p_secondContact.AdrBureauCodePostal &&
                this.AdrBureauPays == p_secondContact.AdrBureauPays &&
                this.AdrDomicileRue == p_secondContact.AdrDomicileRue &&
                this.AdrDomicileVille == p_secondContact.AdrDomicileVille &&
                this.AdrDomicileCodePostal == p_secondContact.AdrDomicileCodePostal &&
                this.AdrDomicilePays == p_secondContact.AdrDomicilePays &&
                this.AdrAutreRue == p_secondContact.AdrAutreRue &&
                this.AdrAutreVille == p_secondContact.AdrAutreVille &&
                this.AdrAutreCodePostal == p_secondContact.AdrAutreCodePostal &&
                this.AdrAutrePays == p_secondContact.AdrAutrePays);
        }

        /// <summary>Sert de fonction de hachage pour ce type.
        /// </summary>
        /// <returns>Code de hachage du type actuel.
        /// </returns>
        public override int GetHashCode()
        {
            // Combines the hash of each property compared in Equals: multiply the running value by
            // -1521134295, then add the next string's hash. The products overflow and wrap around,
            // which relies on unchecked arithmetic, the C# default. Built with /checked, these
            // lines would throw OverflowException. Each property's term is scaled by the constant
            // once per later step; Nom is added second of 28, so its hash is multiplied 26 more
            // times. EqualityComparer<string>.Default returns 0 for a null string, so a property
            // set to null does not throw here. Every property is settable, so changing one after
            // the contact is used as a key in a Dictionary or HashSet changes this value, and the
            // entry can no longer be found. String hash codes are not guaranteed to match across
            // processes or framework versions, so this value should not be stored between runs.
            var hashCode = -1048724997;
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.Id);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.Nom);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.Prenom);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.EmailProfessionnel);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.EmailPersonnel);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.EmailAutre);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.NumeroTelBureau);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.NumeroTelDomicile);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.NumeroTelTelecopieBureau);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.NumeroTelMobile);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.NumeroTelTelecopieDomicile);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.NumeroTelAutre);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.NumeroTelPrincipal);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.Note);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.Fonction);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.NomSociete);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrBureauRue);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrBureauVille);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrBureauCodePostal);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrBureauPays);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrDomicileRue);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrDomicileVille);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrDomicileCodePostal);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrDomicilePays);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrAutreRue);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrAutreVille);
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrAutreCodePostal);
            // The last term gets no further multiplication, so AdrAutrePays adds its hash
            // unscaled.
            hashCode = hashCode * -1521134295 + System.Collections.Generic.EqualityComparer<string>.Default.GetHashCode(this.AdrAutrePays);
            return hashCode;
        }

        /// <summary>Retourne une valeur indiquant si deux objets de même type sont égaux.
        /// </summary>
        /// <param name="left">Premier objet à vérifier.
        /// </param>
        /// <param name="right">Second objet à vérifier.
        /// </param>
        /// <returns>
        /// <see cref="T:System.Boolean"/> vrai si <paramref name="left"/> et <paramref name="right"/> sont égaux ; sinon, faux.
        /// </returns>
        public static bool operator ==(claContact left, claContact right)
        {
            // EqualityComparer<claContact>.Default handles nulls before calling
            // Equals(claContact): both null gives true, exactly one null gives false. So ==
            // compares field values, not references. Use ReferenceEquals where identity is meant,
            // as in the checks inside Equals.
            return EqualityComparer<claContact>.Default.Equals(left, right);
        }

        /// <summary>Retourne une valeur indiquant si deux objets de même type sont différents.
        /// </summary>
        /// <param name="left">Premier objet à vérifier.
        /// </param>
        /// <param name="right">Second objet à vérifier.
        /// </param>
        /// <returns>
        /// <see cref="T:System.Boolean"/> vrai si <paramref name="left"/> et <paramref name="right"/> sont différents ; sinon, faux.
        /// </returns>
        public static bool operator !=(claContact left, claContact right)
        {
            // Defined as the negation of == so the two operators never disagree.
            return !(left == right);
        }
    }
}
