using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using ReflexClient.Common;
using ReflexClient.Models;
using System.IO;
using System.Linq;
using CalreVo.Kernel;
using ReflexClient.AppLayer;
using CalreVo.Wpf;

namespace ReflexClient.ViewModels
{
    public class claRfxPJ
    {

        #region class properties
        private claBag _oBag { set;get; }
        private ClaLocalisation _oLoc { set; get; }
        private ClaAppLayer _oBaseManager { set; get; }
        private claAppSynchroCRM _AppSynchronisation { set; get; }
        private claAppPJ _AppPJ { set; get; }
        protected ViewModelBase _VM_Parent;

        #endregion class properties

        #region Variables propriétés

        private dsDocHeader1 _MyDataSet;
        private ObservableCollection<modelPJ> _List_PJ;
        private int _id_cle_table = -1;
        private int _id_memo = -1;
        private int _Nb_Colonnes = 1;

        private ObservableCollection<modelPJ> List_PJ
        {
            get
            {
                return _List_PJ;
            }
            set
            {
                _List_PJ = value;
            }
        }
               

        public int Nb_Colonnes
        {
            get { return _Nb_Colonnes; }
            set { _Nb_Colonnes = value; }
        }
               
        private bool _HasChanges = false;
        public bool HasChanges
        {
            get
            {
                return _HasChanges;
            }
        }

        private eSchemaTable _Id_Table;

        #endregion Variables propriétés

        #region initialisation de l'objet 

        public claRfxPJ(claBag p_oBag, ClaAppLayer p_oBaseCliente, ViewModelBase p_VM_Parent,
                        eSchemaTable p_Id_Table)
        {
            _oBag = p_oBag;
            _oLoc = _oBag.Local;
            _oBaseManager = p_oBaseCliente;
            _AppSynchronisation = new claAppSynchroCRM(_oBag, true);
            _Id_Table = p_Id_Table;
            _AppPJ = new claAppPJ(_oBag, p_Id_Table);
            _VM_Parent = p_VM_Parent;
        }

        /// <summary>
        /// initialise le jeu de données
        /// </summary>
        public void Initialiser()
        {
            _MyDataSet = new dsDocHeader1();
        }

        #endregion initialisation de l'objet 


        #region Méthodes de gestion de la liste des PJ

        /// <summary>
        /// Efface le contenu de le "ObservableCollection", ainsi que de la table du jeu de données "CRM_Doc_header"
        /// </summary>
        public void Initialiser_Liste_PJ(ObservableCollection<modelPJ> p_List_PJ)
        {
            _List_PJ = p_List_PJ;
            _id_cle_table = -1;
            _id_memo = -1;
            _List_PJ.Clear();
            _HasChanges = false;          
            _MyDataSet.Clear();
        }

        /// <summary>
        /// Alimente le "ObservableCollection"  partir du jeu de données "CRM_Doc_header", filtré par "id_cle_table"
        /// </summary>
        /// <param name="p_id_cle_table">Identifiant du composant en cours sur le tableau de bord (qui sert à liaison avec "crmd_doc_header" dans la base locale</param>
        /// <param name="p_List_PJ">Objet sur lequel par lequel on communique entre le "View" et le "Model"</param>
        public void Charger_Liste_PJ_By_Id_Entite(int p_id_cle_table, ObservableCollection<modelPJ> p_List_PJ)

        {
            _List_PJ = p_List_PJ;
            _id_cle_table = p_id_cle_table;
            _id_memo = 0;
            dsDocHeader1.crmd_doc_headerRow LocalRow;
            DataRow[] LocalrowDataTable;
            _AppPJ.Fill_Liste_PJ_1_Entite(_MyDataSet, p_id_cle_table);
            _List_PJ.Clear();
            _HasChanges = false;

            LocalrowDataTable = _MyDataSet.crmd_doc_header.Select("", "id_doc DESC");

            for (int i = 0; i < LocalrowDataTable.Length; i++)
            {
                LocalRow = (dsDocHeader1.crmd_doc_headerRow)LocalrowDataTable[i];
                AddDocument_To_Collection(LocalRow);
            }
        }

