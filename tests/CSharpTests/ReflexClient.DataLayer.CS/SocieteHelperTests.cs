/*
 * Checks how Construire_Requete_Champs_Societe adds company fields to a request. A checked field
 * brings its select column and the join it needs, while an unchecked one adds neither. Champs
 * builds a list of five field names and checks the ones given.
 */
using ReflexClient.Common;
using ReflexClient.DataLayer;
using Xunit;

namespace ReflexClient.Tests.DataLayer
{
    public class SocieteHelperTests
    {
        private static dsListeConfig.dtListeChampDataTable Champs(params string[] p_Coches)
        {
            var dt = new dsListeConfig.dtListeChampDataTable();
            foreach (string nom in new[] { "000_l_champ_0015", "000_l_champ_0016", "cod_secteur_0021", "nom", "ville" })
                dt.AddNewRow(nom);
            foreach (string nom in p_Coches)
                dt.FindByFieldName(nom).Checked = true;
            return dt;
        }

        [Fact]
        public void OnlyTheCheckedFieldsBringTheirColumnsAndJoins()
        {
            var requete = new claRequeteSQL();

            // T4 is the parent alias; the pays join reads crmd_societe_0008 from it.
            claDataSocieteHelper.Construire_Requete_Champs_Societe(Champs("000_l_champ_0015", "cod_secteur_0021"), ref requete, "T4");

            Assert.Contains("T5.libelle AS libelle_pays_siege_social_0015", requete.Select);
            Assert.Contains("LEFT JOIN crmm_pays T5 WITH (NOLOCK) ON (T4.crmd_societe_0008 = T5.crmm_pays_0001)", requete.Join);
            Assert.Contains("cod_secteur_0021", requete.Select);
            Assert.Contains("LEFT JOIN crmm_soussec T21", requete.Join);
            // 000_l_champ_0016 is not checked here, so neither its column nor its naf join
            // appears.
            Assert.DoesNotContain("lib_code_naf_0016", requete.Select);
            Assert.DoesNotContain("crmm_naf", requete.Join);
        }

        [Fact]
        public void ParametrableFieldsOfTheCompanyAreReadFromTheirMetaTable()
        {
            var dt = Champs("000_l_champ_0016");
            var meta = dt.AddNewRow("ca_prevu");
            meta.Checked = true;
            meta.TableAlias = "ms7";
            meta.JoinColumn = "valeur_num";
            // A meta field with a TableAlias and a JoinColumn is selected and grouped as
            // alias.column; the field whose JoinParent is 2 is left out of the company select.
            meta.JoinParent = "1";
            var autre = dt.AddNewRow("humeur_contact");
            autre.Checked = true;
            autre.TableAlias = "mc2";
            autre.JoinColumn = "valeur_txt";
            autre.JoinParent = "2";
            var requete = new claRequeteSQL();

            claDataSocieteHelper.Construire_Requete_Champs_Societe(dt, ref requete, "T4");

            Assert.Contains("T12.lib_code_naf AS lib_code_naf_0016", requete.Select);
            Assert.Contains("ms7.valeur_num AS ca_prevu", requete.Select);
            Assert.Contains("ms7.valeur_num", requete.GroupBy);
            Assert.Contains("ms7", requete.Join);
            Assert.DoesNotContain("humeur_contact", requete.Select);
        }
    }
}
