/*
 * Checks the delete that Colonnes_Sync_Initialiser sends to the ColSync table paired with an
 * agenda table. The key column comes from the schema entry. For AGENDA_MergeClientMod the rows are
 * also limited to COLLEC_r_db2_origine equal to the environment, 3 here. The call throws on the
 * unconnected base, but LastRequest keeps the text.
 */
using System;
using ReflexClient.Common;
using ReflexClient.DataLayer;
using Xunit;

namespace ReflexClient.Tests.DataLayer
{
    [Collection("Base sans serveur")]
    public class AgendaTests
    {
        [Fact]
        public void ResettingTheSyncColumnsDeletesTheRowsOfTheRecord()
        {
            var oBase = CubeExtractorTests.BaseSansServeur();
            // The schema entry gives the table name, to which ColSync is appended, and the key
            // column used in the where clause.
            oBase.Schema.Tables[eSchemaTable.crmd_absence] = new claSchemaTable { Nom_Table = "crmd_absence", Col_Cle = "id_absence" };
            oBase.Schema.Tables[eSchemaTable.AGENDA_MergeClientMod] = new claSchemaTable { Nom_Table = "AGENDA_MergeClientMod", Col_Cle = "id_enreg" };

            var oAgenda = new claDataAgenda(3, new claUserInfo(), oBase, eSchemaTable.crmd_absence);
            Assert.ThrowsAny<Exception>(() => oAgenda.Colonnes_Sync_Initialiser(12));
            Assert.Equal("DELETE FROM crmd_absenceColSync WHERE id_absence=12", oAgenda.LastRequest);

            var oMerge = new claDataAgenda(3, new claUserInfo(), oBase, eSchemaTable.AGENDA_MergeClientMod);
            Assert.ThrowsAny<Exception>(() => oMerge.Colonnes_Sync_Initialiser(12));
            Assert.Equal("DELETE FROM AGENDA_MergeClientModColSync WHERE COLLEC_r_db2_origine=3 AND id_enreg=12", oMerge.LastRequest);
        }
    }
}
