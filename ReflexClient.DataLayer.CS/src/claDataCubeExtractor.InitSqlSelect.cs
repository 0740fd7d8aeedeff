/*
 * Fills the HS_SQLSelect text of cube field rows in mdsCubeSchema.dtCubeChamp for the fields named
 * in mlstChampsSelect, and builds the mstrSqlDistinct text alongside. Each row is found by field
 * name and silently skipped when absent; its SQL joins fixed string members with whatever the
 * filter fragments mstrSqlCritere1, 2 and 3 hold at call time. Fields are handled in groups:
 * version fields, check and store fields, Season, ZCO_CODTARIF, then one loop over mlstChampsZCO
 * that sets four related rows per entry. mstrSqlDistinct only grows during the method, so its
 * final text follows the order of these groups.
 */
using System;
using ReflexClient.CommonLayer;
using VSData10;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Classe d'accès aux données permettant d'extraire des dictionnaires
    /// </summary>
    public partial class claDataCubeExtractor : claDataAccess4
    {
        /// <summary>
        /// "Defaits" Particularités des sql des champs du cube
        /// </summary>
        private void InitSqlSelect()
        {
			// wrwCubeChamp is reused for every single lookup; the other three row variables are
			// used only in the ZCO loop, where they hold the DW row, the cltNum row and the cltCod
			// row respectively.
			ReflexClient.Common.dsCubeSchema.dtCubeChampRow wrwCubeChamp;
			ReflexClient.Common.dsCubeSchema.dtCubeChampRow wrwCubeChamp_CheckCT;
			ReflexClient.Common.dsCubeSchema.dtCubeChampRow wrwCubeChamp_CheckDepuis;
			ReflexClient.Common.dsCubeSchema.dtCubeChampRow wrwCubeChamp_MagasinDepuis;
			
			string wAliasNumDW;
			string wAliasCodDW;
			
			string wFieldName;
			string wFieldName_CT;
			string wFieldName_Depuis;
			
			string wsCodChamp;
			string wsCodChampDw;
			string wsCodColonneDw;

			InitSqlSelectBase();

			// Cleared after the base setup so each call rebuilds the distinct text instead of
			// appending to text left from an earlier call.
			mstrSqlDistinct = "";

			///////////////////////////////////////////////////////
			// PARTICULARITE DES SQL DES CHAMPS DU CUBE
			///////////////////////////////////////////////////////
			if (mlstChampsSelect.Contains("A"))
            {
                // Only one of the three version branches runs: "A" takes precedence and also sets
                // VersionBud and VersionRea; otherwise VersionBud is handled, and VersionRea only
                // when neither "A" nor VersionBud is selected.
                wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("A");
                if ((wrwCubeChamp!= null))
                {
					wrwCubeChamp.HS_SQLSelect = msvbcstrDistinct + mstrSqlCritere2 + msvbcstrOrderby;
					// Each version branch that finds its row appends column "A" to the distinct
					// text exactly once, so VersionBud or VersionRea alone still adds "A".
					mstrSqlDistinct += msvbcstrDistinctNomCol+ "A";
					if (mlstChampsSelect.Contains("VersionBud"))
                    {
						wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("VersionBud");
                        if ((wrwCubeChamp!= null))
                        {
							wrwCubeChamp.HS_SQLSelect = msvbcstrMono;
                        }
                    }
					if (mlstChampsSelect.Contains("VersionRea"))
                    {
						wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("VersionRea");
                        if ((wrwCubeChamp!= null))
                        {
							wrwCubeChamp.HS_SQLSelect = msvbcstrClassique;
                        }
                    }
                }
            }
			else if (mlstChampsSelect.Contains("VersionBud"))
            {
				wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("VersionBud");
                if ((wrwCubeChamp!= null))
                {
					wrwCubeChamp.HS_SQLSelect = msvbcstrMono;
					mstrSqlDistinct += msvbcstrDistinctNomCol+ "A";
					if (mlstChampsSelect.Contains("VersionRea"))
                    {
						wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("VersionRea");
                        if ((wrwCubeChamp!= null))
                        {
							wrwCubeChamp.HS_SQLSelect = msvbcstrClassique;
                        }
                    }
                }
            }
            else if(mlstChampsSelect.Contains("VersionRea"))
            {
				wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("VersionRea");
                if ((wrwCubeChamp!= null))
                {
					wrwCubeChamp.HS_SQLSelect = msvbcstrClassique;
					mstrSqlDistinct += msvbcstrDistinctNomCol+ "A";
                }
            }

            ///multi champ CheckCT, CheckDepuis ou MagasinCT
			if (mlstChampsSelect.Contains("CheckCT") || mlstChampsSelect.Contains("CheckDepuis") || mlstChampsSelect.Contains("MagasinCT"))
            {
				// MagasinDepuis receives msvbcstrEnumDates here as well, so it gets the same SQL
				// whether it is selected alone or with the check fields.
				if (mlstChampsSelect.Contains("MagasinDepuis"))
                {
					wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("MagasinDepuis");
                    if ((wrwCubeChamp!= null))
                    {
						wrwCubeChamp.HS_SQLSelect = msvbcstrEnumDates;
                    }
                }

				if (mlstChampsSelect.Contains("CheckCT"))
                {
					wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("CheckCT");
                    if ((wrwCubeChamp!= null))
                    {
						// CheckCT and MagasinCT embed mstrSqlCritere1; MagasinCT also embeds
						// mstrSqlCritere3 between its three fixed parts.
						wrwCubeChamp.HS_SQLSelect = msvbcstrCheckBase_1 + mstrSqlCritere1 + msvbcstrCheckBase_4;
                    }
                }

				if (mlstChampsSelect.Contains("CheckDepuis"))
                {
					wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("CheckDepuis");
                    if ((wrwCubeChamp!= null))
                    {
						wrwCubeChamp.HS_SQLSelect = msvbcstrCheckCalculDepuis;
                    }
                }

				if (mlstChampsSelect.Contains("MagasinCT"))
                {
					wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("MagasinCT");
                    if ((wrwCubeChamp!= null))
                    {
						wrwCubeChamp.HS_SQLSelect = msvbcstrMagasinCT_1 + mstrSqlCritere1 + msvbcstrMagasinCT_2 + mstrSqlCritere3 + msvbcstrMagasinCT_3;
                    }
                }

				// Appended once for the whole group and whether or not any of the three rows was
				// found, whereas the MagasinDepuis-only branch below appends only when its row
				// exists.
				mstrSqlDistinct += msvbcstrDistinctChkmag;
            }
            else if (mlstChampsSelect.Contains("MagasinDepuis"))
            {
				wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("MagasinDepuis");
                if ((wrwCubeChamp!= null))
                {
					wrwCubeChamp.HS_SQLSelect = msvbcstrEnumDates;
					mstrSqlDistinct += msvbcstrDistinctChkmag;
                }
            }

			// Season gets its SQL but contributes nothing to the distinct text.
			if (mlstChampsSelect.Contains("Season"))
            {
				wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("Season");
                if ((wrwCubeChamp!= null))
                {
					wrwCubeChamp.HS_SQLSelect = msvbcstrUniteCalend;
                }
            }

			if (mlstChampsSelect.Contains("ZCO_CODTARIF"))
            {
				wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName("ZCO_CODTARIF");
                if ((wrwCubeChamp!= null))
                {
					// Filtered by mstrSqlCritere3, and its own column name is added to the
					// distinct text.
					wrwCubeChamp.HS_SQLSelect = msvbcstrZCO_CODTARIF_1 + mstrSqlCritere3 + msvbcstrZCO_CODTARIF_2;
					mstrSqlDistinct += msvbcstrDistinctNomCol+ "ZCO_CODTARIF";
                }
            }
			
			// Each entry drives four related rows: the ZCO name itself, its DW form, and two "clt"
			// aliases built from them.
			foreach (string wFieldName2 in mlstChampsZCO)
			{
				//remplace l'abbréviation ZCO par DW
				wFieldName = wFieldName2.Replace("ZCO", "DW");
				wFieldName_CT = wFieldName2.Replace("ZCO_", "DWCT_");
				// Substring(4) drops the first four characters, e.g. "ZCO_ENSEIGNE" gives
				// "cltENSEIGNE"; it throws ArgumentOutOfRangeException for a name shorter than
				// four characters.
				wAliasNumDW = "clt" + wFieldName2.Substring(4);
				// Taken from the DW form, which is one character shorter than the ZCO form, so
				// "DW_ENSEIGNE" gives "cltNSEIGNE"; a ZCO name shorter than five characters makes
				// this Substring throw.
				wAliasCodDW = "clt" + wFieldName.Substring(4);
				// The entry is processed when any one of the four names is selected.
				if ((mlstChampsSelect.Contains(wFieldName2) ||
						mlstChampsSelect.Contains(wAliasNumDW) ||
						mlstChampsSelect.Contains(wFieldName) ||
						mlstChampsSelect.Contains(wAliasCodDW)))
                {
					// All four rows must exist in the schema; if any lookup returns null, the
					// entry sets no SQL and adds nothing to the distinct text.
					wrwCubeChamp = mdsCubeSchema.dtCubeChamp.FindByFieldName(wFieldName2);
                    if ((wrwCubeChamp!= null))
                    {
						wrwCubeChamp_CheckCT = mdsCubeSchema.dtCubeChamp.FindByFieldName(wFieldName);
                        if ((wrwCubeChamp_CheckCT!= null))
                        {
							wrwCubeChamp_CheckDepuis = mdsCubeSchema.dtCubeChamp.FindByFieldName(wAliasNumDW);
                            if ((wrwCubeChamp_CheckDepuis!= null))
                            {
								wrwCubeChamp_MagasinDepuis = mdsCubeSchema.dtCubeChamp.FindByFieldName(wAliasCodDW);
                                if ((wrwCubeChamp_MagasinDepuis!= null))
                                {
									
									//la reference au code cube et au libelle cube
									wsCodChamp = wrwCubeChamp.DisplayAlias;
									// The DW row's DisplayAlias appears in every expression below,
									// while the ZCO row's alias is used only for the cltNum row
									// and the longer distinct form.
									wsCodChampDw = wrwCubeChamp_CheckCT.DisplayAlias;
									// Quoted as an SQL string literal, e.g. 'DWCT_ENSEIGNE';
									// wsCodColonneDw gets only a leading quote, and the constant
									// that follows it in the concatenation comes directly after
									// it.
									wFieldName_Depuis = "'" + wFieldName_CT + "'";
									wsCodColonneDw = "'" + wrwCubeChamp_CheckCT.CodColumn;

									
									// Each row is given SQL only when that row itself is selected,
									// even though all four had to be found.
									if (mlstChampsSelect.Contains(wFieldName2))
                                    {
										wrwCubeChamp.HS_SQLSelect = msvbcstrMagasinDepuis_1 + wsCodChampDw + msvbcstrMagasinDepuis_2 + wFieldName2 + msvbcstrMagasinDepuis_4;
                                    }

									if (mlstChampsSelect.Contains(wAliasNumDW))
                                    {
										// Both clt rows embed mstrSqlCritere2 through
										// msvbcstrMagasinDepuis_8, unlike the ZCO and DW rows.
										wrwCubeChamp_CheckDepuis.HS_SQLSelect = msvbcstrMagasinDepuis_1 + wsCodChamp + msvbcstrMagasinDepuis_3 + mstrSqlCritere2 + msvbcstrMagasinDepuis_8 + wAliasNumDW + msvbcstrMagasinDepuis_4;
                                    }

									if (mlstChampsSelect.Contains(wFieldName))
                                    {
										wrwCubeChamp_CheckCT.HS_SQLSelect = msvbcstrMagasinDepuis_1 + wsCodChampDw + msvbcstrMagasinDepuis_5 + wFieldName + msvbcstrMagasinDepuis_4;
                                    }

									if (mlstChampsSelect.Contains(wAliasCodDW))
                                    {
										wrwCubeChamp_MagasinDepuis.HS_SQLSelect = msvbcstrMagasinDepuis_1 + wsCodChampDw + msvbcstrMagasinDepuis_6 + mstrSqlCritere2 + msvbcstrMagasinDepuis_8 + wAliasCodDW + msvbcstrMagasinDepuis_4;
                                    }

									// The long form, chosen when the ZCO name or cltNum is
									// selected, adds clauses that reference the ZCO alias;
									// otherwise the text stops after the DW clauses with
									// msvbcstrMagasinDepuis_18.
									if (mlstChampsSelect.Contains(wFieldName2) || mlstChampsSelect.Contains(wAliasNumDW))
                                    {
										mstrSqlDistinct = mstrSqlDistinct + msvbcstrMagasinDepuis_9 + wsCodChampDw + msvbcstrMagasinDepuis_10 + wFieldName_Depuis + wsCodColonneDw + msvbcstrMagasinDepuis_11 + wsCodChampDw + msvbcstrMagasinDepuis_12 + wsCodColonneDw + 
											msvbcstrMagasinDepuis_14 + wsCodChampDw + msvbcstrMagasinDepuis_15 + wsCodChamp + msvbcstrMagasinDepuis_10 + wsCodChampDw + msvbcstrMagasinDepuis_16 + wsCodChamp + msvbcstrMagasinDepuis_17;
                                    }
                                    else
                                    {
										mstrSqlDistinct = mstrSqlDistinct + msvbcstrMagasinDepuis_9 + wsCodChampDw + msvbcstrMagasinDepuis_10 + wFieldName_Depuis + wsCodColonneDw + msvbcstrMagasinDepuis_11 + wsCodChampDw + msvbcstrMagasinDepuis_12 + wsCodColonneDw + 
											msvbcstrMagasinDepuis_14 + wsCodChampDw + msvbcstrMagasinDepuis_18;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
    }
}
