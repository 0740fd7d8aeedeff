/*
 * Opens and deletes société and contact records through single Windows Forms detail forms reached
 * via DefInstance. Opening goes through a plug step that creates the form when needed and hands it
 * the shared ds_ListeSociete and ds_ListeContact lists, then fills the form's navigation list with
 * ids and configures it in creation or modification mode before showing it. Deletion unloads the
 * detail form if it shows a record being deleted, sets app-layer fields for the span of the loop,
 * and reloads the matching list afterwards.
 */
using ReflexClient.Classes;
using ReflexClient.WinForm;
using System;
using System.Collections.Generic;
using System.Windows;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient
{
	public partial class MainViewModel : ReflexClient.ViewModels.ViewModelBase
	{
		/// <summary>
		/// Opens the société form either empty for a new record, or positioned on the selected id
		/// within the whole selection.
		/// </summary>
		public void Societe_Ouvrir_Detail(ReflexClient.Common.ActionRequestEventArgs p_Selection)
		{
			if (!Synchronisation_Controler_Verrou_CRM(false))
			{
				return;
			}
			Societe_plug_formulaire_detail();
			if (p_Selection.Action == ReflexClient.Common.eActionRequest.const_Nouveau)
			{
				// A new record gets an empty navigation list; Id_Parent is forced as the group,
				// and a positive Id_Parent sets the third argument of Formulaire_Configurer to
				// true.
				frmDetailSociete.DefInstance._oNavigation.Reset(0);
				frmDetailSociete.DefInstance._Id_Groupe_Force = p_Selection.Id_Parent;
				if (!frmDetailSociete.DefInstance.Formulaire_Configurer(eModeSaisie.const_creation, eSchemaTypeRelation.COL_18, p_Selection.Id_Parent > 0))
				{
					return;
				}
				Societe_show_formulaire_detail();
				return;
			}
			List<ReflexClient.Common.claElement> items = p_Selection.ItemList;
			// Navigation holds every selected id in order, with Index on Id_Selected. Example: ids
			// 5, 9, 12 and Id_Selected 9 give Index 1. If Id_Selected is absent, this code sets no
			// Index; if it appears twice, the last position wins. An empty list makes Id_Selected
			// the lone entry at index 0.
			frmDetailSociete.DefInstance._oNavigation.Reset(items.Count);
			int index = -1;
			if (items.Count <= 0)
			{
				frmDetailSociete.DefInstance._oNavigation.Add(p_Selection.Id_Selected);
				frmDetailSociete.DefInstance._oNavigation.Index = 0;
			}
			else
			{
				foreach (ReflexClient.Common.claElement claElement in items)
				{
					frmDetailSociete.DefInstance._oNavigation.Add(claElement.Id);
					index++;
					if (claElement.Id == p_Selection.Id_Selected)
					{
						frmDetailSociete.DefInstance._oNavigation.Index = index;
					}
				}
			}
			if (!frmDetailSociete.DefInstance.Formulaire_Configurer(eModeSaisie.const_modif, eSchemaTypeRelation.COL_18, false))
			{
				return;
			}
			Societe_show_formulaire_detail();
		}

		/// <summary>
		/// Deletes each selected société in turn, asking about each one separately, then reloads
		/// the société list. The CRM lock is the only check made here.
		/// </summary>
		public void Societe_Supprimer(ReflexClient.Common.ActionRequestEventArgs p_Selection)
		{
			if (!Synchronisation_Controler_Verrou_CRM(false))
			{
				return;
			}
			// The detail form is unloaded first if its current société is among those being
			// deleted.
			if (frmDetailSociete.DefInstance != null && p_Selection.ItemList.Contains(frmDetailSociete.DefInstance.Id_Societe_Courant))
			{
				frmDetailSociete.UnloadDefInstance(true);
			}
			// _appSociete exists only for this loop; Societe_Supprimer_Element dereferences it and
			// must not be called while it is null.
			_appSociete = new ReflexClient.AppLayer.claAppSociete(_oBag);
			using (List<ReflexClient.Common.claElement>.Enumerator enumerator = p_Selection.ItemList.GetEnumerator())
			{
				while (enumerator.MoveNext())
				{
					ReflexClient.Common.claElement element = enumerator.Current;
					// A refused or cancelled element does not stop the loop; the next one is still
					// processed.
					this.Societe_Supprimer_Element(element);
				}
			}
			_appSociete = null;
			Societe_Charger_Liste();
		}

		/// <summary>
		/// Deletes one société: checks the user's profile against the société's relation type, asks
		/// for confirmation, removes it and announces the removal. Returns false on refusal,
		/// cancellation or failure, and true once removed.
		/// </summary>
		private bool Societe_Supprimer_Element(ReflexClient.Common.claElement p_Element)
		{
			string strMessage;
			string caption;
			eSchemaTypeRelation typeRelation = _appSociete.Get_Type_Relation(p_Element.Id);
			// The rights check comes before the question, so a user without the right only ever
			// sees the error.
			if (!WinUser.Profil.TestRegistre_Suppression_Societe(typeRelation))
			{
				caption = _oLocal.GetText(Asy.IdRes, ar.a("", 58469), ar.a("", 61275));
				strMessage = _oLocal.GetText(Asy.IdRes, ar.a("", 57999), ar.a("", 62862), p_Element.Libelle) + ar.a("", 59280);
				StringTools.ConcatNewLine(ref strMessage, _oLocal.GetText(Asy.IdRes, ar.a("", 61419), ar.a("", 58257)));
				MessageBox_Show(strMessage, caption, MessageBoxImage.Hand, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
				return false;
			}
			caption = _oLocal.GetText(Asy.IdRes, ar.a("", 58469), ar.a("", 61275));
			strMessage = _oLocal.GetText(Asy.IdRes, ar.a("", 63404), ar.a("", 62382), p_Element.Libelle);
			StringTools.ConcatNewLine(ref strMessage, _oLocal.GetText(Asy.IdRes, ar.a("", 58934), ar.a("", 61373)));
			if (MessageBox_Show(strMessage, caption, MessageBoxImage.Exclamation, MessageBoxButton.YesNo, MessageBoxResult.None, MessageBoxOptions.None) == MessageBoxResult.No)
			{
				return false;
			}
			// On failure, the app layer's ErrorMsg is appended below the item's message.
			if (!_appSociete.Remove_Societe(p_Element.Id))
			{
				caption = _oLocal.GetText(Asy.IdRes, ar.a("", 58469), ar.a("", 61275));
				strMessage = _oLocal.GetText(Asy.IdRes, ar.a("", 57999), ar.a("", 62862), p_Element.Libelle) + ar.a("", 59280);
				StringTools.ConcatNewLine(ref strMessage, _appSociete.ErrorMsg);
				MessageBox_Show(strMessage, caption, MessageBoxImage.Hand, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
				return false;
			}
			Messenger.Default.Send<ReflexClient.Common.claMessengerSelection>(new ReflexClient.Common.claMessengerSelection(eSchemaTable.COL_1, p_Element.Id), ReflexClient.Common.eMessengerContext.const_Fiche_Societe);
			return true;
		}

		public void Contact_Charger_Liste()
		{
			new ReflexClient.AppLayer.claAppContact(_oBag).Fill_Liste_Contacts(ds_ListeContact);
		}

		public void Contact_plug_formulaire_detail()
		{
			// Created on first use; the following lines rely on DefInstance being set once
			// Formulaire_Initialiser has run.
			if (frmDetailContact.DefInstance == null)
			{
				new frmDetailContact().Formulaire_Initialiser(_oBag, WinUser, _oBaseCliente);
			}
			frmDetailContact.DefInstance.ds_ListeSociete = ds_ListeSociete;
			frmDetailContact.DefInstance.ds_ListeContact = ds_ListeContact;
		}

		/// <summary>
		/// A minimized form is restored instead of shown again; in both cases it is then raised
		/// above other windows.
		/// </summary>
		public void Contact_show_formulaire_detail()
		{
			if (frmDetailContact.DefInstance.WindowState == System.Windows.Forms.FormWindowState.Minimized)
			{
				frmDetailContact.DefInstance.WindowState = System.Windows.Forms.FormWindowState.Normal;
			}
			else
			{
				frmDetailContact.DefInstance.Show();
			}
			frmDetailContact.DefInstance.BringToFront();
		}

		/// <summary>
		/// Same opening flow as Societe_Ouvrir_Detail, except that the parent id is forced as the
		/// contact's société.
		/// </summary>
		public void Contact_Ouvrir_Detail(ReflexClient.Common.ActionRequestEventArgs p_Selection)
		{
			if (!Synchronisation_Controler_Verrou_CRM(false))
			{
				return;
			}
			Contact_plug_formulaire_detail();
			if (p_Selection.Action == ReflexClient.Common.eActionRequest.const_Nouveau)
			{
				ReflexClient.WinForm.frmDetailContact.DefInstance._oNavigation.Reset(0);
				ReflexClient.WinForm.frmDetailContact.DefInstance._Id_Societe_Forcee = p_Selection.Id_Parent;
				if (!ReflexClient.WinForm.frmDetailContact.DefInstance.Formulaire_Configurer(eModeSaisie.const_creation, p_Selection.Id_Parent > 0))
				{
					return;
				}
				// In creation mode, the selection may carry an extra entry under a fixed key; its
				// libellé pre-fills the new contact through Formulaire_Pre_Renseigner_Par_Email.
				if (p_Selection.ItemList.Contains(ar.a("", 58231)))
				{
					string strEmail = string.Empty;
					p_Selection.ItemList.TryGetLibelle(ar.a("", 58231), ref strEmail);
					ReflexClient.WinForm.frmDetailContact.DefInstance.Formulaire_Pre_Renseigner_Par_Email(strEmail);
				}
				Contact_show_formulaire_detail();
				return;
			}
			List<ReflexClient.Common.claElement> items = p_Selection.ItemList;
			// Built like the société navigation: all ids in order with Index on Id_Selected, or
			// the lone Id_Selected at index 0 when the list is empty.
			ReflexClient.WinForm.frmDetailContact.DefInstance._oNavigation.Reset(items.Count);
			int index = -1;
			if (items.Count <= 0)
			{
				ReflexClient.WinForm.frmDetailContact.DefInstance._oNavigation.Add(p_Selection.Id_Selected);
				ReflexClient.WinForm.frmDetailContact.DefInstance._oNavigation.Index = 0;
			}
			else
			{
				foreach (ReflexClient.Common.claElement claElement in items)
				{
					ReflexClient.WinForm.frmDetailContact.DefInstance._oNavigation.Add(claElement.Id);
					index++;
					if (claElement.Id == p_Selection.Id_Selected)
					{
						ReflexClient.WinForm.frmDetailContact.DefInstance._oNavigation.Index = index;
					}
				}
			}
			if (!ReflexClient.WinForm.frmDetailContact.DefInstance.Formulaire_Configurer(eModeSaisie.const_modif, false))
			{
				return;
			}
			Contact_show_formulaire_detail();
		}

		/// <summary>
		/// Deletes the selected contacts while holding the contact operation lock for the whole
		/// loop, and reloads the contact list before releasing it.
		/// </summary>
		public void Contact_Supprimer(ReflexClient.Common.ActionRequestEventArgs p_Selection)
		{
			if (!Synchronisation_Controler_Verrou_CRM(false))
			{
				return;
			}
			if (!Synchronisation_Controler_Verrou_Contact(false))
			{
				return;
			}
			_synchroContact.Verrouiller_Operation_en_cours();
			if (frmDetailContact.DefInstance != null && p_Selection.ItemList.Contains(frmDetailContact.DefInstance.Id_Contact_Courant))
			{
				frmDetailContact.UnloadDefInstance(true);
			}
			// Both app-layer fields are set for the loop and cleared after it; unlike
			// Societe_Supprimer, _appContact is set here as well.
			_appContact = new ReflexClient.AppLayer.claAppContact(_oBag);
			_appSociete = new ReflexClient.AppLayer.claAppSociete(_oBag);
			ReflexClient.Common.claElement element;
			using (List<ReflexClient.Common.claElement>.Enumerator enumerator = p_Selection.ItemList.GetEnumerator())
			{
				while (enumerator.MoveNext())
				{
					element = enumerator.Current;
					this.Supprimer_Contact(element);
				}
			}
			_appContact = null;
			_appSociete = null;
			Contact_Charger_Liste();
			// Released only after the contact list has been reloaded.
			_synchroContact.Deverrouiller_Operation_en_cours();
		}
	}
}
