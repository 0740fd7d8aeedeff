using ReflexClient.Common;
using System;
using System.Data;

namespace ReflexClient.DataLayer
{
    public partial class claDataCubeExtractor : claDataAccess4
    {
        #region Méthodes

        #region Privées

        /// <summary>
        /// Construit la requête SQL
        /// </summary>
        private void f_ListParam_Fill_New_SQL(eDemandeRequeteSQL p_Demande_Requete)
        {
            switch (p_Demande_Requete)
            {
                case eDemandeRequeteSQL.ListeChampsALires_Table:
                    iy = global::c.ng("", 62812) + it;
                    iy = iy + global::c.ng("", 59845) + ht + global::c.ng("", 59271);
                    iy += iu;
                    iy = iy + global::c.ng("", 62150) + iv;
                    return;

                case eDemandeRequeteSQL.NumLignesTotales_Query:
                    iy = global::c.ng("", 61839);
                    iy = iy + global::c.ng("", 63458) + ht + global::c.ng("", 59271);
                    iy += iu;
                    iy = iy + global::c.ng("", 62150) + iv;
                    iy = iy + global::c.ng("", 60092) + iw;
                    break;

                default:
                    iy = global::c.ng("", 62812) + it;
                    iy = iy + global::c.ng("", 59845) + ht + global::c.ng("", 59271);
                    iy += iu;
                    iy = iy + global::c.ng("", 62150) + iv;
                    iy = iy + global::c.ng("", 60092) + iw;
                    break;
            }

            if (ix.Length > 0)
            {
                iy = iy + global::c.ng("", 60445) + ix;
            }
        }

        private void ListParam_Prepare_Rows_And_Columns()
        {
            iy += global::c.ng("", 57930);
            iy = iy + global::c.ng("", 61442) + it;
            iy = iy + global::c.ng("", 60491) + hu + global::c.ng("", 63604);
            iy += iu;
            iy = iy + global::c.ng("", 63287) + iv;
            iy = iy + global::c.ng("", 59512) + iw;

            if (ix.Length > 0)
            {
                iy = iy + global::c.ng("", 58799) + ix;
            }
        }

        #endregion Privées

        #region Publiques

        public void ListParam_Fill_Cube(DataSet ds, dsListeConfig.dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete)
        {
            it = "";
            iu = "";
            iv = "";
            iw = "";
            ix = "";

            if (hs.TypeCube != Convert.ToInt16(eTypeCube.Extracteur))
            {
                jn();
            }
            else
            {
                jo();
            }
            jt();

            jp(p_Demande_Requete);
            it = jz(it);
            iu = iz + global::c.ng("", 60233) + jz(iu);
            iv = global::c.ng("", 58657) + _Id_env.ToString();
            iv += ir.Construire_SQL_Where_Axe_Temporel();
            iv += jv(ia);

            if (!string.IsNullOrEmpty(ib.Trim()))
            {
                ib = jw(ib, ir.Criteres.NomChamp_AxeTemporel, hs.Def_Measure_FieldName);
                iv += jv(ib);
            }

            jq(ds, p_Demande_Requete);
        }

        #endregion Publiques

        #endregion Méthodes
    }
}
