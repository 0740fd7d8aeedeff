using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Ink;
using MahApps.Metro.IconPacks;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.ViewModels;

using IcoPack = MahApps.Metro.IconPacks;

namespace ReflexClient.Controles
{
    public partial class ctlListSlotsUsers : ListBox
    {
        claBag oBag;
        bool Modification_est_autorisee;
        // id user concernée
        short id_user_prop;
		// données enrichies correspondant à la liste des groupes, des utilisateurs dont user et sa participation
		// dans l'appartenance aux groupes
		dsGroupeUser2 ds_ListeGroupeUser;
        Canvas cnv_User, cnv_Groupe;

        /// <summary>
        /// autorise à afficher ou non les users N et R
        /// </summary>
        public bool User_NR_Visible { get { return user_NR_Visible; } set { user_NR_Visible = value; } }
        bool user_NR_Visible = false;



        public ctlListSlotsUsers()
        {
            this.BorderThickness = new Thickness(0);
            Style style = new Style(typeof(ListBoxItem));
            Setter setter = new Setter() { Property = ListBoxItem.FocusableProperty, Value = false };
            style.Setters.Add(setter);
            this.ItemContainerStyle = style;


        }

        /// <summary>
        /// clic sur le slot d'ajout : ouvre le picker à la position du slot
        /// </summary>
        void Slot_Ajout_Click(object sender, RoutedEventArgs e)
        {
            ctlSlotLabel slot = sender as ctlSlotLabel;
            WindowBase fenetre = Window.GetWindow(this) as WindowBase;
            if (fenetre == null)
                return;

            Point position = fenetre.GetLocation(slot);
            Ouvrir_Picker(new Point(position.X, position.Y));
        }

        /// <summary>
        /// clic sur un slot user : supprime le slot
        /// </summary>
        void Slot_Supprimer_Click(object sender, RoutedEventArgs e)
        {
            supprimer_slot((ctlSlotLabel)sender);
        }




        public void Initialiser(claBag p_oBag, bool p_Modification_est_autorisee, dsGroupeUser2 p_ds_ListeGroupeUser)
        {
            oBag = p_oBag;
            Modification_est_autorisee = p_Modification_est_autorisee;
            this.Items.Clear();
            id_user_prop = -1;
            if (Modification_est_autorisee)
            {
                // le dernier slot pour cliquer permet l'ouverture du picker
                var m = new ctlSlotLabel();
                m.IsAddSlot = true;
                m.lbl_name.Text = p_oBag.Local.GetText(Asy.IdRes, "egalsmallcapsG", "Users");
                m.LeftButtonClick += Slot_Ajout_Click;
                this.Items.Add(m);
            }
            else
            {
                cnv_User = new Canvas();
                cnv_Groupe = new Canvas();

                var r = new IcoPack.PackIconMaterial();
                r.Kind = IcoPack.PackIconMaterialKind.Account;
                r.Width = 12;
                r.Height = 12;
                cnv_User.Children.Add(r);
                var s = new IcoPack.PackIconMaterial();
                s.Kind = IcoPack.PackIconMaterialKind.AccountMultiple;
                s.Width = 12;
                s.Height = 12;
                cnv_Groupe.Children.Add(s);
            }



            ds_ListeGroupeUser = p_ds_ListeGroupeUser;
        }


        /// <summary>
        /// hydrate la listbox
        /// </summary>
        /// <param name="p_id_user_prop"></param>
        /// <param name="p_liste_users"></param>
        public void Charger(short p_id_user_prop, List<Tuple<Int16, Int32>> p_liste_users)
        {
            id_user_prop = p_id_user_prop;
            List<Tuple<Int16, Int32, String>> liste_slots = new List<Tuple<short, int, string>>();

            foreach (Tuple<Int16, Int32> id_slot in p_liste_users)
            {
                String u;
                var or = ds_ListeGroupeUser.groupes_et_users.FindByid_enregid_table(id_slot.Item2, id_slot.Item1);
                if (or == null)
                    u = String.Format("Code ({0}) user inconnu", id_slot.Item2);
                else
                {
                    if (or.actif == true)
                        u = or.libelle;
                    else
                        u = or.libelle + " " + oBag.Local.GetText(Asy.IdRes, "egsmallG", "désactivé");
                }

                liste_slots.Add(new Tuple<Int16, Int32, String>(id_slot.Item1, id_slot.Item2, u));
            }
            // mise en ordre alphatique des lettres

            liste_slots.Sort((a, b) => a.Item3.CompareTo(b.Item3));

            foreach (var u in liste_slots)
            {
                Ajouter_Slot(new Tuple<Int16, Int32>(u.Item1, u.Item2), u.Item3);
            }

        }


        /// <summary>
        /// desconstruit l'instance de manière à retourner les slots que l'on avait.
        /// </summary>
        public List<Tuple<Int16, Int32>> Decharger()
        {
            List<Tuple<Int16, Int32>> rt = new List<Tuple<short, int>>();

            foreach (ctlSlotLabel m in this.Items)
            {
                if (m.IsAddSlot == false)
                    rt.Add(m.Id_table_et_enreg);
            }
            return rt;
        }


