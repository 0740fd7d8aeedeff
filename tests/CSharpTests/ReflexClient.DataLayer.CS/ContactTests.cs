/*
 * Checks the count query that Fill_Liste_Parametrable_Contacts builds for a user who does not see
 * every company. The contact must not be cancelled, one of the company's three salesperson columns
 * must hold the user's id, and the given contact id is kept. The list filter closes the where
 * clause in parentheses.
 */
using System;
using System.Data;
using ReflexClient.Common;
using ReflexClient.DataLayer;
using Xunit;

namespace ReflexClient.Tests.DataLayer
{
    [Collection("Base sans serveur")]
    public class ContactTests
    {
        [Fact]
        public void ContactSearchKeepsTheUsersCompaniesTheContactAndTheListFilter()
        {
            // A server base whose connection is built from its settings; no server answers on localhost.
            var oBase = new claDataBaseServeur
            {
                Srv_Host = "localhost", Srv_DataBaseName = "ReflexServeur", Srv_Login = "reflex", Srv_Password = "reflex",
                Srv_Connection_TimeOut = 2
            };
            // Initialize fails without a server, yet the schema entry can still be set and the
            // request is still built.
            Assert.False(oBase.Initialize());
            oBase.Schema.Tables[eSchemaTable.crmd_contact] = new claSchemaTable { Nom_Table = "crmd_contact", Alias_Table = "ctc" };
            // With Voir_Toutes_les_Societes false, the test expects id 7 to be tested against each
            // of the three salesperson columns.
            var oUser = new claUserInfo { Id_Commercial = 7, Voir_Toutes_les_Societes = false };
            var oContact = new claDataContact(3, oUser, oBase)
            {
                dt_Champs = new dsListeConfig.dtListeChampDataTable(),
                ListeParam_Id_Contact = 12,
                ListeParam_Filtre = "crmd_contact.nom LIKE 'A%'"
            };

            // CountResult counts the contact key instead of selecting the field list; the
            // execution throws, and LastRequest is read afterwards.
            Assert.ThrowsAny<Exception>(() => oContact.Fill_Liste_Parametrable_Contacts(new DataSet(), eDemandeRequeteSQL.CountResult));

            string sql = oContact.LastRequest;
            Assert.StartsWith("SELECT COUNT(crmd_contact.id_contact) FROM ", sql);
            Assert.Contains("crmd_contact.annule=0", sql);
            Assert.Contains("(Soc.Id_Commercial1 = 7 OR Soc.Id_Commercial2 = 7 OR Soc.Id_Commercial3 = 7)", sql);
            Assert.Contains("crmd_contact.id_contact=12", sql);
            Assert.EndsWith("(crmd_contact.nom LIKE 'A%')", sql);
        }
    }
}
