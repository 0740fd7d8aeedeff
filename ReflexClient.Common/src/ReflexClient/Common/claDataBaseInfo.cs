/*
 * Describes one data connection: source code, engine, data source, database, driver, credentials,
 * folder, file type, separator and timeout. All of these are plain settable properties.
 * Libelle_Base joins several of them into a single display label. CompareTo checks ten of the
 * settings against another instance, case-insensitively, and rejects any other type. Two static
 * helpers check candidate database and server names against regular expressions after lowercasing
 * the input.
 */
using System;
using System.Text.RegularExpressions;
using CalreVo.Kernel;

namespace ReflexClient.Common
{
    public class claDataBaseInfo : IComparable
    {
        private string _source = "";

        private string _moteur = "";

        private string _dataSourceName = "";

        private string _dataBaseName = "";

        private string _driverName = "";

        private string _login = "";

        private string _password = "";

        private string _folder = "";

        private string _fileType = "";

        private string _fileSeparator = "";

        private int _connectionTimeOut;

        private const string LocalHostName = "localhost";

        private string _nomBase = "";

        public string Source
        {
            get
            {
                return _source;
            }
            set
            {
                _source = value;
            }
        }

        public string Moteur
        {
            get
            {
                return _moteur;
            }
            set
            {
                _moteur = value;
            }
        }

        public string DataSourceName
        {
            get
            {
                return _dataSourceName;
            }
            set
            {
                _dataSourceName = value;
            }
        }

        public string DataBaseName
        {
            get
            {
                return _dataBaseName;
            }
            set
            {
                _dataBaseName = value;
            }
        }

        public string DriverName
        {
            get
            {
                return _driverName;
            }
            set
            {
                _driverName = value;
            }
        }

        public string Login
        {
            get
            {
                return _login;
            }
            set
            {
                _login = value;
            }
        }

        public string Password
        {
            get
            {
                return _password;
            }
            set
            {
                _password = value;
            }
        }

        public string Folder
        {
            get
            {
                return _folder;
            }
            set
            {
                _folder = value;
            }
        }

        public string FileType
        {
            get
            {
                return _fileType;
            }
            set
            {
                _fileType = value;
            }
        }

        public string FileSeparator
        {
            get
            {
                return _fileSeparator;
            }
            set
            {
                _fileSeparator = value;
            }
        }

        public int ConnectionTimeOut
        {
            get
            {
                return _connectionTimeOut;
            }
            set
            {
                _connectionTimeOut = value;
            }
        }

        public string Nom_Base
        {
            get
            {
                return _nomBase;
            }
            set
            {
                _nomBase = value;
            }
        }

        public string Libelle_Moteur
        {
            get
            {
                string moteur = Moteur;
                if (moteur == "SqlServer2005")
                {
                    return "";
                }
                if (moteur == "SqlServer2008")
                {
                    return "";
                }
                return string.Empty;
            }
        }

        public string Libelle_Base
        {
            // The label joins the engine label, the Source text passed through
            // StringTools.FirstLetterToUpper, the data source name and the database name. For
            // example, with DataSourceName SRV and DataBaseName Compta, the label ends in " -
            // SRV//Compta".
            get
            {
                return string.Concat(new string[]
                {
                    Libelle_Moteur,
                    " - ",
                    StringTools.FirstLetterToUpper(Source),
                    " - ",
                    DataSourceName,
                    "//",
                    DataBaseName
                });
            }
        }


        /// <summary>
        /// Every string starts empty and ConnectionTimeOut starts at 10; Nom_Base is not touched
        /// here and keeps its field initializer.
        /// </summary>
        public claDataBaseInfo()
        {
            DataSourceName = "";
            Source = "";
            DataBaseName = "";
            DriverName = "";
            Login = "";
            Password = "";
            FileSeparator = "";
            ConnectionTimeOut = 10;
            Folder = "";
            FileType = "";
            Moteur = "";
        }

        public bool EstBasePasserelle()
        {
            // Uses ordinal, case-sensitive equality, so "pasrl" does not match; only the exact
            // codes PASRL and REFLX return true.
            return Source == "PASRL" || Source == "REFLX";
        }

        public int CompareTo(object obj)
        {
            // A null argument or any object that is not a claDataBaseInfo fails the cast and
            // throws ArgumentException.
            claDataBaseInfo cdtDataBaseInfo = obj as claDataBaseInfo;
            if (cdtDataBaseInfo == null)
            {
                throw new ArgumentException("Object is not a claDataBaseInfo");
            }
            if (string.Compare(Source, cdtDataBaseInfo.Source, true) != 0)
            {
                return 0;
            }
            if (string.Compare(Moteur, cdtDataBaseInfo.Moteur, true) != 0)
            {
                return 0;
            }
            if (string.Compare(DataSourceName, cdtDataBaseInfo.DataSourceName, true) != 0)
            {
                return 0;
            }
            if (string.Compare(DataBaseName, cdtDataBaseInfo.DataBaseName, true) != 0)
            {
                return 0;
            }
            if (string.Compare(DriverName, cdtDataBaseInfo.DriverName, true) != 0)
            {
                return 0;
            }
            if (string.Compare(Login, cdtDataBaseInfo.Login, true) != 0)
            {
                return 0;
            }
            if (string.Compare(Password, cdtDataBaseInfo.Password, true) != 0)
            {
                return 0;
            }
            if (string.Compare(Folder, cdtDataBaseInfo.Folder, true) != 0)
            {
                return 0;
            }
            if (string.Compare(FileType, cdtDataBaseInfo.FileType, true) != 0)
            {
                return 0;
            }
            if (string.Compare(FileSeparator, cdtDataBaseInfo.FileSeparator, true) != 0)
            {
                return 0;
            }
            return -1;
        }

        public static bool IsValidDataBaseName(string p_Name)
        {
            // The pattern is passed as a format argument, so its braces are not parsed by
            // string.Format. The name must start with a letter or underscore and be followed by at
            // least one letter, digit, underscore or hyphen. For example, "db_1" and "base-2"
            // pass, while "1db" and the single character "a" fail. The lookahead also rejects the
            // exact word "pattern", and a null name throws when ToLower is called.
            return new Regex(string.Format("^{0}$", "(?!^(pattern)$)^[a-zA-Z_]{1}[a-zA-Z0-9_-]+$")).IsMatch(p_Name.ToLower());
        }

        public static bool IsValidServerDataBaseName(string p_Name)
        {
            // The lookahead requires three consecutive letters somewhere in the name, and only
            // letters, digits and underscores are allowed. For example, "srv01" passes, while
            // "ab1c" (no three letters in a row) and "my-db" (hyphen) fail. A null name throws
            // when ToLower is called.
            return new Regex(string.Format("^{0}$", "(?!^(pattern)$)^(?=.*[a-zA-Z]{3})[a-zA-Z0-9_]+$")).IsMatch(p_Name.ToLower());
        }
    }
}
