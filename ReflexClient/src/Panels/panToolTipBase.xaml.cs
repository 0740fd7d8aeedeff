/*
 * Builds the tooltip panel for one opportunity: either constructor prepares the base panel and
 * then hands over to InitOpport, which creates the view model, fills it for the requested id and
 * binds it as DataContext. Once the model is filled, Charger shows the stage memo in the rich text
 * box when it holds readable text, and Localiser sets the label texts. The two flags read from the
 * model are set once during construction and only changed internally.
 */
using System;
using System.IO;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.Views;
using CalreVo.Kernel;
using ReflexClient.Models;
using System.Data.SqlClient;
using System.Windows.Controls.Primitives;
using System.Windows.Threading;

namespace ReflexClient.Panels
{
    public partial class panToolTipOpport : PanelBase
    {
        private global::ViewModelPopupInfoOpport m_oVM;

        /// <summary>
        /// Constructor used when the tooltip is hosted by a window, which becomes ParentWindow.
        /// </summary>
        public panToolTipOpport(WindowBase p_parentWindow, ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            InitializeComponent();
            Initialiser(p_baseCliente);
            ParentWindow = p_parentWindow;
            InitOpport(p_baseCliente, p_args);

        }
        /// <summary>
        /// Constructor used when the tooltip is hosted by a view; the panel then has no parent
        /// window.
        /// </summary>
        public panToolTipOpport(viewBase p_viewBase, ClaAppLayer p_baseCliente, ToolTipRequestEventArgs p_args)
        {
            InitializeComponent();
            Initialiser(p_viewBase, p_baseCliente);
            ParentWindow = null;
            InitOpport(p_baseCliente, p_args);
        }

        /// <summary>
        /// Order matters: Init_DataSet must run before Fill_Opport, and Charger reads m_oVM.Model,
        /// so it only runs once the model has been filled for p_args.Id_Selected.
        /// </summary>
        private void InitOpport(ClaAppLayer p_oBag, ToolTipRequestEventArgs p_args)
        {
            m_oVM = new global::ViewModelPopupInfoOpport(_oBag, p_oBag);
            m_oVM.Init_DataSet();
            m_oVM.Fill_Opport(p_args.Id_Selected);

            OpportEstFavoris = m_oVM.Model.est_favoris;

            // The memo starts hidden; only AfficherMemoEtape sets it to visible.
            MemoEtapeEstVisible = false;
            DataContext = m_oVM;

            Charger();
            Localiser();

        }

        private bool _OpportEstFavoris;
        public bool OpportEstFavoris
        {
            get
            {
                return _OpportEstFavoris;
            }
            private set
            {
                _OpportEstFavoris = value;
            }
        }

        private bool _MemoEtapeEstVisible;
        public bool MemoEtapeEstVisible
        {
            get
            {
                return _MemoEtapeEstVisible;
            }
            private set
            {
                _MemoEtapeEstVisible = value;
            }
        }

        /// <summary>
        /// Marks the panel as initialised, but only after the base initialisation has run.
        /// </summary>
        public override void Initialiser(viewBase p_ParentView)
        {
            base.Initialiser(p_ParentView);

            _Panel_est_Initialise = true;
        }

        public override void Localiser()
        {

            this.txt_lib_pourcentage_reussite.Text = "" + _oLocal.GetText(Asy.IdRes, "", AsyLib.ConstRes.Txt_Pourcentage_de_reussite);

        }


        public override void Charger()
        {
            AfficherMemoEtape();
        }

        /// <summary>
        /// The memo is stored as RTF, so the check converts it to plain text first: a memo that is
        /// only RTF markup or whitespace stays hidden.
        /// </summary>
        private void AfficherMemoEtape()
        {

            String memoEtape = m_oVM.Model.memo_etape;

            if ((!string.IsNullOrEmpty(memoEtape)) && (!string.IsNullOrEmpty(StringTools.ConvertRTF_ToText(memoEtape).Trim())))
            {
                try
                {
                    MemoryStream str = new MemoryStream(Encoding.UTF8.GetBytes(memoEtape));

                    // Visibility is set before loading, so a load that throws falls into the
                    // catch, which hides the memo again.
                    MemoEtapeEstVisible = true;

                    // The RTF string is turned into UTF-8 bytes so that it can be read from a
                    // stream into the current selection.
                    this.richTxtBoxMemoEtape.Selection.Load(str, DataFormats.Rtf);
                }
                catch (Exception)
                {
                    MemoEtapeEstVisible = false;
                }
            }

        }


    }
}