        /// <summary>
        /// Alimente le "ObservableCollection"  partir du jeu de données "CRM_Doc_header", filtré par "id_cle_table" et "id_doc"
        /// </summary>
        /// <param name="p_id_cle_table">Identifiant du composant en cours sur le tableau de bord (qui sert à liaison avec "crmd_doc_header" dans la base locale</param>
        /// <param name="p_List_PJ">Objet sur lequel par lequel on communique entre le "View" et le "Model"</param>
        public void Charger_Liste_PJ_By_Id_Memo(int p_id_cle_table, int p_id_memo, ObservableCollection<modelPJ> p_List_PJ)
        {
            _List_PJ = p_List_PJ;
            _id_cle_table = p_id_cle_table;
            _id_memo = p_id_memo;
            dsDocHeader1.crmd_doc_headerRow LocalRow;
            DataRow[] LocalrowDataTable;
            _AppPJ.Fill_Liste_PJ_1_Memo(_MyDataSet, p_id_memo);
            _List_PJ.Clear();
            _HasChanges = false;

            LocalrowDataTable = _MyDataSet.crmd_doc_header.Select("", "id_doc DESC");

            for (int i = 0; i < LocalrowDataTable.Length; i++)
            {
                LocalRow = (dsDocHeader1.crmd_doc_headerRow)LocalrowDataTable[i];
                AddDocument_To_Collection(LocalRow);
            }
        }
               
        /// <summary>
        /// Ajoute les enregistrements sélectionnés dans la "ObservableCollection"
        /// </summary>
        /// <param name="p_id_cle_table"></param>
        /// <param name="p_id_memo"></param>
        public void Add_Liste_PJ(int p_id_cle_table, int p_id_memo = 0)
        {
            //  1/ la liste ne doit pas encore être liée à un objet
            if (_id_cle_table != -1)
            {
                _VM_Parent.MessageBox_Show_Error("Erreur, il faut d'abord lier les PJ à un objet", "");
                return;
            }

            if (p_id_cle_table <= 0)
            {
                _VM_Parent.MessageBox_Show_Error("Erreur, l'identifiant de l'objet est invalide", "");
                return;
            }

            if (p_id_memo < 0)
            {
                _VM_Parent.MessageBox_Show_Error("Erreur, l'identifiant du mémo est invalide", "");
                return;
            }

            _id_cle_table = p_id_cle_table;
            _id_memo = p_id_memo;

            foreach (modelPJ iRow in _List_PJ.Where(x => x.Id_doc <= 0))
            {
                if (!_AppPJ.Add_PJ_Fichier((byte)_Id_Table, _id_cle_table, p_id_memo, iRow.Chemin_Nouveau_fichier) == true)
                {
                    string tCaption = _oLoc.GetText(Asy.IdRes, "1132", "Erreur");
                    _VM_Parent.MessageBox_Show_Error(iRow.Chemin_Nouveau_fichier + System.Environment.NewLine + _AppPJ.ErrorMsg, tCaption);
                }
            }
        }

        /// <summary>
        /// Met à jour en local les serveur, les enregistrements ajoutés et retirés depuis le dernier refresh
        /// </summary>
        public void Update_Liste_PJ()
        {
            //  1/ l'objet dans lequel on ajoute la liste, doit avoir été donné au préalable
            if (_id_cle_table == -1)
            {
                _VM_Parent.MessageBox_Show_Error("Erreur, il faut d'abord lier les PJ à un objet", "");
                return;
            }

            //  1/On commence par DELETE les enregistrements qui ont été désélectionnés .
            foreach (dsDocHeader1.crmd_doc_headerRow tRow in _MyDataSet.crmd_doc_header.Rows)
            {
                if (Find_Document_In_Collection(tRow.id_doc) == null)
                {
                    if (_AppPJ.Remove_PJ(tRow.id_doc) == false)
                    {
                        string tCaption = _oLoc.GetText(Asy.IdRes, "623", "Erreur");
                        _VM_Parent.MessageBox_Show_Error(tRow.nom_fichier + System.Environment.NewLine + _AppPJ.ErrorMsg, tCaption);
                    }
                }
            }
                       
            //  1/On termine par ajouter les enregistrements sélectionnés.
            foreach (modelPJ tRow in _List_PJ.Where(x => x.Id_doc <= 0))
            {
                if (_AppPJ.Add_PJ_Fichier((byte)_Id_Table, _id_cle_table, _id_memo, tRow.Chemin_Nouveau_fichier) == false)
                {
                    string tCaption = _oLoc.GetText(Asy.IdRes, "1243", "Attention");
                    _VM_Parent.MessageBox_Show_Error(tRow.Chemin_Nouveau_fichier + System.Environment.NewLine + _AppPJ.ErrorMsg, tCaption);
                }
            }
        }

