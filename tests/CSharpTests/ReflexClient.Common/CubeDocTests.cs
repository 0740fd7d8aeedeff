/*
 * Round-trips cube documents through their XML. A document is filled in, its values are written
 * into XmlManager and serialised to a string, then the string is deserialised into a new document
 * of the same cube type and read back into that document's fields. Both claCubeDoc and
 * claCubeDoc_v4 are covered: axes, table and chart settings, filters, print settings and the open
 * tab. The write call comes before Serialiser and the read call after Deserialiser, because the
 * values only move between the fields and the XML in those calls.
 */
using System;
using System.Collections.Generic;
using ReflexClient.Common;
using Xunit;

namespace ReflexClient.Tests
{
    public class CubeDocTests
    {
        [Fact]
        public void ACubeDocumentWrittenInXmlIsReadBack()
        {
            claCubeDoc l_Doc = new claCubeDoc(eTypeCube.opportunite);
            l_Doc.AxeRow[0].FieldName = "Societe";
            l_Doc.AxeRow[0].chk_Sum = true;
            l_Doc.AxeCol[1].FieldName = "Mois";
            l_Doc.AxeCol[1].Gap = 2;
            l_Doc.Tableau.chk_Opport_Gagne = true;
            l_Doc.Tableau.trk_Opport_Probabilite = 60;
            l_Doc.Tableau.dat_FiltreDateDu = new DateTime(2020, 3, 1);
            l_Doc.ConfigTableau.CellWidth = 120;
            l_Doc.ConfigTableau.LimiterLignes = true;
            // Two lines joined by NewLine, so a line break has to survive the XML.
            l_Doc.ConfigTableau.Filtre_ComplementSQL = "a = 1" + Environment.NewLine + "and b = 2";
            l_Doc.ConfigGraphique.Mesure1 = "CA";
            // Only slot 1 is set, and slot 0 is checked after reading.
            l_Doc.tab_txt_filtre[1] = new KeyValuePair<string, string>("Region", "Nord");
            l_Doc.Tableau_PrintSettings.Landscape = true;
            l_Doc.Onglet_Ouvert = 2;
            l_Doc.Fichier_XML_Sauver();
            string l_Serial = l_Doc.XmlManager.Serialiser();

            claCubeDoc l_Lu = new claCubeDoc(eTypeCube.opportunite);
            l_Lu.XmlManager.Deserialiser(l_Serial);
            // Deserialiser only loads the XML. Fichier_XML_Lire then fills the fields that are
            // checked below.
            l_Lu.Fichier_XML_Lire();

            Assert.Equal("Societe", l_Lu.AxeRow[0].FieldName);
            Assert.True(l_Lu.AxeRow[0].chk_Sum);
            Assert.Equal("Mois", l_Lu.AxeCol[1].FieldName);
            Assert.Equal(2, l_Lu.AxeCol[1].Gap);
            Assert.True(l_Lu.Tableau.chk_Opport_Gagne);
            Assert.Equal(60, l_Lu.Tableau.trk_Opport_Probabilite);
            Assert.Equal(new DateTime(2020, 3, 1), l_Lu.Tableau.dat_FiltreDateDu);
            Assert.Equal(120, l_Lu.ConfigTableau.CellWidth);
            Assert.True(l_Lu.ConfigTableau.LimiterLignes);
            // Compared with the written text, so the expected value holds the same NewLine.
            Assert.Equal(l_Doc.ConfigTableau.Filtre_ComplementSQL, l_Lu.ConfigTableau.Filtre_ComplementSQL);
            Assert.Equal("CA", l_Lu.ConfigGraphique.Mesure1);
            Assert.True(l_Lu.Tableau_PrintSettings.Landscape);
            Assert.Equal(2, l_Lu.Onglet_Ouvert);
            Assert.Equal("Region", l_Lu.tab_txt_filtre[1].Key);
            Assert.Equal("Nord", l_Lu.tab_txt_filtre[1].Value);
            // The selection keys of the opportunity cube share the section with the filters.
            Assert.Null(l_Lu.tab_txt_filtre[0].Key);
        }

        [Fact]
        public void AVersion4CubeDocumentWrittenInXmlIsReadBack()
        {
            claCubeDoc_v4 l_Doc = new claCubeDoc_v4(eTypeCube.commande);
            l_Doc.AxeRow.Cat[0].FieldName = "Client";
            l_Doc.AxeCol.Cat[2].cbo_SortOrder = 1;
            l_Doc.Tableau.chk_Cde_dossier_clos = true;
            l_Doc.ConfigTableau.DefaultMeasure = "Quantite";
            l_Doc.ConfigGraphique.IgnorerAutres = true;
            l_Doc.ConfigGraphique.Axe_Abscisse.Code = "l0D";
            l_Doc.tab_txt_filtre[3] = new KeyValuePair<string, string>("Depot", "D1");
            // Maps a category field name to its label and is written with the rest of the
            // document.
            l_Doc.tab_cat["Client"] = "Clients";
            l_Doc.Graph_PrintSettings.MarginTop = 25;
            l_Doc.Onglet_Ouvert = 1;
            l_Doc.Fichier_XML_Ecrire();
            string l_Serial = l_Doc.XmlManager.Serialiser();

            claCubeDoc_v4 l_Lu = new claCubeDoc_v4(eTypeCube.commande);
            l_Lu.XmlManager.Deserialiser(l_Serial);
            l_Lu.Fichier_XML_Lire();

            Assert.Equal("Client", l_Lu.AxeRow.Cat[0].FieldName);
            // Finds the category by the field name read back into Cat[0].
            Assert.True(l_Lu.AxeRow.Existe_Categorie("Client"));
            Assert.Equal(1, l_Lu.AxeCol.Cat[2].cbo_SortOrder);
            Assert.True(l_Lu.Tableau.chk_Cde_dossier_clos);
            Assert.Equal("Quantite", l_Lu.ConfigTableau.DefaultMeasure);
            Assert.True(l_Lu.ConfigGraphique.IgnorerAutres);
            Assert.Equal("l0D", l_Lu.ConfigGraphique.Axe_Abscisse.Code);
            Assert.Equal("D1", l_Lu.tab_txt_filtre[3].Value);
            Assert.Equal("Clients", l_Lu.tab_cat["Client"]);
            Assert.Equal(25, l_Lu.Graph_PrintSettings.MarginTop);
            Assert.Equal(1, l_Lu.Onglet_Ouvert);
        }
    }
}
