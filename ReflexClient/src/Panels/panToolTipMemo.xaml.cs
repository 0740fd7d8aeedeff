/*
 * Shows a memo in a tooltip panel. The memo whose id came with the tooltip request is loaded into
 * a view model, which becomes the DataContext. Loading then fills a rich text box from the memo's
 * RTF and decides whether the "modified by" block appears. The labels get localised text with a
 * trailing colon. Both steps read the filled view model, so it must be loaded first.
 * TextMemoEstVisible reports whether the RTF was actually displayed.
 */
using System.IO;
using System.Text;
using System.Windows;
using System.Windows.Documents;

using CalreVo.Kernel;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Views;

namespace ReflexClient.Panels
{
    /// <summary>
    /// Logique d'interaction pour panToolTipMemo.xaml
    /// </summary>
    public partial class panToolTipMemo : PanelBase
    {
        private ViewModelPopupInfoMemo _vm;

        public panToolTipMemo(WindowBase p_parentWindow, ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            InitializeComponent();

            ParentWindow = p_parentWindow;

            Initialiser(p_baseCliente);
            Initialiser(p_baseCliente, p_args);
        }

        public panToolTipMemo(viewBase p_viewBase, ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            InitializeComponent();

            ParentWindow = null;

            Initialiser(p_viewBase, p_baseCliente);
            Initialiser(p_baseCliente, p_args);
        }


        private void Initialiser(ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            _vm = new ViewModelPopupInfoMemo(_oBag, p_baseCliente);
            // Init_DataSet then Fill_Memo must run before Charger, because Charger reads
            // _vm.Model.memo and the user ids.
            _vm.Init_DataSet();
            _vm.Fill_Memo(p_args.Id_Selected);

            this.DataContext = _vm;

            Charger();
            Localiser();
        }

        public override void Initialiser(viewBase p_ParentView)
        {
            base.Initialiser(p_ParentView);

            _Panel_est_Initialise = true;
        }

        public override void Localiser()
        {
            lbl_cree_par.Text = _oLocal.GetText(Asy.IdRes, CST_ID_RES__CREE_PAR, CST_ID_SCREEN__POLICE_POPUP, new string[0]) + " :";
            lbl_modif_par.Text = _oLocal.GetText(Asy.IdRes, CST_ID_RES__MODIF_PAR, CST_ID_SCREEN__POLICE_POPUP, new string[0]) + " :";
        }
        
        public override void Charger()
        {
            SetMemo();
            SetUsers();
        }

        private void SetUsers()
        {
            // The block is collapsed first so it stays hidden unless the test below passes. For
            // example, a modifier id of 0 or -1 stays hidden, creator 5 with modifier 5 stays
            // hidden, and creator 5 with modifier 7 shows it.
            stk_user_modif.Visibility = Visibility.Collapsed;

            if (
                   _vm.Model.id_user_modif <= 0 
                || _vm.Model.id_user_modif == _vm.Model.id_user_creation)
            {
                //rien, on affiche rien...
            }
            else
            {
                //affichage conditionné si user modif <> user creation
                stk_user_modif.Visibility = Visibility.Visible; 
            }
        }
        /// <summary>
        /// Starts false and is set only by SetMemo, so an empty memo leaves it false.
        /// </summary>
        private bool _TextMemoEstVisible = false;

        public bool TextMemoEstVisible
        {
            get { return _TextMemoEstVisible; }
            private set { _TextMemoEstVisible = value; }
        }



        private void SetMemo()
        {
            string l_txtMemo = _vm.Model.memo;

            // The memo is loaded only if the raw string is non-empty and its text with RTF markup
            // stripped is not blank. A memo holding only empty RTF formatting therefore shows
            // nothing.
            if (
                    !string.IsNullOrEmpty(l_txtMemo)
                 && !string.IsNullOrEmpty(StringTools.ConvertRTF_ToText(l_txtMemo).Trim())
               )
            {
                try
                {
                    // The RTF string is encoded as UTF-8 bytes so it can be streamed into the
                    // box's selection in Rtf format.
                    MemoryStream l_stream = new MemoryStream(Encoding.UTF8.GetBytes(l_txtMemo));

                    richTxtBoxMemo.Selection.Load(l_stream, DataFormats.Rtf);

                    TextRange l_tr = new TextRange(richTxtBoxMemo.Selection.Start, richTxtBoxMemo.Selection.End);
                    // The size is applied to the selection's range after the load, so it replaces
                    // the font sizes there.
                    l_tr.ApplyPropertyValue(TextElement.FontSizeProperty, "13");
                    
                    TextMemoEstVisible = true;
                }
                catch (System.Exception)
                {
                    TextMemoEstVisible = false;
                }
            }
        }
    }
}
