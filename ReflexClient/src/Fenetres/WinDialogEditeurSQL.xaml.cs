using ICSharpCode.AvalonEdit.Document;
using ICSharpCode.AvalonEdit.Highlighting;
using ICSharpCode.AvalonEdit.Highlighting.Xshd;
using MahApps.Metro.Controls;
using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using System.Xml;
using CalreVo.Wpf;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Logique d'interaction pour WinDialogEditeurSQL.xaml
    /// </summary>
    public partial class WinDialogEditeurSQL : WindowBase
    {
        ObservableCollection<vswTreeviewItem> _vswitems;

        Point _DragStartPoint;

        public WinDialogEditeurSQL(ReflexClient.Common.claBag p_oBag) : base(p_oBag)
        {
            InitializeComponent();

            _vswitems = new ObservableCollection<vswTreeviewItem>();

            _InitSyntaxColoring();
            tvw_base.ItemsSource = _vswitems;

            _SetMyTxts();
        }

        private void _SetMyTxts()
        {
            this.Title = this._oLocal.GetText(Asy.IdRes, "Editeur", "Editor");

            this.lbl_chk_Activer.Text = this._oLocal.GetText(Asy.IdRes, "Editeur de requêtes SQL", "Sql Editor");
            this.btn_TesterSyntaxe.Content = this._oLocal.GetText(Asy.IdRes, "Tester la syntaxe", "Check syntax");
            this.btn_AfficherRequete.Content = this._oLocal.GetText(Asy.IdRes, "Afficher la requête", "Show query");
            this.btn_Aide.Content = this._oLocal.GetText(Asy.IdRes, "Aide", "Help");
            this.btn_OK.Content = this._oLocal.GetText(Asy.IdRes, "Confirmer", "Confirm");
            this.btn_Cancel.Content = this._oLocal.GetText(Asy.IdRes, "Annuler", "Cancel");
        }

        #region Attributs/Evenements

        string _NomFichier_Aide = "";

        /// <summary>
        /// Nom du fichier aide : MonApp_KB_{0}.htm où {0} signifira la culture du client
        /// </summary>
        public string NomFichier_Aide
        {
            set { _NomFichier_Aide = value; }
            get { return _NomFichier_Aide; }
        }

        public event RequestEventHandler Demande_Test_Syntaxe;

        private void OnDemande_Test_Syntaxe(RequestEventArgs e)
        {
            RequestEventHandler eventHandler = Demande_Test_Syntaxe;
            if (eventHandler == null)
                return;

            eventHandler(this, e);
        }


        public event RequestEventHandler Demande_Voir_Requete;

        private void OnDemande_Voir_Requete(RequestEventArgs e)
        {
            RequestEventHandler eventHandler = Demande_Voir_Requete;
            if (eventHandler == null)
                return;

            eventHandler(this, e);
        }

        #endregion

        /// <summary>
        /// Evenement associé au clic dans le texte éditeur SQL
        /// </summary>
        private void ScriptEditor_MouseRightButtonDown(object sender, MouseButtonEventArgs e)
        {
            var position = SE.GetPositionFromPoint(e.GetPosition(SE));

            //Curseur dans l'éditeur à l'endroit du clic
            if (position.HasValue)
                this.SE.TextArea.Caret.Position = position.Value;
        }

        private void ScriptEditor_ContextMenuOpening(object sender, ContextMenuEventArgs e)
        {
        }

        private void ScriptEditor_KeyDown(object sender, KeyEventArgs e)
        {
        }

        private void ScriptEditor_DragEnter(object sender, DragEventArgs e)
        {
            //Pas d'effet si les données ne viennent pas de l'arbre vsw
            if (!e.Data.GetDataPresent("CalreVovswTableItem") || sender == e.Source)
                e.Effects = DragDropEffects.None;
        }

        private void ScriptEditor_Drop(object sender, DragEventArgs e)
        {
            if (!e.Data.GetDataPresent("CalreVovswTableItem"))
                return;

            var TextToAdd = string.Empty; //rempli suivant le type

            var item = e.Data.GetData("CalreVovswTableItem");
            vswTableItem t = item as vswTableItem;
            vswColonneItem c = item as vswColonneItem;

            //On determine si ajout de la table complète ou d'une colonne
            if (t != null)
                TextToAdd = t.DragText;
            else
            if (c != null)
                TextToAdd = tvw_base.Get_Selected_Colonnes(); //On prend toute la sélection en effet sur les colonnes sélectionnées, avec ABCD.Col1, ABCD.Col2,...

            if (string.IsNullOrWhiteSpace(TextToAdd))
                return;

            //On cherche l'endroit du drop dans le texte d'éditeur
            var pt = e.GetPosition(SE);
            var Position_du_drop = SE.GetPositionFromPoint(pt);

            if (!Position_du_drop.HasValue)
            {//On n'est pas sur la zone de texte editeur donc on ajoute à la fin
                SE.AppendText(TextToAdd);
                try
                {
                    SE.SelectionStart = SE.Text.Length;
                }
                catch { }
            }
            else
            {
                var Offset_du_drop = SE.Document.GetOffset(Position_du_drop.Value.Line, Position_du_drop.Value.Column); //offset de l'endroit du drop
                SE.Select(Offset_du_drop, 0);//."Select" : met à jour la position du curseur
                SE.TextArea.PerformTextInput(TextToAdd); //On insere le texte
                SE.Select(Offset_du_drop + TextToAdd.Length, 0);
            }

            SE.Focus();
        }

        private void ScriptEditor_TextEntered(object sender, TextCompositionEventArgs e)
        {
            _SaisieDepuisTreeview(e.Text);
        }

        private void VswTreeView_PreviewLeftMouseButtonDownOutsideTreeViewScrollViewer(object sender, MouseButtonEventArgs args)
        {
        }

        private void VswTreeView_PreviewLeftMouseButtonUpInTreeViewScrollViewer(object sender, MouseButtonEventArgs args)
        {
        }

        private void vswTreeView_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        { //Opérations préparatoires au déplacement via Drag&Drop
            _DragStartPoint = e.GetPosition(null);

            //on cherche le vswTreeView cliqué
            var item = sender as ContentControl;
            if (item == null)
                return;

            //on cherche l'item correspondant dans le control
            var follyColumnName = item.DataContext as vswColonneItem;
            if (follyColumnName != null)
            {//utilisateur clique sur une colonne
                tvw_base.Select(follyColumnName);//vswTreeView choisit de ne pas switcher de selection si une aggrégation ctrl est effective (pour multiselect)
            }
            else
            {//utilisateur clique ailleurs qu'une colonne : on désélectionne
                tvw_base.Deselect_All();
            }
        }

        private void vswTreeView_PreviewMouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {//Opérations finales de traitement de la sélection/déselection dans le vswTreeView par un clic souris
            var item = sender as ContentControl;
            if (item == null)
                return;

            //on cherche l'item correspondant dans le control
            var follyColumnName = item.DataContext as vswColonneItem;
            if (follyColumnName != null)
            {//utilisateur clique sur une colonne
                tvw_base.FinalizeSelection(follyColumnName);//vswTreeView effectue la désélection des autres items si la sélection s'est baséee sur un clic et non sur un ctrl+clic
            }
        }


        private void vswTreeView_MouseMove(object sender, MouseEventArgs e)
        {//Lance le drag and drop
            //initialisation
            Vector dragMovement;
            ContentControl item_visu;

            //test si clic gauche
            if (e.LeftButton != MouseButtonState.Pressed)
                return;

            //récupération du déplacement de la souris
            var screenP = e.GetPosition(null);
            dragMovement = _DragStartPoint - screenP;

            //test si déplacement assez large pour lancer le drag and drop
            if ((Math.Abs(dragMovement.Y) <= SystemParameters.MinimumVerticalDragDistance) &&
                (Math.Abs(dragMovement.X) <= SystemParameters.MinimumHorizontalDragDistance))
                return;

            //récupération du content du côté visuel
            item_visu = sender as ContentControl;
            if (item_visu == null)
                return;

            var follyColumnName = item_visu.DataContext as vswTreeviewItem;
            if (follyColumnName == null)
                return;

            //récupération du content du côté logique
            var dropObject = new DataObject("CalreVovswTableItem", follyColumnName);

            //lancement du drag and drop
            DragDrop.DoDragDrop(item_visu, dropObject, DragDropEffects.Move);//drop vers ScriptEditor
        }

        private void BtnTesterSyntaxeClick(object sender, RoutedEventArgs e)
        {
            string strcpt = _oLocal.GetText(Asy.IdRes, "Test de la syntaxe", "Syntax check");
            if (!_TestSyntaxe()) return;

            //Demande du test de syntaxe à l'appelant
            var args = new RequestEventArgs();
            args.Data = new object[] { SE.Text, eDemandeRequeteSQL.TestSyntaxe };
            OnDemande_Test_Syntaxe(args);

            string strText;
            if (args.Completed)
            {
                strText = _oLocal.GetText(Asy.IdRes, "La syntaxe est correcte", "Syntax is correct");
                _oDialogService.MessageBox_Show(strText, strcpt, MessageBoxImage.Asterisk, MessageBoxButton.OK);
                return;
            }

            strText = _oLocal.GetText(Asy.IdRes, "La syntaxe est incorrecte", "Syntax is incorrect") + Environment.NewLine + Environment.NewLine + args.Message;
            _oDialogService.MessageBox_Show(strText, strcpt, MessageBoxImage.Hand, MessageBoxButton.OK);
        }

        private void BtnAfficherRequeteClick(object sender, RoutedEventArgs e)
        {
            string strcpt = _oLocal.GetText(Asy.IdRes, "Requête", "Query");

            //Demande de la requête construite à l'appelant
            var args = new RequestEventArgs();
            args.Data = new object[] { SE.Text, eDemandeRequeteSQL.VoirRequete };
            OnDemande_Test_Syntaxe(args);
            var strRequete = (string)args.Result;

            //Copie de la requête mise en forme dans le presse-papier
            var strMiseEnForme = strRequete.Replace("FROM", Environment.NewLine + "FROM")
                                           .Replace("WHERE", Environment.NewLine + "WHERE")
                                           .Replace("GROUP BY", Environment.NewLine + "GROUP BY")
                                           .Replace("ORDER BY", Environment.NewLine + "ORDER BY");
            Clipboard.Clear();
            Clipboard.SetText(strMiseEnForme);

            _oDialogService.MessageBox_Show(strRequete, strcpt, MessageBoxImage.Asterisk, MessageBoxButton.OK);
        }

        private void BtnAideClick(object sender, RoutedEventArgs e)
        {
            //Check nom fichier vide
            if (string.IsNullOrWhiteSpace(NomFichier_Aide))
                return;

            //Récupération nom fichier
            var strNomFichier = AppDomain.CurrentDomain.BaseDirectory + "data\\" + string.Format(NomFichier_Aide, _oLocal.Language);

            if (!File.Exists(strNomFichier))
               //sinon on essaie en français
               strNomFichier = AppDomain.CurrentDomain.BaseDirectory + "data\\" + string.Format(NomFichier_Aide, "fr-BE");
            if (!File.Exists(strNomFichier))
                return;

            //Lancer le process
            var proc = new System.Diagnostics.Process();
            proc.StartInfo = new System.Diagnostics.ProcessStartInfo();
            proc.StartInfo.FileName = strNomFichier;
            proc.Start();
        }

        private void BtnOKClick(object sender, RoutedEventArgs e)
        {
            if (!_TestSyntaxe()) return;

            this.DialogResult = true;
            this.Close();
        }

        #region SubFuncs

        public void AddColumnList(string p_NomTable, string p_Alias, ArrayList p_ColumnList)
        {
            vswColonneItem vswColonne = default(vswColonneItem);

            var vswTable = new vswTableItem(p_NomTable);
            _vswitems.Add(vswTable);

            foreach (string column in p_ColumnList)
            {
                vswColonne = new vswColonneItem(column);
                vswColonne.DataType = "";

                //Alias applique au drag texte
                if (!string.IsNullOrWhiteSpace(p_Alias))
                    vswColonne.DragText = p_Alias + "." + column;

                //Parent de vswcol vers vsw table
                vswColonne.Parent = vswTable;

                //Liste enfants de vswtable
                vswTable.Enfants.Add(vswColonne);
            }

            vswTable.IsExpanded = true;
        }

        private void _InitSyntaxColoring()
        {//Init de la coloration syntaxique à partir d'une ressource xshd

            using (Stream s = Assembly.GetExecutingAssembly().GetManifestResourceStream("ReflexClient.Fenetres.EditeurSQL_syntax.xshd"))
            {
                using (XmlTextReader reader = new XmlTextReader(s))
                    SE.SyntaxHighlighting = HighlightingLoader.Load(reader, HighlightingManager.Instance);
            }
        }

        private bool _TestSyntaxe()
        {
            string strcpt = _oLocal.GetText(Asy.IdRes, "ReflexClient.Fenetres.EditeurSQL_syntax.xshd", "Editeur");
            if (SE.Text.Contains("@@NODENAME@@"))
            {//verif des noms de table cachés
                var strText = _oLocal.GetText(Asy.IdRes, "Le texte contient les noms de table cachés | Ce nom sera remplacé par le nom de la table par défaut si vous choisissez de continuer % | Cliquez sur OUI pour choisir entre Annuler (retour dans editeur) et Continuer (remplacement noms caches)", "The text contains hidden table names | This name will be replaced by the default table name if you choose to continue % | Click YES to choose between Cancel (back to editor) and Continue (replace hidden names)") + Environment.NewLine + Environment.NewLine;
                strText += _oLocal.GetText(Asy.IdRes, "Vous avez choisi Continuer | Le nom % de ce caché sera remplacé dans la requete par la table par défaut | Confirmez ou faites Annuler", "You chose Continue | The hidden name % will be replaced in the query by the default table | Confirm or Cancel", "@@NODENAME@@");
                _oDialogService.MessageBox_Show(strText, strcpt, MessageBoxImage.Hand, MessageBoxButton.OK);
                return false;
            }
            return true;
        }

        #region Recherche dans vswTreeView
        private string _filter = "";
        private DateTime _dtLastChar = DateTime.Now;

        private void _SaisieDepuisTreeview(string p_Caractere)
        {//Recherche d'un vsw parmi ceux présents dans le TreeView
            TimeSpan result = DateTime.Now - _dtLastChar;
            if (result.TotalMilliseconds > 1500)
                _filter = "";

            //enregistrement chaîne de caractères pendant 1,5 seconde
            _dtLastChar = DateTime.Now;

            //enregistre caractère
            _filter += p_Caractere;

            //on itère via chaque élement visible
            foreach (var item in tvw_base.Items)
            {//chaque item visible est ici une table vswTreeView
                var tvItem = item as vswTreeviewItem;

                //on recherche le Container s'il est généré
                var tvContainer = tvw_base.ItemContainerGenerator.ContainerFromItem(item) as TreeViewItem;

                if (tvContainer == null)
                    continue;

                //on itère sur les enfants c'est à dire les cellules/variables de cette table
                if (_SearchAndSelect(tvContainer, tvItem.Enfants, _filter.ToLower()))
                    break;
            }
        }


        private bool _SearchAndSelect(TreeViewItem p_tvItem, ObservableCollection<vswTreeviewItem> p_Childs, string p_KeyWord)
        {//Selectionne le noeud caractérisé par p_KeyWord dans le treeview

            //on teste si ça commence par la chaîne à chaque nouveau caractère
            if (p_Childs.Any(x => x.Enfants.Count > 0))
            {   //continue la recherche des items dans les sous-arbres
                foreach (var childTVush in p_Childs)
                {
                    var childTVi = p_tvItem.ItemContainerGenerator.ContainerFromItem(childTVush) as TreeViewItem;
                    if (childTVi == null)
                        continue;

                    if (_SearchAndSelect(childTVi, childTVush.Enfants, p_KeyWord))
                        return true;
                }
            }
            else
            {   //parcours l'arborescence en premier. Trouve le premier node puis arrêt
                foreach (var childTVush in p_Childs)
                {
                    if (!childTVush.Name.ToLower().StartsWith(p_KeyWord))
                        continue;

                    var wantedTVi = p_tvItem.ItemContainerGenerator.ContainerFromItem(childTVush) as TreeViewItem;
                    if (wantedTVi == null)
                        continue;
                    if (wantedTVi.Visibility != Visibility.Visible)//il faut que le node soit visible
                        continue;

                    wantedTVi.IsSelected = true;
                    wantedTVi.IsExpanded = true;
                    wantedTVi.BringIntoView();
                    return true;//on a trouvé le 1er. Arrêt de la recherche par l'appelant
                }
            }

            return false;
        }

        #endregion
        #endregion
    }
}
