namespace CalreVo.Sync.General
{
    using System;

    /// <summary>
    /// Does not override Equals, so groups compare by reference.
    /// </summary>
    public class claGroupeContact
    {
        /// <summary>
        /// Nom du groupe
        /// </summary>
        private string m_nom;

        /// <summary>
        /// Identifiant du groupe
        /// </summary>
        private string m_Id;

        /// <summary>
        /// GetSet de l'identifiant du groupe
        /// </summary>
        public string Id
        {
            get { return m_Id; }
            set
            {
                // An empty string is rejected too, still as ArgumentNullException.
                if (string.IsNullOrEmpty(value)) throw new ArgumentNullException();
                this.m_Id = value;
            }
        }

        /// <summary>
        /// GetSet du Nom du groupe
        /// </summary>
        public string Nom
        {
            get { return m_nom; }
            set
            {
                if (string.IsNullOrEmpty(value)) throw new ArgumentNullException();
                this.m_nom = value;
            }
        }

        #region Constructors
        /// <summary>
        /// Goes through both setters so their checks apply; Id is checked first.
        /// </summary>
        public claGroupeContact(string p_id, string p_nom)
        {
            this.Id = p_id;
            this.Nom = p_nom;
        }

        /// <summary>
        /// Construit un objet sur la base du nom, sans identifiant
        /// </summary>
        /// <param name="p_nom"></param>
        internal claGroupeContact(string p_nom)
        {
            // Writes the field directly to skip the Id setter's check, so Id reads null until it
            // is set.
            this.m_Id = null;
            this.Nom = p_nom;
        }
        #endregion
    }
}
