/*
 * Holds one document's bytes in memory, along with their MD5 digest, a flag telling whether those
 * bytes are currently compressed, a file name and the last error message. Content enters through
 * the ChargerDonnees overloads. The path overload opens a file and passes it to the stream
 * overload, which reads every byte and passes them to the byte-array overload; that overload
 * enforces the size limit, stores the bytes and recomputes the digest. CompresserZIP and
 * DecompresserZIP switch the content between its two forms and recompute the digest each time, so
 * MD5 always matches Donnees as they stand. Most failures return false and leave their text in
 * Message_Erreur, while SetCheminFichier throws.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace CalreVo.Wpf
{
    /// <summary>
    /// Cette classe offre les outils pour charger/décharger un fichier binaire (même ZIP),
    /// mettre une ligne de texte au format binaire, et calculer des CRC du contenu.
    /// </summary>
    public partial class vswDocument
    {
        #region Données membres

        #region Définition des données-membres privées

        /// <summary>
        /// Default size limit in kilobytes: the load checks multiply the limit by 1024, so 2048
        /// allows up to 2,097,152 bytes.
        /// </summary>
        private const int _limite_taille_defaut = 2048;

        private int _longueur_fenetre;
        private int _limite_taille_contenu;
        private string _nom_fichier;

        /// <summary>
        /// MD5 digest of _contenu, 16 bytes, or empty while _contenu is empty; every method that
        /// replaces _contenu recomputes it.
        /// </summary>
        private byte[] _md5;
        private byte[] _contenu;

        /// <summary>
        /// True when _contenu holds compressed data; it is set from the caller's flag on load and
        /// switched by CompresserZIP and DecompresserZIP, which use it to skip work already done.
        /// </summary>
        private bool _termine;

        /// <summary>
        /// Reported in kilobytes: the load checks compare byte lengths with this value times 1024.
        /// </summary>
        public int Max_Length_File_Ko
        {
            get { return _limite_taille_contenu; }
        }

        public string Chemin
        {
            get { return _nom_fichier; }
        }

        public byte[] Donnees
        {
            get { return _contenu; }
        }

        public byte[] MD5
        {
            get { return _md5; }
        }

        public bool EstCompresse
        {
            get { return _termine; }
        }

        /// <summary>
        /// Retourne le message d'erreur éventuel.
        /// </summary>
        public string Message_Erreur
        {
            get { return _erreur; }
        }
        /// <summary>
        /// Most public methods clear it on entry, so it reflects only the latest call.
        /// </summary>
        private string _erreur = String.Empty;
        #endregion

        #endregion

        #region Constructeurs et Destructeur

        public vswDocument()
        {
            _limite_taille_contenu = _limite_taille_defaut;
            _longueur_fenetre = _limite_taille_contenu + (1024);
            _termine = false;
            _md5 = new byte[0];
            _erreur = "";
            _contenu = new byte[0];
            _nom_fichier = String.Empty;
        }

        public vswDocument(string p_strChemin)
            : this()
        {
            SetCheminFichier(p_strChemin);
        }

        /// <summary>
        /// An invalid name makes SetCheminFichier throw, and that exception leaves the constructor.
        /// </summary>
        public vswDocument(string p_strChemin
                            , int p_intTailleMax_Mo)
            : this()
        {
            SetCheminFichier(p_strChemin);

            // p_intTailleMax_Mo is in megabytes and is converted to kilobytes, so 5 gives 5120,
            // that is 5,242,880 bytes allowed; values outside 1 to 100 keep the 2048 default.
            if (p_intTailleMax_Mo > 0
                && p_intTailleMax_Mo <= 100)
            {
                _limite_taille_contenu = p_intTailleMax_Mo * 1024;
                _longueur_fenetre = _limite_taille_contenu + 1024;
            }
        }


        /// <summary>
        /// The finalizer only drops the two array references.
        /// </summary>
        ~vswDocument()
        {
            _contenu = null;
            _md5 = null;
        }

        #endregion

        #region Méthodes Publiques

        /// <summary>
        /// Recopie les données dans la propriété Contenu; p_blnEstCompresse dit si elles sont déjà
        /// compressées. Calcule leur MD5.
        /// </summary>
        public bool ChargerDonnees(byte[] p_Donnees, bool p_blnEstCompresse)
        {
            _erreur = "";
            // Strict greater-than: with the default limit, a 2,097,152-byte array is accepted and
            // one more byte is refused. The array is kept by reference and not copied, so later
            // changes by the caller show through Donnees.
            if (p_Donnees.Length > _limite_taille_contenu * 1024)
            {
                _erreur = "Les données dépassent la limite autorisée !";
                return false;
            }

            _contenu = p_Donnees;
            _termine = p_blnEstCompresse;
            _md5 = this.f_CalculerCrc();
            return true;
        }

        private static CalreVo.Kernel.claFileIcons _FileIcons;

        /// <summary>
        /// Image (32x32) du type de fichier de l'extension donnée.
        /// </summary>
        public static System.Drawing.Image GetImage(string p_Extension)
        {
            // The icon set is created on the first call and shared by all later calls, across all
            // instances.
            if (_FileIcons == null)
                _FileIcons = new CalreVo.Kernel.claFileIcons();
            return _FileIcons.LargeImageList.Images[_FileIcons.GetIndexOfLargeImage(p_Extension)];
        }

        /// <summary>
        /// Recopie le flux de données dans la propriété Contenu.
        /// </summary>
        public bool ChargerDonnees(Stream p_stmData, bool p_blnEstCompresse)
        {
            bool blnRetour;
            _erreur = "";
            try
            {
                // Length must be available, so the stream needs to support seeking; checking here
                // avoids reading an oversized stream before the byte-array overload repeats the
                // same test.
                if (p_stmData.Length > _limite_taille_contenu * 1024)
                    throw new Exception("Les données dépassent la limite autorisée !");


                BinaryReader fluxDeSortie = new BinaryReader(p_stmData);
                _contenu = fluxDeSortie.ReadBytes((int)p_stmData.Length);
                // Closing the BinaryReader also closes p_stmData, so the caller cannot reuse the
                // stream afterwards.
                fluxDeSortie.Close();

                // Routing _contenu back through the byte-array overload keeps the size rule and
                // the digest update in one place.
                blnRetour = this.ChargerDonnees(_contenu, p_blnEstCompresse);
            }
            catch (Exception e)
            {
                _erreur = e.Message;
                blnRetour = false;
            }

            return blnRetour;
        }
        /// <summary>
        /// Recopie le flux de données dans la propriété Contenu.
        /// </summary>
        public bool ChargerDonnees(string p_strChemin, bool p_blnEstCompresse)
        {
            _erreur = "";
            try
            {
                // ouvrir le fichier en binaire
                FileStream fluxFichierSource = new FileStream(p_strChemin, FileMode.Open, FileAccess.Read);
                if (fluxFichierSource.Length > _limite_taille_contenu * 1024)
                    throw new Exception("Les données dépassent la limite autorisée !");

                // The stream overload catches its own exceptions, so a read failure comes back as
                // false with Message_Erreur already set.
                bool blnRetour = this.ChargerDonnees(fluxFichierSource, p_blnEstCompresse);
                // The BinaryReader has already closed this stream; closing it again has no further
                // effect.
                fluxFichierSource.Close();

                return blnRetour;
            }
            catch (Exception e)
            {
                _erreur = e.Message;
                return false;
            }
        }

        /// <summary>
        /// Enregistrer les données de la propriété Donnees dans le fichier ayant pour chemin "p_strChemin"
        /// </summary>
        public bool EnregistrerFichier(string p_strChemin, bool blnEcrase)
        {
            try
            {
                _erreur = "";

                // vérifier l'existence du fichier
                if (File.Exists(p_strChemin) == true)
                {
                    // Overwriting deletes the old file first because the stream below uses
                    // CreateNew, which throws if the file still exists; that exception is caught
                    // and returned as false.
                    if (blnEcrase == true)
                    {
                        File.Delete(p_strChemin);
                    }
                    else
                    {
                        _erreur = "Le fichier est absent ou le chemin est insuffisant !";
                        return false;
                    }
                }

                // ouvrir le fichier en binaire
                FileStream fluxFichierSortie = new FileStream(p_strChemin, FileMode.CreateNew);
                // Writes Donnees in their current form, compressed or not; saving does not change
                // Chemin.
                fluxFichierSortie.Write(_contenu, 0, _contenu.Length);
                fluxFichierSortie.Close();
            }
            catch (Exception e)
            {
                _erreur = e.Message;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Définir le chemin du document
        /// </summary>
        public void SetCheminFichier(object p_strChemin)
        {
            _erreur = "";

            // Convert.ToString turns null into an empty string, which passes the test, so null
            // leaves an empty name.
            if (TesterNomFichier(System.Convert.ToString(p_strChemin)) == false)
                throw new Exception("Le nom du document contient des caractères invalides !");

            _nom_fichier = System.Convert.ToString(p_strChemin);
        }

        /// <summary>
        /// Vérifier l'absence des caractères interdits sur la chaîne "p_nom"
        /// </summary>
        public static bool TesterNomFichier(string p_strNom)
        {
            // Accepts only strings with no control character from 0x00 to 0x1F and none of ? : \ /
            // * > " < |, and the empty string matches. Because the colon and both slashes are
            // refused, a path with a drive letter or folders fails, so the name must be a bare
            // file name.
            System.Text.RegularExpressions.Regex r = new System.Text.RegularExpressions.Regex(
                    string.Format(@"^[^{0}\?:\\/\*>""<\|]*$", @"\x00-\x1F")
                );

            return r.IsMatch(p_strNom);
        }

        /// <summary>
        /// Removes every character that TesterNomFichier refuses, so the result passes that test:
        /// a:b?.txt becomes ab.txt. On an exception, such as a null string, it returns false and
        /// leaves p_strNom unchanged.
        /// </summary>
        public static bool RemplacerNomFichier(ref string p_strNom)
        {
            System.Text.RegularExpressions.Regex r = new System.Text.RegularExpressions.Regex(
                string.Format(@"[{0}\?:\\/\*>""<\|]", @"\x00-\x1F")
            );

            try
            {
                p_strNom = r.Replace(p_strNom, "");
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Obtenir la chaîne hachée du MD5 de la propriété Contenu
        /// </summary>
        public string GetChaineMD5()
        {
            string str = null;
            byte[] array;
            int i;
            string originalValue = "";
            _erreur = "";
            array = MD5;
            for (i = 0; i < array.Length; ++i)
            {
                // Base-16 text of one byte, padded to two digits: 10 gives A, then 0A. A 16-byte
                // digest gives 32 characters, and an empty digest gives an empty string.
                str = Convert.ToString(array[i], 16).ToUpper();
                if (str.Length == 1)
                    str = "0" + str;
                originalValue += str;
            }
            return originalValue;
        }

        /// <summary>
        /// Compresser les données de la propriété Contenu
        /// </summary>
        public bool CompresserZIP()
        {
            _erreur = "";

            // zipper les données
            if (_termine == true)
                return true;

            byte[] donneesCompressees = ZipHelper.Zip(_contenu);
            // A null result from ZipHelper is the only failure signal checked; in that case the
            // content and the flag stay unchanged.
            if (donneesCompressees == null)
            {
                _erreur = "Les données n'ont pas pu être compressées !";
                return false;
            }

            _contenu = donneesCompressees;
            _termine = true;

            // calculer le CRC
            _md5 = this.f_CalculerCrc();
            return true;
        }

        /// <summary>
        /// Décompresser les données de la propriété Contenu
        /// </summary>
        public bool DecompresserZIP()
        {
            _erreur = "";

            // dézipper les données
            if (_termine == false)
                return true;

            byte[] donneesBrutes = ZipHelper.Unzip_ToByteArray(_contenu);
            if (donneesBrutes == null)
            {
                _erreur = "Les données n'ont pas pu être décompressées !";
                return false;
            }

            _contenu = donneesBrutes;
            _termine = false;

            // calculer le CRC
            _md5 = this.f_CalculerCrc();
            return true;
        }

        #endregion
        #region Méthodes Protégées
        /// <summary>
        /// Calculer le Crc de la propriété Contenu
        /// </summary>
        protected byte[] f_CalculerCrc()
        {
            byte[] blank = new byte[0];
            // Empty content yields an empty digest rather than the MD5 of zero bytes.
            if (_contenu.Length == 0)
                return blank;
            return f_CalculerCrc(_contenu);
        }

        /// <summary>
        /// Calculer le Crc de la chaîne "p_strData"
        /// </summary>
        protected byte[] f_CalculerCrc(string p_strData)
        {
            byte[] result;
            var array = new byte[0];
            try
            {
                // The text is hashed as UTF-8 bytes. An empty string gives an empty array, and a
                // null string raises an exception that the catch turns into an empty array.
                if (p_strData.Length > 0)
                {
                    array = Encoding.UTF8.GetBytes(p_strData);
                    result = f_CalculerCrc(array);
                }
                else
                    result = array;
            }
            catch
            {
                array = new byte[0];
                result = array;
            }
            return result;
        }

        /// <summary>
        /// Calculer le Crc sur "p_Data"
        /// </summary>
        protected byte[] f_CalculerCrc(byte[] p_Data)
        {
            var array = new byte[0];
            try
            {
                MD5CryptoServiceProvider mD5 = new MD5CryptoServiceProvider();
                // An empty array is not hashed. Any exception, including one from a null argument,
                // also yields an empty result, so callers cannot tell a failure from empty input.
                if (p_Data.Length != 0)
                    array = mD5.ComputeHash(p_Data);
            }
            catch
            {
                array = new byte[0];
            }
            return array;
        }
        #endregion
    }
}
