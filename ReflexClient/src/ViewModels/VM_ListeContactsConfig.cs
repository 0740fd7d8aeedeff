/*
 * Adds the relation-type criteria of the contact list's filter panel to a SQL filter string.
 * Construire_SQL_TypeRelation passes each checkbox of the configuration model, with its
 * relation-type code, to SqlTools.addCheckedFilter. Those calls build up two separate strings.
 * Both strings are then appended to the caller's filter with SqlTools.addAnd.
 */
using System;
using ReflexClient.Common;
using ReflexClient.AppLayer;
using ReflexClient.Models;
using System.Windows;
using CalreVo.Kernel;

namespace ReflexClient.ViewModels
{
    /// <summary>
    /// Configuration view model of the contact list; the constructor passes its arguments unchanged
    /// to the base constructor.
    /// </summary>
    public class VM_ListeContactsConfig : VM_ListeDonneesConfigBase
    {
        public VM_ListeContactsConfig(claBag p_oBag, ClaAppLayer p_oBaseCliente, VM_ListeContacts p_VM_Liste) : base(p_oBag, p_oBaseCliente, p_VM_Liste)
        {
            
        }
        
        /// <summary>
        /// Filtre pour les types des relatiosn dans le panneau des filtres
        /// </summary>
        /// <param name="p_filtre"></param>
        public void Construire_SQL_TypeRelation(ref string p_filtre)
        {
            // Gestion du filtre sur le type de relation
            String l_filtre_souple = "";
            String l_filtre = "";
            // The cast needs Model to hold a modelListeContactsConfig; any other type throws
            // InvalidCastException here.
            modelListeContactsConfig l_Model = (modelListeContactsConfig)this.Model;
            // Each call takes one checkbox state and one relation-type code; the two ref strings
            // build up across all seven calls.
            SqlTools.addCheckedFilter(ref l_filtre, ref l_filtre_souple, l_Model.chk_suspects, "", (int)eSchemaTypeRelation.Suspect);                    // 1 suspect
            SqlTools.addCheckedFilter(ref l_filtre, ref l_filtre_souple, l_Model.chk_prospects, "", (int)eSchemaTypeRelation.Prospect);                    // 2 prospects
            SqlTools.addCheckedFilter(ref l_filtre, ref l_filtre_souple, l_Model.chk_clients, "", (int)eSchemaTypeRelation.Client);                    // 3 clients
            SqlTools.addCheckedFilter(ref l_filtre, ref l_filtre_souple, l_Model.chk_fournisseurs, "", (int)eSchemaTypeRelation.Fournisseur);                    // 4 fournisseurs
            SqlTools.addCheckedFilter(ref l_filtre, ref l_filtre_souple, l_Model.chk_partenaires, "", (int)eSchemaTypeRelation.Partenaire);                    // 5 partenaires
            SqlTools.addCheckedFilter(ref l_filtre, ref l_filtre_souple, l_Model.chk_concurrents, "", (int)eSchemaTypeRelation.Concurrent);                    // 6 concurrent
            // The last call uses the literal code 0 rather than an eSchemaTypeRelation member.
            SqlTools.addCheckedFilter(ref l_filtre, ref l_filtre_souple, l_Model.chk_sans_societe, "", 0);         // sans societes 0

            // The two built strings are added to p_filtre one after the other, l_filtre first and
            // l_filtre_souple second.
            SqlTools.addAnd(ref p_filtre, l_filtre);

            SqlTools.addAnd(ref p_filtre, l_filtre_souple);
        }
    }
}
