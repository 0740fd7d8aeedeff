/*
 * Holds the editable profile of one user for an administration screen: identity and contact
 * strings, environment and profile identifiers, two restriction identifiers, and groups of boolean
 * rights for general administration, CRM records and cubes. Each property reads its backing field
 * and writes through modelBase's SetProperty, so every assignment goes through the same base-class
 * handling. No setter checks or adjusts another property; for example, setting chk_super_user
 * leaves the admin flags as they were. String fields start empty except Password, which stays null
 * until assigned.
 */
using ReflexClient.Common;
using System;

namespace ReflexClient.Models
{
    public class modelAdminDetailUser : modelBase
    {
        /// <summary>
        /// Held as a short, so the identifier is limited to -32768..32767, and an int source needs
        /// an explicit cast before assignment.
        /// </summary>
        short _id_user;
        string _Login = "";
        /// <summary>
        /// Not initialised, unlike the other strings, so it reads null until a value is set.
        /// </summary>
        string _Password;
        string _Nom = "";
        string _Prenom = "";
        string _Email = "";
        string _Telephone = "";

        /// <summary>
        /// A byte limits the environment identifier to 0..255.
        /// </summary>
        byte _id_env;
        int _id_profil;
        /// <summary>
        /// The two restriction identifiers are plain ints, and this class keeps no link between
        /// them and any restriction model.
        /// </summary>
        int _id_rest_societe;
        int _id_rest_etablis;
        Boolean _chk_super_user;
        Boolean _chk_admin_user;
        Boolean _chk_admin_param;
        Boolean _chk_actif;

        /// <summary>
        /// Like the other numeric fields, it reads 0 until a value is assigned.
        /// </summary>
        int _id_commercial;
        /// <summary>
        /// CRM rights: four separate flags, none of which implies another here.
        /// </summary>
        Boolean _chk_CRM_voir_mes_societes;
        Boolean _chk_CRM_modif_enr;
        Boolean _chk_CRM_voir_enr_annules;
        Boolean _chk_CRM_reactiver_enr_annules;

        /// <summary>
        /// Cube rights, stored and set the same way as the CRM flags.
        /// </summary>
        Boolean _chk_admin_cubes;
        Boolean _chk_synchro_sources_conso_cubes;
        Boolean _chk_modif_cubes;

        public short id_user
        {
            get { return this._id_user; }
            set { SetProperty(ref this._id_user, value); }
        }

        public string Login
        {
            get { return this._Login; }
            set { SetProperty(ref this._Login, value); }
        }

        /// <summary>
        /// The value is stored exactly as given; nothing here hashes, trims or masks it.
        /// </summary>
        public string Password
        {
            get { return this._Password; }
            set { SetProperty(ref this._Password, value); }
        }

        public string Nom
        {
            get { return this._Nom; }
            set { SetProperty(ref this._Nom, value); }
        }

        public string Prenom
        {
            get { return this._Prenom; }
            set { SetProperty(ref this._Prenom, value); }
        }

        public string Email
        {
            get { return this._Email; }
            set { SetProperty(ref this._Email, value); }
        }

        public string Telephone
        {
            get { return this._Telephone; }
            set { SetProperty(ref this._Telephone, value); }
        }

        public byte id_env
        {
            get { return this._id_env; }
            set { SetProperty(ref this._id_env, value); }
        }

        public int id_profil
        {
            get { return this._id_profil; }
            set { SetProperty(ref this._id_profil, value); }
        }

        public int id_rest_societe
        {
            get { return this._id_rest_societe; }
            set { SetProperty(ref this._id_rest_societe, value); }
        }

        public int id_rest_etablis
        {
            get { return this._id_rest_etablis; }
            set { SetProperty(ref this._id_rest_etablis, value); }
        }

        /// <summary>
        /// Independent of chk_admin_user and chk_admin_param, so callers must set each flag
        /// themselves.
        /// </summary>
        public Boolean chk_super_user
        {
            get { return this._chk_super_user; }
            set { SetProperty(ref this._chk_super_user, value); }
        }
        
        public Boolean chk_admin_user
        {
            get { return this._chk_admin_user; }
            set { SetProperty(ref this._chk_admin_user, value); }
        }

        public Boolean chk_admin_param
        {
            get { return this._chk_admin_param; }
            set { SetProperty(ref this._chk_admin_param, value); }
        }

        public Boolean chk_actif
        {
            get { return this._chk_actif; }
            set { SetProperty(ref this._chk_actif, value); }
        }

        public int id_commercial
        {
            get { return this._id_commercial; }
            set { SetProperty(ref this._id_commercial, value); }
        }

        public Boolean chk_CRM_voir_mes_societes
        {
            get { return this._chk_CRM_voir_mes_societes; }
            set { SetProperty(ref this._chk_CRM_voir_mes_societes, value); }
        }

        public Boolean chk_CRM_modif_enr
        {
            get { return this._chk_CRM_modif_enr; }
            set { SetProperty(ref this._chk_CRM_modif_enr, value); }
        }

        public Boolean chk_CRM_voir_enr_annules
        {
            get { return this._chk_CRM_voir_enr_annules; }
            set { SetProperty(ref this._chk_CRM_voir_enr_annules, value); }
        }

        public Boolean chk_CRM_reactiver_enr_annules
        {
            get { return this._chk_CRM_reactiver_enr_annules; }
            set { SetProperty(ref this._chk_CRM_reactiver_enr_annules, value); }
        }

        public Boolean chk_admin_cubes
        {
            get { return this._chk_admin_cubes; }
            set { SetProperty(ref this._chk_admin_cubes, value); }
        }

        public Boolean chk_synchro_sources_conso_cubes
        {
            get { return this._chk_synchro_sources_conso_cubes; }
            set { SetProperty(ref this._chk_synchro_sources_conso_cubes, value); }
        }
        
        public Boolean chk_modif_cubes
        {
            get { return this._chk_modif_cubes; }
            set { SetProperty(ref this._chk_modif_cubes, value); }
        }

    }
}