        /// <summary>
        /// suite a l'ajout d'un nouveau fichier rajoute le fichier pour la synchro
        /// </summary>
        /// <param name="p_chemin_fichier"></param>
        public void Action_Ajouter_Nouveau_Fichier(string p_chemin_fichier)
        {
            AddFile_To_Collection(p_chemin_fichier);
        }
        
        /// <summary>
        /// ajoute le mail outlook lors d'un drag and drop
        /// </summary>
        /// <param name="p_data"></param>
        public void Action_Ajouter_Nouveau_Mail_Outlook(System.Windows.IDataObject p_data)
        {
            if (!p_data.GetDataPresent("DragImageBits")) return;
                      
            try
            {
                Microsoft.Office.Interop.Outlook.Application appOutlook =(Microsoft.Office.Interop.Outlook.Application)System.Activator.CreateInstance(System.Runtime.InteropServices.Marshal.GetTypeFromCLSID(new Guid("0006F03A-0000-0000-C000-000000000046")));
                if (appOutlook.ActiveExplorer().Selection.Count == 0) return;// Si aucun objet n'est séléctionné on ne fait rien

                // On converti le "Stream" (récupéré) en fichier
                System.IO.Stream streamText = (System.IO.Stream)p_data.GetData("DragImageBits");
                byte[] bytes = new byte[512];
                streamText.Read(bytes, 0, 512);
                int i = 76;
                System.Text.StringBuilder tSubjectMail = new System.Text.StringBuilder("");
                while ((bytes[i] != (byte)0))
                {
                    tSubjectMail.Append(Convert.ToChar(Convert.ToUInt32(bytes[i])));
                    i += 1;
                }
                streamText.Close();


                // On saissit le sujet du mail, pour le mettre en non de fichier provisiore (on met le sujet en minuscules, comme le fichier réel "Outlook..")
                string tFileName = tSubjectMail.ToString().Trim().ToLower();

                // On ajouter le fichier ou à ses allaçhements
                if (tFileName.ToString().EndsWith(".msg"))
                {
                    //****Si pas d'attachement sauvegarde du mail en fichier
                    for (int j = 1; j <= appOutlook.ActiveExplorer().Selection.Count; j++)
                    {
                        object tSelection = appOutlook.ActiveExplorer().Selection[j];
                        if (tSelection is Microsoft.Office.Interop.Outlook.MailItem)
                        {
                            Microsoft.Office.Interop.Outlook.MailItem tMail = tSelection as Microsoft.Office.Interop.Outlook.MailItem;

                            string tTempFileName;
                            tTempFileName = _AppPJ.Get_TempFile_Name(tMail.Subject, ".msg");
                            tMail.SaveAs(tTempFileName, Type.Missing);
                            AddFile_To_Collection(tTempFileName);
                        }
                    }

                    return;
                }

                //**********Esaye de trouver le bon attachement du mail****
                // Trouver l'attachement à partir du tempfile (nom d'attachement)

                object xSelection = appOutlook.ActiveExplorer().Selection[1];
                if (xSelection is Microsoft.Office.Interop.Outlook.MailItem)
                {
                    Microsoft.Office.Interop.Outlook.MailItem tMail = xSelection as Microsoft.Office.Interop.Outlook.MailItem;

                    if (tMail.Attachments.Count > 0)
                    {
                        foreach (Microsoft.Office.Interop.Outlook.Attachment attachment in tMail.Attachments)
                        {
                            if (attachment.FileName.ToLower() == tFileName)
                            {
                                // Copier le fichier de l'attachement à coté du mail. (Confusion sinon puisqu'on perd le lien au mail, on n'est obligé de lier le mail avec ses attachments
                                string tFichierTemp;
                                tFichierTemp = _AppPJ.Get_TempFile_Name(tFileName, "");
                                attachment.SaveAsFile(tFichierTemp);

                                //On ajoute le fichier
                                AddFile_To_Collection(tFichierTemp);
                                break;
                            }
                        }  // foreach
                    } // if count
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Visualiser en localement la pièce jointe sélectionnée
        /// </summary>
        /// <param name="p_id_doc"></param>
        public void Action_Visualiser_PJ(int p_id_doc)
        {
            
            modelPJ tRowFichier = Find_Document_In_Collection(p_id_doc);

            if (tRowFichier == null)
            {
                return;
            }

            if (tRowFichier.Id_doc > 0)
            {
                IsRowCurrentDocument_Open(tRowFichier);
            }
            else
            {
                f_Visualiser_Fichier(tRowFichier.Chemin_Nouveau_fichier);
            }

            return;
        }

        /// <summary>
        /// Synchronise une seule pièce jointe
        /// </summary>
        /// <param name="p_id_doc"></param>
        public bool Action_Synchro_Ponctuelle_PJ(int p_id_doc)
        {
            string tCompteRendu = "";

            WpfHelper.Afficher_Curseur_Attente();          
            bool tOption = Synchroniser_PJ(p_id_doc, out tCompteRendu);
            WpfHelper.Afficher_Curseur_Normal();

            if (tOption == true)
            {
                _VM_Parent.Toaster_Send_Success(_oLoc.GetText(Asy.IdRes, "185", "Synchronisation terminée"), "");
                modelPJ tRowFichier = Find_Document_In_Collection(p_id_doc);
                if (tRowFichier != null)
                {
                    tRowFichier.Existe_dans_base_locale = true;
                    return tOption;
                }
            }
            else
            {
                string tCaption = _oLoc.GetText(Asy.IdRes, "233", "synchronisation de la PJ");
                _VM_Parent.MessageBox_Show_Error(tCompteRendu, tCaption);
            }

            return tOption;
            
        }

        /// <summary>
        /// Synchronisation de un ou plusieurs pièces jointes
        /// </summary>
        /// <param name="p_id_doc"></param>
        /// <param name="p_CompteRendu"></param>
        /// <returns></returns>
        public bool Synchroniser_PJ(int p_id_doc, out string p_CompteRendu)
        {
            p_CompteRendu = "";
            bool tOption = _AppSynchronisation.Debute_Synchro_Documents_Ponctuelle();
            if (tOption == false)
            {
                p_CompteRendu = _AppSynchronisation.CompteRendu_Session;
                return false;
            }
            
            List<int> t_id_doc = new List<int>();
            t_id_doc.Add(p_id_doc);
            
            tOption = _AppSynchronisation.Effectue_Session_Synchro_Documents_Ponctuelle(t_id_doc);

            if (tOption == false)
            {
                _AppSynchronisation.Termine_Synchro_Documents_Ponctuelle();
                p_CompteRendu = _AppSynchronisation.CompteRendu_Session;
                return false;
            }
            
            _AppSynchronisation.Termine_Synchro_Documents_Ponctuelle();
            
            return true;
        }

        /// <summary>
        /// Supprimer de la liste et on met à jour la propriété 
        /// Cette suppression n'est pas effective tant qu'on a pas update
        /// </summary>
        /// <param name="p_id_doc"></param>
        public void Action_Supprimer_PJ(int p_id_doc)
        {
            modelPJ tRowFichier = Find_Document_In_Collection(p_id_doc);

            if (tRowFichier == null)
            {
                return;
            }

            string tCaptionConfirme = _oLoc.GetText(Asy.IdRes, "361", "Confirmation de la suppression");
            string tMemo = _oLoc.GetText(Asy.IdRes, "362", "Le document '{0}'", new string[] { tRowFichier.Nom_fichier });
            StringTools.ConcatNewLine(ref tMemo, _oLoc.GetText(Asy.IdRes, "363", "Vouslez-vous supprimer ce document ?"));
            
            if (_VM_Parent.MessageBox_Show(tMemo, tCaptionConfirme, System.Windows.MessageBoxImage.Warning, System.Windows.MessageBoxButton.YesNo) ==
                System.Windows.MessageBoxResult.No)
            {
                return;
            }

            _List_PJ.Remove(tRowFichier);

            for (int i = 1; i <= _Nb_Colonnes; i++)
            {
                if (_List_PJ.Count >= i)
                {
                    _List_PJ[i - 1].IsFirstItem = true;
                }
            }

            _HasChanges = true;
        }

        /// <summary>
        /// Recherche dans la collection un fichier à partir de son id_doc
        /// </summary>
        /// <param name="p_id_doc"></param>
        /// <returns></returns>
        private modelPJ Find_Document_In_Collection(int p_id_doc)
        {
            return _List_PJ.FirstOrDefault(x => x.Id_doc == p_id_doc);
        }

        /// <summary>
        /// Ajoute un document à la liste à partir du jeu de données
        /// </summary>
        /// <param name="p_row"></param>
        private void AddDocument_To_Collection(dsDocHeader1.crmd_doc_headerRow p_row)
        {
            modelPJ tRowFichier = new modelPJ();
            tRowFichier.Id_doc = p_row.id_doc;
            tRowFichier.Id_memo = p_row.id_memo;
            tRowFichier.Nom_fichier = p_row.nom_fichier;
            tRowFichier.Chemin_Nouveau_fichier = "";  
            tRowFichier.Extension_doc = p_row.extension_doc;
            if (string.IsNullOrEmpty(p_row.extension_doc) == true)
            {
                tRowFichier.Nom_fichier_avec_extension = p_row.nom_fichier;
            }
            else
            {
                tRowFichier.Nom_fichier_avec_extension = p_row.nom_fichier + "." + p_row.extension_doc;
            }
            tRowFichier.Taille_ori_ko = p_row.taille_ori_ko;
            tRowFichier.Libelle_complement = Get_Libelle_Complement(p_row.lib_user_creation, p_row.date_creation, p_row.taille_ori_ko);
            tRowFichier.Id_user_creation = p_row.id_user_creation;
            Génére_Image_par_defaut(tRowFichier);
            tRowFichier.Existe_dans_base_locale = (p_row.taille_zip_body > 0);
            tRowFichier.IsFirstItem = (_List_PJ.Count < _Nb_Colonnes);
            _List_PJ.Add(tRowFichier);
            
        }

        /// <summary>
        /// ajoute un document à la liste
        /// </summary>
        /// <param name="p_chemin_fichier"></param>
        private void AddFile_To_Collection(string p_chemin_fichier)
        {
            long tTaille_Octets = 0;
            bool tOption = _AppPJ.Valider_PJ_Fichier(p_chemin_fichier, ref tTaille_Octets);

            if (tOption == false)
            {
                string tCaption = _oLoc.GetText(Asy.IdRes, "983", "Enregistrement d'une PJ");
                _VM_Parent.MessageBox_Show_Error(_AppPJ.ErrorMsg, tCaption);
                return;
            }

            // ajoute le document
            modelPJ tRowFichier = new modelPJ();

            int it_id_doc = -1;
            while (Find_Document_In_Collection(it_id_doc) != null)
            {
                // Donner un identifiant provisoire (pour gérer la collection et pas se retrouver avec des doublons, id_doc doit < 0
                it_id_doc--;
            }

            tRowFichier.Id_doc = it_id_doc;
            
            tRowFichier.Id_memo = 0;
            tRowFichier.Extension_doc = Path.GetExtension(p_chemin_fichier);
            tRowFichier.Existe_dans_base_locale = true;
            if (tRowFichier.Extension_doc.StartsWith("."))
            {
                tRowFichier.Extension_doc = tRowFichier.Extension_doc.Substring(1);
            }
            tRowFichier.Est_Supprimable = true;
            tRowFichier.Bouton_Menu_est_visible = true;
            tRowFichier.Chemin_Nouveau_fichier = p_chemin_fichier;
            tRowFichier.Nom_fichier_avec_extension = Path.GetFileName(p_chemin_fichier);
            tRowFichier.Taille_ori_ko = (int)tTaille_Octets;
            tRowFichier.Nom_fichier = Path.GetFileNameWithoutExtension(p_chemin_fichier);
            tRowFichier.Est_Consultable = true;
            tRowFichier.Libelle_complement = Get_Libelle_Complement(_oBag.UserInfo.Nom_Prenom, DateTime.Today, (int)tTaille_Octets);
            Génére_Image_par_defaut(tRowFichier);
            tRowFichier.IsFirstItem = (_List_PJ.Count < _Nb_Colonnes);
            _List_PJ.Add(tRowFichier);
            _HasChanges = true;
        }

        /// <summary>
        /// ouvre ou remplace la nouvelle pièce jointe
        /// </summary>
        /// <param name="p_RowFichier"></param>
        private void IsRowCurrentDocument_Open(modelPJ p_RowFichier)
        {
            string tTempFile = "";
            bool tOption;
            dsDocHeader1.crmd_doc_headerRow tRowSource = _MyDataSet.crmd_doc_header.FindByid_doc(p_RowFichier.Id_doc);
            if (tRowSource == null)
            {
                return;
            }

            CalreVo.Wpf.WpfHelper.Afficher_Curseur_Attente();

            // Si on n'a pas les datas en locale, on rapatrie depuis le serveur
            if (tRowSource.taille_zip_body == 0)
            {
                tOption = Synchroniser_PJ(tRowSource.id_doc, out tTempFile);
                if (tOption == false)
                {
                    CalreVo.Wpf.WpfHelper.Afficher_Curseur_Normal();
                    string tCaption = _oLoc.GetText(Asy.IdRes, "298", "Synchronisation de la pièce joitnte");
                    _VM_Parent.MessageBox_Show_Error(tTempFile, tCaption);
                    return;
                }

                p_RowFichier.Existe_dans_base_locale = true;
            }

            // On extrait le document dans un fichier provisoire dans le répertoire temp de l'utilisateur
            string tFichier = "";
            tOption = _AppPJ.Extract_PJ_To_TempFile(tRowSource.id_doc,tRowSource.nom_fichier, tRowSource.extension_doc, ref tFichier);

            // Si on trouve pas le fichier tout craché depuis la base locale, on demande de synchroniser avec le serveur
            if (false == tOption)
            {
                CalreVo.Wpf.WpfHelper.Afficher_Curseur_Normal();
                string tCaption = _oLoc.GetText(Asy.IdRes, "298", "Synchronisation de la pièce joitnte");
                _VM_Parent.MessageBox_Show_Error(_AppPJ.ErrorMsg, tCaption);
                return;
            }

            // On enlève la merde de sablier
            CalreVo.Wpf.WpfHelper.Afficher_Curseur_Normal();

            // On ouvre le document
            f_Visualiser_Fichier(tFichier);           
        }

        /// <summary>
        /// Visualiser un fichier avec l'application par défaut
        /// </summary>
        /// <param name="p_Chemin"></param>
        public void f_Visualiser_Fichier(string p_Chemin)
        {
            System.Diagnostics.Process tProcess;

            tProcess = new System.Diagnostics.Process();
            tProcess.StartInfo.FileName = p_Chemin;
           
			try
            {
                tProcess.Start();
            }
            catch
            { 
                string tCaption = _oLoc.GetText(Asy.IdRes, "330", "Message d'erreur");
                string tMemoFinal = _oLoc.GetText(Asy.IdRes, "351", "la display application a généré l'erreur suivante");
                tMemoFinal = tMemoFinal + System.Environment.NewLine + _oLoc.GetText(Asy.IdRes, "352", "Aucune application n'a pu ouvrir les fichiers '{0}'", new string[] { Path.GetExtension(p_Chemin) });
                _VM_Parent.MessageBox_Show_Error(tMemoFinal, tCaption);
            }//catch
            finally
            {
                tProcess.Close();
            }//finally
                       
        }

        private string Get_Libelle_Complement(string p_lib_user_creation, DateTime p_date_Creation, int p_taille_ori_ko)
        {
            return p_lib_user_creation + " " + _oLoc.GetText(Asy.IdRes, "231", "enregistré le") +
                                            " " + DateTimeTools.DateToLocalString(p_date_Creation);
        }

        private void Génére_Image_par_defaut(modelPJ p_modelPJ)
        {
            System.Drawing.Image tImage = vswDocument.GetImage(p_modelPJ.Extension_doc);
            p_modelPJ.Image_fichier = MediaHelper.GetBitmapImageFromImage(tImage);
        }

        #endregion Méthodes de gestion de la liste des PJ
    }
}
