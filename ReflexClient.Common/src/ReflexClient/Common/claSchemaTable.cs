/*
 * Describes one table of the schema as XmlSerializer reads it from the schema file: ids, names,
 * key and label columns, parent, level, order and synchronisation flags. The parameterless
 * constructor sets the defaults, so a Table element that leaves a field out keeps its default
 * value. The public get/set pairs are what the serializer fills. The read-only properties and the
 * XmlIgnore enum view are derived from them and are not read from the file.
 */
using System;
using System.Xml.Serialization;

namespace ReflexClient.Common
{
    public class claSchemaTable
    {

        /// <summary>
        /// _Id_Schema backs Id_Table, and _Nom_Schema backs both Nom_Table and NomPhysique, so
        /// those two names are always equal.
        /// </summary>
        private Int16 _Id_Schema;
        private string _Nom_Schema;
        private string _Alias_Table;
        private Int16 _Domaine;
        private Int16 _Niveau;
        private Int16 _Ordre;
        private bool _Cle_AvecIdEnv;
        private string _Col_Cle;
        private string _Col_Cle_Parent;
        private string _Col_Libelle;
        private Int16 _Id_Table_Parent;
        private byte _TypeCle;
        private bool _Consolidable;
        private bool _SynchroERP;
        private bool _SynchroPartielle;





        public  Int16 Id_Table
        {
            get { return _Id_Schema; }
            set { _Id_Schema = value; }
        }

        /// <summary>
        /// Converts Id_Table through its decimal text. Enum.TryParse accepts digits even when no
        /// member of eSchemaTable has that value, so the exception is raised only for text it
        /// cannot turn into a value of the enum's underlying type.
        /// </summary>
        [XmlIgnore()]
        public eSchemaTable Id_SchemaTable
        {
            get
            {
                eSchemaTable ret;
                if (Enum.TryParse(Id_Table.ToString(), out ret))
                {
                    return ret;
                }
                else
                {
                    throw new Exception("Numéro de ressource non trouvé " + Id_Table.ToString());
                }
            }
        }


        public string Nom_Table
        {
            get { return _Nom_Schema; }
            set { _Nom_Schema = value; }
        }

        public string Alias_Table
        {
            get { return _Alias_Table; }
            set { _Alias_Table = value; }
        }

        /// <summary>Nom de la table dans la base</summary>
        public string NomPhysique
        {
            get { return _Nom_Schema; }
        }

        /// <summary>Colonne libellé préfixée de l'alias de la table</summary>
        public string Alias_Colonne
        {
            // Alias "S" with label column "NOM" gives "S.NOM"; with an empty alias the result
            // starts with a dot.
            get { return _Alias_Table + "." + _Col_Libelle; }
        }
        public Int16 Domaine
        {
            get { return _Domaine; }
            set { _Domaine = value; }
        }
        public Int16 Niveau
        {
            get { return _Niveau; }
            set { _Niveau = value; }
        }
        public Int16 Ordre
        {
            get { return _Ordre; }
            set { _Ordre = value; }
        }
        public bool Cle_AvecIdEnv
        {
            get { return _Cle_AvecIdEnv; }
            set { _Cle_AvecIdEnv = value; }
        }

        public string Col_Cle
        {
            get { return _Col_Cle; }
            set { _Col_Cle = value; }
        }

        public string Col_Cle_Parent
        {
            get { return _Col_Cle_Parent; }
            set { _Col_Cle_Parent = value; }
        }

        public string Col_Libelle
        {
            get { return _Col_Libelle; }
            set { _Col_Libelle = value; }
        }

        public Int16 Id_Table_Parent
        {
            get { return _Id_Table_Parent; }
            set { _Id_Table_Parent = value; }
        }

        public byte TypeCle
        {
            get { return _TypeCle; }
            set { _TypeCle = value; }
        }
        public bool Consolidable
        {
            get { return _Consolidable; }
            set { _Consolidable = value; }
        }
        public bool SynchroERP
        {
            get { return _SynchroERP; }
            set { _SynchroERP = value; }
        }
        public bool SynchroPartielle
        {
            get { return _SynchroPartielle; }
            set { _SynchroPartielle = value; }
        }

        // constructeur pour désérialiser le Schéma
        public claSchemaTable()
        {
            // Defaults: TypeCle 1 and SynchroERP true; every other number is 0, every flag false
            // and every string empty rather than null.
            this.Id_Table = 0;
            this.Nom_Table = "";
            this.Col_Cle = "";
            this.Alias_Table = "";
            this.Col_Cle_Parent = "";
            this.Cle_AvecIdEnv = false;
            this.Col_Libelle = "";
            this.Domaine = 0;
            this.Niveau = 0;
            this.Ordre = 0;
            this.TypeCle = 1;
            this.Consolidable = false;
            this.SynchroERP = true;
            this.SynchroPartielle = false;
            this.Id_Table_Parent = 0;
        }



    }




}