        /// <summary>
        /// ouvre le picker puis
        /// - incrémente les slots affichés
        /// </summary>
        /// <param name="p_position"></param>
        void Ouvrir_Picker(Point p_position)
        {
            // récupération des slots existants
            List<Tuple<Int16, Int32>> liste_id_users_existants = new List<Tuple<Int16, Int32>>();
            dsGroupeUser2.groupes_et_usersRow v_row_user_prop = null;
            dsGroupeUser2 copie_dsGroupeUser = null;

            copie_dsGroupeUser = (dsGroupeUser2)ds_ListeGroupeUser.Copy();

            // le user concerné ne peut pas être choisi dans le picker
            v_row_user_prop = copie_dsGroupeUser.groupes_et_users.FindByid_enregid_table(id_user_prop, 1);
            if (v_row_user_prop != null)
                copie_dsGroupeUser.groupes_et_users.Removegroupes_et_usersRow(v_row_user_prop);

            // calcul le nombre de slots affichés
            foreach (ctlSlotLabel slot in this.Items)
            {
                // truc lié au positionnement du slot d'ajout de user
                if (slot.IsAddSlot == true)
                    continue;

                // ajout des enregistrements dans la liste de travail
                liste_id_users_existants.Add(slot.Id_table_et_enreg);

                v_row_user_prop = copie_dsGroupeUser.groupes_et_users.FindByid_enregid_table(slot.Id_Enreg, slot.Id_Table);
                if (v_row_user_prop != null)
                {
                    // equivalent du clic en amont sur les slots users
                    v_row_user_prop.selected = true;
                    v_row_user_prop.selected_origin = true;

                    // traitement specifique visuel des users non actif
                    if (v_row_user_prop.actif == false)
                    {
                        v_row_user_prop.libelle = v_row_user_prop.libelle
                                   + " " + oBag.Local.GetText(Asy.IdRes, "egsmallG", "désactivé"); ;
                    }
                }
            }

            // ouverture du picker users et confrontation entre selected de la liste des users
            //avec la liste de travail
            WinPickerUser op = new WinPickerUser(oBag)
            {
                Owner = Window.GetWindow(this),
            };
            op.Positionner(p_position);

            op.ds_ListeGroupeUser = copie_dsGroupeUser;
            op.SelectionMultiplePermise = true;
            op.User_NR_Visible = User_NR_Visible;

            op.Charger();
            var v_DialogResult = op.ShowDialog();


            if (v_DialogResult == true)
            {
                // maintenant opération inverse : on vas enlever les slots users désélectionnés dans le picker
                foreach (var u in liste_id_users_existants)
                {
                    v_row_user_prop = copie_dsGroupeUser.groupes_et_users.FindByid_enregid_table(u.Item2, u.Item1);

                    if ((v_row_user_prop != null) && (v_row_user_prop.selected == true))
                        continue;
                    // test du contenu des slots affichés
                    var t = rechercher_slot(u);
                    if (t != null)
                        supprimer_slot(t);
                }


                // comparaison avec les users sélectionnés dans le picker et les slot affichés
                // dans la listbox
                foreach (var row_user in copie_dsGroupeUser.groupes_et_users.Where(p => p.selected == true))
                {
                    var t = new Tuple<Int16, Int32>((short)row_user.id_table, row_user.id_enreg);

                    // test du contenu des slots affichés
                    var r = rechercher_slot(t);
                    if (r != null)
                        continue;
                    Ajouter_Slot(t, row_user.libelle);
                }

            }
        }

        /// <summary>
        /// ajoute le slot d'un utilisateur (table 1) ou d'un groupe : supprimable par son bouton avant
        /// le slot d'ajout si la modification est autorisée, sinon marqué de l'icône de son type
        /// </summary>
        void Ajouter_Slot(Tuple<Int16, Int32> p_id, string p_libelle)
        {
            var slot = new ctlSlotLabel();
            slot.Id_table_et_enreg = p_id;
            slot.lbl_name.Text = p_libelle;

            if (Modification_est_autorisee)
            {
                slot.btn_gauche.Content = slot.RemoveIcon;
                slot.LeftButtonClick += Slot_Supprimer_Click;
                this.Items.Insert(Math.Max(0, this.Items.Count - 1), slot);
            }
            else
            {
                var icone = new IcoPack.PackIconMaterial { Width = 12, Height = 12 };
                icone.Kind = p_id.Item1 == 1 ? IcoPack.PackIconMaterialKind.Account : IcoPack.PackIconMaterialKind.AccountMultiple;
                slot.btn_gauche.Content = icone;
                this.Items.Add(slot);
            }
        }

        /// <summary>
        /// supprime un slot
        /// </summary>
        void supprimer_slot(ctlSlotLabel p_slot)
        {
            // desactivation des receveurs
            p_slot.LeftButtonClick -= Slot_Supprimer_Click;
            // remove direct sur listbox en modifiant la collection sous jacente
            this.Items.Remove(p_slot);
        }

        /// <summary>
        /// recherche le slot correspondant à l'enreg visé avec les différents id
        /// </summary>
        /// <param name="p_id"></param>
        /// <returns></returns>
        ctlSlotLabel rechercher_slot(Tuple<Int16, int> p_id)
        {
            // test du contenu des slots affichés
            foreach (ctlSlotLabel slot in this.Items)
            {
                if (slot.Id_table_et_enreg.Item1 != p_id.Item1)
                    continue;
                if (slot.Id_table_et_enreg.Item2 != p_id.Item2)
                    continue;

                // trouvé : on retourne le slot
                return slot;
            }
            return null;
        }

    }
}
