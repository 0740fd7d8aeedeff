/*
 * Turns cube query templates into SQL that can be run. Preparation_Of_AxeTemporel_SQL_Instructions
 * resolves the temporal axis field, through hr.dtCubeChamp, to a table-qualified name and its null
 * text, and stores both on ir. Remplacer_Parametres_SQL first expands [Field] references outside
 * quoted literals using the same table. It then fills the {VALEUR} and {CLE} placeholders and
 * hands each %#...% keyword to ir. Debug_SQL_ExecuteScalar sets ir.Date_Reference before replacing
 * the keywords, then runs the query and returns either its single value or an error text.
 */
using System;
using CalreVo.Capabilities;
using CalreVo.Data;
using CalreVo.Exceptions;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    public partial class claDataCubeExtractor : claDataAccess4
    {
        #region Preparation_Of_AxeTemporel_SQL_Instructions

        private void Preparation_Of_AxeTemporel_SQL_Instructions()
        {
            dsCubeSchema.dtCubeChampRow tempRowChamp = null;

            // Both outputs are cleared first, so every early return below leaves them empty rather
            // than holding a previous axis.
            ir.NomSQL_AxeTemporel = "";
            ir.TextNull_AxeTemporel = "";

            #region Traitement des cas ou il n y pas d'axe temporel
            // A blank or whitespace-only axis field name is reported through f_Catch_Error and
            // ends the preparation.
            if (String.IsNullOrWhiteSpace(ir.Criteres.NomChamp_AxeTemporel))
            {
                f_Catch_Error("Erreur - Une structure temporelle a ete choisi comme axe d'analyse !",
                              "",
                              "Cube__Zone_Temps_Chp",
                              "");
                return;
            }
            #endregion

            // The axis field must exist in the cube's field table; a missing row is reported the
            // same way.
            tempRowChamp = hr.dtCubeChamp.FindByFieldName(ir.Criteres.NomChamp_AxeTemporel);
            if (tempRowChamp == null)
            {	// Erreur :Le champ de l'axe temporel n'appartient pas au cube !
                f_Catch_Error("Erreur - Le champ '" + ir.Criteres.NomChamp_AxeTemporel + "' de l'axe temporel n'appartient pas au cube !",
                              "",
                              "Cube__Zone_Temps_Chp",
                              "");
                return;
            }
            // JoinAlias is trimmed before the test, so an alias of spaces counts as none; e.g.
            // field DT with alias J gives J.DT, and with a blank alias it gives Cube.DT.
            if (string.IsNullOrEmpty(tempRowChamp.JoinAlias.Trim()))
                ir.NomSQL_AxeTemporel = "Cube" + "." + ir.Criteres.NomChamp_AxeTemporel;
            else
                ir.NomSQL_AxeTemporel = tempRowChamp.JoinAlias + "." + ir.Criteres.NomChamp_AxeTemporel;
            ir.TextNull_AxeTemporel = tempRowChamp.TextNull;
        }

        #endregion
        #region Select MapPosition

        /// <summary>
        ///  Cette fonction permet de créer le select pour remplir la grille en == 3D .  
        ///   (Select Mapposition)
        /// </summary>
        /// <returns></returns>
        private string CreateSQLFillGrid_TimeZone_MapPosition()
        {
            int k;
            string[] tabCles;
            string SQLText = "";

            #region select PK_Map
            // With no primary key there is nothing to select, so an empty string is returned.
            if (hs.PrimaryKeyTableCube.Length == 0) return "";
            // Keys are ';'-separated and each becomes Contour.<key> AS C_<key>, joined by ' , ';
            // e.g. 'ID;CODE' gives 'Contour.ID AS C_ID , Contour.CODE AS C_CODE'.
            tabCles = hs.PrimaryKeyTableCube.Split(';');
            k = 0;
            while (k < tabCles.Length)
            {
                if (SQLText.Length > 0)
                    SQLText = SQLText + " , ";
                SQLText = SQLText + "Contour" + "." + tabCles[k] + " AS C_" + tabCles[k];
                k++;
            }
            #endregion

            return SQLText;
        }

        #endregion

        #region Remplacer_Parametres_SQL

        /// <summary>
        /// Remplacer les champs du cube, les paramètres et les mots clés dates dans une requête.
        /// </summary>
        /// <param name="p_ChaineSQL"></param>
        /// <param name="p_Valeur"></param>
        /// <param name="p_Cle"></param>
        /// <returns></returns>
        private string Remplacer_Parametres_SQL(string p_ChaineSQL, string p_Valeur, string p_Cle)
        {
            // Field references are expanded before the placeholders are filled, so brackets that
            // come from the value or key are not part of this first pass.
            p_ChaineSQL = Remplacer_ChampsCube_HorsTexte(p_ChaineSQL, false);
            p_ChaineSQL = p_ChaineSQL.Replace("{VALEUR}", p_Valeur);
            p_ChaineSQL = p_ChaineSQL.Replace("{valeur}", p_Valeur);
            // The key is wrapped in quotes, so the second pass leaves brackets inside it alone,
            // while the unquoted value can bring in [Field] references that the second pass
            // expands; only the all-upper and all-lower placeholder spellings are replaced.
            p_ChaineSQL = p_ChaineSQL.Replace("{CLE}", "'" + p_Cle + "'");
            p_ChaineSQL = p_ChaineSQL.Replace("{cle}", "'" + p_Cle + "'");
            p_ChaineSQL = Remplacer_ChampsCube_HorsTexte(p_ChaineSQL, false);
            // Date keywords are handled last, once fields and placeholders are in place.
            p_ChaineSQL = Remplacer_MotsClesDates_SQL(p_ChaineSQL);
            return p_ChaineSQL;
        }

        #endregion

        #region Remplacer_ChampsCube_HorsTexte

        /// <summary>
        /// Remplacer les champs du cube uniquement en dehors des textes entre quotes.
        /// </summary>
        /// <param name="p_ChaineSQL"></param>
        /// <param name="p_ModeListe"></param>
        /// <returns></returns>
        private string Remplacer_ChampsCube_HorsTexte(string p_ChaineSQL, bool p_ModeListe)
        {
            bool flgDansTexte = false;
            string[] tabParties;
            int k;
            string partie;
            string SQLText = "";

            // Splitting on the apostrophe puts even-indexed parts outside literals and odd-indexed
            // parts inside; e.g. "[A] = 'x[B]'" gives "[A] = ", "x[B]" and "", so [A] is expanded
            // and 'x[B]' is re-wrapped untouched; a doubled quote as in 'it''s' leaves an empty
            // outside part between the halves, so it is rebuilt unchanged.
            tabParties = p_ChaineSQL.Split('\'');
            k = 0;
            while (k < tabParties.Length)
            {
                partie = tabParties[k];
                if (flgDansTexte)
                    SQLText = SQLText + "'" + partie + "'";
                else
                    SQLText += Remplacer_ChampsCube_SQL(partie, p_ModeListe);
                flgDansTexte = !flgDansTexte;
                k++;
            }
            return SQLText;
        }

        #endregion

        #region Remplacer_ChampsCube_SQL

        /// <summary>
        /// Remplacer les références [Champ] par la sélection SQL du champ du cube.
        /// </summary>
        /// <param name="p_ChaineSQL"></param>
        /// <param name="p_ModeListe"></param>
        /// <returns></returns>
        private string Remplacer_ChampsCube_SQL(string p_ChaineSQL, bool p_ModeListe)
        {
            int idebut = 0;
            int ifin = 0;
            string nomChamp = null;
            string selectChamp = null;
            string SQLText = p_ChaineSQL;
            dsCubeSchema.dtCubeChampRow tempRowChamp = null;

            // Positions are found in the unchanged input while replacements go into SQLText, so
            // the indices stay valid as substitutions change lengths.
            idebut = p_ChaineSQL.IndexOf("[");
            while (idebut > -1)
            {
                ifin = p_ChaineSQL.IndexOf("]", idebut);
                // A missing ']' (IndexOf gives -1) or an empty '[]' ends the scan, leaving any
                // later references unexpanded.
                if (ifin <= idebut + 1)
                    break;

                nomChamp = p_ChaineSQL.Substring(idebut + 1, ifin - idebut - 1);
                // Unknown names lose their brackets and stay as bare text.
                tempRowChamp = hr.dtCubeChamp.FindByFieldName(nomChamp);
                if (tempRowChamp == null)
                {
                    SQLText = SQLText.Replace("[" + nomChamp + "]", nomChamp);
                }
                else
                {
                    // List mode prefers List_SQLSelect and falls back to Cube_SQLSelect when it is
                    // empty; an empty select also leaves the bare name, and otherwise the select
                    // is wrapped in parentheses to stand as one expression.
                    if (p_ModeListe)
                    {
                        selectChamp = tempRowChamp.List_SQLSelect;
                        if (string.IsNullOrEmpty(selectChamp))
                            selectChamp = tempRowChamp.Cube_SQLSelect;
                    }
                    else
                        selectChamp = tempRowChamp.Cube_SQLSelect;

                    if (string.IsNullOrEmpty(selectChamp))
                        SQLText = SQLText.Replace("[" + nomChamp + "]", nomChamp);
                    else
                        SQLText = SQLText.Replace("[" + nomChamp + "]", "(" + selectChamp + ")");
                }
                // Scanning resumes at the closing bracket; since Replace already rewrote every
                // occurrence of a name, repeats found later change nothing.
                idebut = p_ChaineSQL.IndexOf("[", ifin);
            }
            return SQLText;
        }

        #endregion

        #region public Remplacer_MotsClesDates_SQL

        /// <summary>
        /// Remplacer les mots clés en fonction de la date de référence.
        /// </summary>
        /// <param name="p_ChaineSQL"></param>
        /// <returns></returns>
        public string Remplacer_MotsClesDates_SQL(string p_ChaineSQL)
        {
            int k = 0;
            int iend = 0;
            string motcle = null;

            // A keyword runs from '%#' to the next '%' after the '#', both included; e.g. '%#X%'
            // is passed whole to ir.Detecter_et_Remplacer_MotCle, which receives p_ChaineSQL by
            // reference and may rewrite it.
            k = p_ChaineSQL.IndexOf("%#");
            while (k >= 0)
            {
                iend = p_ChaineSQL.IndexOf("%", k + 1);
                // A start with no closing '%' is skipped and the search moves on.
                if ((iend > 0))
                {
                    motcle = p_ChaineSQL.Substring(k, iend - k + 1);
                    ir.Detecter_et_Remplacer_MotCle(ref p_ChaineSQL, motcle);
                }
                // The next search starts one past the previous start, in the string as it stands
                // after any replacement.
                k = p_ChaineSQL.IndexOf("%#", k + 1);
            }
            return p_ChaineSQL;
        }

        #endregion

        /// <summary>
        /// Strips trailing spaces and commas, e.g. 'A , B , ' becomes 'A , B'.
        /// </summary>
        private string SupprimerSeparateursFin(string str)
        {
            return str.TrimEnd(new char[] { ' ', ',' });
        }


        private void SplitSQLComments(string p_SQLText, ref string pout_comment, ref string pout_text)
        {
            // By default the whole input is the comment and the text part is empty; when the
            // marker is found, the comment is everything before it and the text is what follows
            // from six characters past its start, trimmed, if that offset is inside the string.
            int i = p_SQLText.ToLower().IndexOf("Cube__Zone_Temps_Chp");
            pout_comment = p_SQLText;
            pout_text = "";
            if ((i > -1))
            {
                // Commentaires :
                if ((i < p_SQLText.Length - 6))
                    pout_text = p_SQLText.Substring(i + 6).Trim();
                pout_comment = p_SQLText.Substring(0, i);
            }
        }

        #region Debug_SQL_ExecuteAsScalar

        /// <summary>
        /// Cette fonction permet d'ecuter une requete en mode "Scalar" :
        /// Renvoyer une seule valeur !
        /// </summary>
        /// <param name="p_ChaineSQL"></param>
        /// <param name="p_date"></param>
        /// <returns></returns>
        public object Debug_SQL_ExecuteScalar(string p_ChaineSQL, DateTime p_date)
        {
            claDataCommand tempCMD = null;

            #region Initialisation :
            // Results are reset and the reference date set before keyword replacement, so keywords
            // are resolved with p_date; field references and placeholders are not replaced here.
            f_Raz_Result();
            ir.Date_Reference = p_date;
            p_ChaineSQL = Remplacer_MotsClesDates_SQL(p_ChaineSQL);
            // The final SQL is stored in _LastRequest before execution, so it is kept even when
            // the command fails.
            _LastRequest = p_ChaineSQL;
            tempCMD = _oDataObjectProvider.NewDataCommand();
            tempCMD.CommandText = p_ChaineSQL;
            #endregion

            #region Executer la requete :
            // A failure does not throw: the error message and the SQL, separated by a newline,
            // come back as the result object, as does a fixed message when no row is found.
            if (!tempCMD.ExecuteScalar())
            {
                return tempCMD.ErrorMsg + System.Environment.NewLine + p_ChaineSQL;
            }
            #endregion

            #region Renvoyer le resultat :
            if (tempCMD.NotFound)
                return "Bizarre, Pas de résultat !";

            return tempCMD.Result;
            #endregion
        }
        #endregion
    }
}
