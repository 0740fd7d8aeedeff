/*
 * Builds the dimension and report-field scripts for the CUBE_CHAMP table and appends them, in call
 * order, to the list vm shared by the claDataBaseScripts parts. AjouterScriptsDimensions adds six
 * empty scripts through xj, then makes TableCreatePrim calls for indices 5 to 10, then adds five
 * texts assembled from column lists. AjouterScriptsChampsRapport adds four complete INSERT
 * statements for report fields.
 */
namespace ReflexClient.Common
{
    /// <summary>
    /// Générateur de scripts DataBase.
    /// </summary>
    public partial class claDataBaseScripts
    {
        private void AjouterScriptsDimensions()
        {
            // Each xj call appends one entry, so these six calls put six empty strings in vm at
            // this position.
            xj("");
            xj("");
            xj("");
            xj("");
            xj("");
            xj("");

            // Two TableCreatePrim calls per index, 12 in all; for i = 5 the names passed are
            // "Dim5" and "5".
            for (int i = 5; i <= 10; i++)
            {
                string test = "Dim" + i.ToString();
                TableCreatePrim(test, 15);
                TableCreatePrim("" + i.ToString(), 15);
            }

            string clePrefixe = "INSERT INTO CUBE_CHAMP (CCH_GROUPE, CCH_CHAMP, CCH_LIBELLE, CCH_TYPE, CCH_LIAISON, CCH_EDITION, CCH_EXPORT, CCH_SANS_MESURE, CCH_PRIORITE, ";
            for (int dim = 5; dim <= 10; dim++)
            {
                clePrefixe += string.Format("Dim{0},", dim);
            }
            // Remove drops the trailing comma before the list is closed, so this first text ends
            // "CCH_PRIORITE, Dim5,Dim6,Dim7,Dim8,Dim9,Dim10) VALUES (".
            clePrefixe = clePrefixe.Remove(clePrefixe.Length - 1) + ") VALUES (";
            vm.Add(clePrefixe);

            // Restarting from the empty string means this text and the next two hold only
            // "Dim5,Dim6,Dim7,Dim8,Dim9,Dim10) VALUES (", without the INSERT head.
            clePrefixe = "";
            for (int dim = 5; dim <= 10; dim++)
            {
                clePrefixe += string.Format("Dim{0},", dim);
            }
            clePrefixe = clePrefixe.Remove(clePrefixe.Length - 1) + ") VALUES (";
            vm.Add(clePrefixe);

            clePrefixe = "";
            for (int dim = 5; dim <= 10; dim++)
            {
                clePrefixe += string.Format("Dim{0},", dim);
            }
            clePrefixe = clePrefixe.Remove(clePrefixe.Length - 1) + ") VALUES (";
            vm.Add(clePrefixe);

            clePrefixe = "";
            for (int dim = 5; dim <= 10; dim++)
            {
                clePrefixe += string.Format("Dim{0},", dim);
            }
            clePrefixe = clePrefixe.Remove(clePrefixe.Length - 1) + ") VALUES (";
            vm.Add(clePrefixe);

            //--> DIMENSIONS LIBRES
            clePrefixe = "";
            // The free-dimension text lists the bare numbers and then the Dim columns:
            // "5,6,7,8,9,10,Dim5,Dim6,Dim7,Dim8,Dim9,Dim10) VALUES (".
            for (int dimFree = 5; dimFree <= 10; dimFree++)
            {
                clePrefixe += string.Format("{0},", dimFree);
            }
            for (int dimFree = 5; dimFree <= 10; dimFree++)
            {
                clePrefixe += string.Format("Dim{0},", dimFree);
            }
            clePrefixe = clePrefixe.Remove(clePrefixe.Length - 1) + ") VALUES (";
            vm.Add(clePrefixe);
            //<-- DIMENSIONS LIBRES
        }

        /// <summary>
        /// Appends four INSERTs with priorities -4 to -1, Entity first. Only Journal and GroupeAnal
        /// set CCH_SANS_MESURE to 1, and only Entity has a NULL CCH_LIAISON.
        /// </summary>
        private void AjouterScriptsChampsRapport()
        {
            // y compris affaire
            xj("INSERT INTO CUBE_CHAMP (CCH_GROUPE, CCH_CHAMP, CCH_LIBELLE, CCH_TYPE, CCH_LIAISON, CCH_EDITION, CCH_EXPORT, CCH_SANS_MESURE, CCH_PRIORITE, DIM5) VALUES ('', 'Entity', 'Entity', 'Rapport', NULL, 15, 5, 0, -4)");
            string b = "INSERT INTO CUBE_CHAMP (CCH_GROUPE, CCH_CHAMP, CCH_LIBELLE, CCH_TYPE, CCH_LIAISON, CCH_EDITION, CCH_EXPORT, CCH_SANS_MESURE, CCH_PRIORITE, DIM5) VALUES ('', 'Journal', 'Journal', 'Rapport', 'DIM2', 15, 5, 1, -3)";
            vm.Add(b);
            b = "INSERT INTO CUBE_CHAMP (CCH_GROUPE, CCH_CHAMP, CCH_LIBELLE, CCH_TYPE, CCH_LIAISON, CCH_EDITION, CCH_EXPORT, CCH_SANS_MESURE, CCH_PRIORITE, DIM5) VALUES ('', 'GroupeAnal', 'Groupe analytique', 'Rapport', 'ASE_CODE', 15, 5, 1, -2)";
            vm.Add(b);
            b = "INSERT INTO CUBE_CHAMP (CCH_GROUPE, CCH_CHAMP, CCH_LIBELLE, CCH_TYPE, CCH_LIAISON, CCH_EDITION, CCH_EXPORT, CCH_SANS_MESURE, CCH_PRIORITE, DIM5) VALUES ('', 'GroupeAff', 'Affaire', 'Rapport', 'CAF_GRP', 15, 5, 0, -1)";
            vm.Add(b);
        }
    }
}
