/*
 * Shows one cube as a scrollable table and a stacked column chart, and lets the user zoom, scroll,
 * click cells and preview a printout of the table. The constructor creates the VM_Cube view model
 * and binds it as DataContext. Charger then opens the selected cube, and Build computes it and
 * draws the table and the chart. _oCube is only set inside Build, so the chart and value helpers
 * need Build to have run first. Chart labels, detail headers and values are all read from the cube
 * axes according to the view model's ConfigGraphique.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Shapes;
using System.Windows.Xps.Packaging;
using ReflexClient.Controles.Cube;
using ReflexClient.Common;
using ReflexClient.AppLayer;
using System.Printing;
using Microsoft.Win32;
using System.CodeDom;
using ReflexClient.ViewModels;
using LiveCharts;
using LiveCharts.Wpf;

namespace ReflexClient.Fenetres.Cube
{
    public partial class WinDetailCube : WindowBase
    {
        /// <summary>
        /// View model created in the constructor; it is the source of the cube, the graph
        /// configuration and the measure selection used everywhere below.
        /// </summary>
        private VM_Cube _oVM;
        /// <summary>
        /// Cube taken from the view model in Build; it stays null until Build has called
        /// Cube_Build.
        /// </summary>
        private vswCube _oCube;
        eTypeCube _TypeCube;
        bool _bInitialise = false;
        string _sTexte1 = "", _sTexte2 = "";
        int _iIndex1 = -1, _iIndex2 = -1;
        string _sTexte3 = "";        

        #region Constructeur
        //*********************************************
        public WinDetailCube(claBag p_oBag, ClaAppLayer p_oBaseCliente, eTypeCube p_TypeCube) : base(p_oBag, p_oBaseCliente)
        {
            // Must run first so the XAML-named controls (_Tableau, sv, ZoomSlider, _Chart, axe_x,
            // axe_y) exist before anything uses them.
            InitializeComponent();

            // Initialiser le viewmodel:
            _oVM = new VM_Cube(_oBag, _oBaseCliente, p_TypeCube);

            // S'abonner aux evenements du viewmodel
            DialogService_Abonner(_oVM);

            // Called after DialogService_Abonner, so any dialog event raised while the view model
            // initialises already has a subscriber.
            _oVM.Initialiser();

            // Définir le data context
            this.DataContext = _oVM;

            InitialiserEvenementsVM();

            // Les events sur les controles WPF doivent être définis dans xaml
            // pour récupérer la souris et autres
            // Sinon, je les définis quie dans le code-behind comme la méthode ci-dessous
            Abonner_Actions();
        }
        //*********************************************
        #endregion

        #region Events sur WindowBase
        private void InitialiserEvenementsVM()
        {
        }

        private void Abonner_Actions()
        {
        }
        #endregion


        #region Action_Form_Charger
        //***********************************************************
        public bool Charger(CubeRequestEventArgs e)
        {
            // Returns false as soon as the view model cannot open the cube with the selected id;
            // otherwise true.
            if (!_oVM.Action_Ouvrir_Cube(e.Id_Selected)) return false;
            return true;
        }
        //***********************************************************
        #endregion

        #region Action_Cube_DblClick
        private void _Tableau_MouseDown(object sender, MouseButtonEventArgs e)
        {
            Point punkt = new Point();

            // IsMouseDirectlyOver is true only when the pointer is over the ScrollViewer itself
            // and not over one of its child elements, so other clicks are not forwarded.
            if (((ScrollViewer)sender).IsMouseDirectlyOver)
            {
                // The position is taken relative to _Tableau, not the ScrollViewer, so Click_At
                // receives table coordinates.
                punkt = e.GetPosition(_Tableau);
                // Only the first click of a sequence is forwarded; the second click of a
                // double-click has ClickCount 2 and is ignored here.
                if (e.ClickCount == 1)
                    _Tableau.Click_At(punkt);
            }
        }
        #endregion

        #region Action_Zoom
        //*****************************************************************
        private void sv_PreviewMouseWheel(object sender, MouseWheelEventArgs e)
        {
            // The bit test is true whenever Control is held, even with Shift or Alt as well. Zoom
            // then moves by one SmallChange per notch; without Control the view scrolls 25 units
            // times the zoom, e.g. zoom 2 and wheel down (negative Delta) adds 50 to the vertical
            // offset.
            if (((int)Keyboard.Modifiers & (int)ModifierKeys.Control) == (int)ModifierKeys.Control)
                ZoomSlider.Value += e.Delta < 0 ? -ZoomSlider.SmallChange : ZoomSlider.SmallChange;
            else
                sv.ScrollToVerticalOffset(sv.VerticalOffset + (e.Delta < 0 ? (25 * ZoomSlider.Value) : (-25 * ZoomSlider.Value)));

            // Marking the event handled stops the ScrollViewer from also applying its own wheel
            // scrolling on top of the zoom or scroll done above.
            e.Handled = true;
        }
        //*****************************************************************

        //-----------------------------------------------------------------------------
        private void sv_ScrollChanged(object sender, ScrollChangedEventArgs e)
        {
            // sv.HorizontalOffset/sv.VerticalOffset: The horizontal/vertical distance between the origin
            // of the viewport and ExtentWidth, that is scrolled into view
            _Tableau.MoveOffset(sv.HorizontalOffset / ZoomSlider.Value, sv.VerticalOffset / ZoomSlider.Value);
        }
        //-----------------------------------------------------------------------------
        #endregion


        public void Build()
        {
            // Order matters: the cube is computed first, its reference is then kept for the chart
            // helpers, then the table is built from the view model and the chart is built last.
            _oVM.Cube_Build();

            _oCube = _oVM.Cube;

            _Tableau.Build(_oVM);

            Construire_Graphique();
        }

        //-------------------
        private bool Construire_Graphique()
        {
            List<vswCubeHeader> detailHeaders;
            string[] labelsAbscisse;
            string[] headers;
            eCubeDimension abscisse, detail;
            int abscisseIndex, detailIndex;

            StackedColumnSeries colSerie;
            ColumnSeries colTotalSerie;

            List<string> mesures;
            SeriesCollection pSeries;

            double[] serie1;
            double[] totalSerie;

            ChartValues<double> pChartValues;

            int detailCount;

            detailHeaders = null;
            headers = null;
            labelsAbscisse = null;
            serie1 = null;

            // Both axes come from the graph configuration; each says whether it sits on the row or
            // the column dimension.
            abscisse = _oVM.Model.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension;
            detail = _oVM.Model.Doc.ConfigGraphique.Axe_Detaille.CubeDimension;

            abscisseIndex = 0; // defaulting to "row axis"
            mesures = null;

            // We catch the right thing, depending on the abscisse
            if (abscisse == eCubeDimension.eRow)
            {
                // The configured value is a category index; the cube value calls below need the
                // matching level index on the same axis.
                abscisseIndex = _oVM.Model.Doc.AxeRow.Convert_CatIndex_2_LevelIndex(_oVM.Model.Doc.ConfigGraphique.Axe_Abscisse.CatIndex);
            }
            else
            {
                abscisseIndex = _oVM.Model.Doc.AxeCol.Convert_CatIndex_2_LevelIndex(_oVM.Model.Doc.ConfigGraphique.Axe_Abscisse.CatIndex);
            }

            if (detail == eCubeDimension.eRow)
            {
                detailIndex = _oVM.Model.Doc.AxeRow.Convert_CatIndex_2_LevelIndex(_oVM.Model.Doc.ConfigGraphique.Axe_Detaille.CatIndex);
            }
            else
            {
                detailIndex = _oVM.Model.Doc.AxeCol.Convert_CatIndex_2_LevelIndex(_oVM.Model.Doc.ConfigGraphique.Axe_Detaille.CatIndex);
            }

            // Fills the X labels, the detail series titles and the detail header objects through
            // its ref parameters.
            Get_DataForGraph(ref labelsAbscisse, ref headers, ref detailHeaders);

            // On set les paramètres du graph*
            axe_x.Title = "Presse";
            // Labels are tilted by 30 degrees so long X labels overlap less.
            axe_x.LabelsRotation = -30;

            axe_x.Labels = labelsAbscisse;

            pSeries = new SeriesCollection();

            axe_y.Title = "Qte validée";
            axe_y.SetTitleLeft(-20);

            // Y axis values are shown in thousands, floored: 12 500 shows as 12.
            axe_y.LabelFormatter = value => Math.Floor(value / 1000.0).ToString();

            // Every series in this chart uses only the first configured measure.
            mesures = new List<string> { _oVM.Model.Doc.ConfigGraphique.Mesure1 };

            // One stacked series per detail header; headers[serieCount] supplies its title, so
            // headers and detailHeaders are expected to share the same order and count.
            for (int serieCount = 0; serieCount < detailHeaders.Count; serieCount++)
            {
                // Values for this detail header along the abscissa level; the overload taking a
                // single header is used.
                serie1 = Get_Values_For_Colonne(abscisseIndex, mesures, detailHeaders[serieCount]);

                colSerie = new StackedColumnSeries() { StackMode = StackMode.Values };
                colSerie.DataLabels = false;
                colSerie.Title = headers[serieCount];
                colSerie.LabelPoint = p => Math.Floor(p.Y / 1000.0).ToString();

                pChartValues = new ChartValues<double>();

                // Dans certaines config, on a les labels X < X des colonnes dispos --> exception
                detailCount = Math.Min(labelsAbscisse.Count() - 1, serie1.Count() - 1);

                // detailCount is the last index both arrays have, e.g. 5 labels and 7 values give
                // indexes 0 to 4, so extra values are dropped.
                for (int i = 0; i <= detailCount; i++)
                {
                    pChartValues.Add(serie1[i]);
                }

                colSerie.Values = pChartValues;

                // Stacked series get ZIndex 1 and the total series gets 0.
                Panel.SetZIndex(colSerie, 1);

                pSeries.Add(colSerie);
            }

            // The list overload sums the values of all detail headers, giving one total per
            // abscissa point.
            totalSerie = Get_Values_For_Colonne(abscisseIndex, mesures, detailHeaders.ToList());

            // The total columns have a transparent fill and black labels at the top, so the total
            // appears as a number above each stack, e.g. 1 234 567 gives 1,234 with the current
            // culture's separator.
            colTotalSerie = new ColumnSeries
            {
                DataLabels = true,
                Title = "Total",
                LabelPoint = p => String.Format("{0:#,##0}", Math.Floor(p.Y / 1000.0)),
                LabelsPosition = BarLabelPosition.Top,
                Foreground = Brushes.Black,
                Fill = Brushes.Transparent
            };

            // Same truncation to the shorter of labels and totals as for each stacked series.
            detailCount = Math.Min(labelsAbscisse.Count() - 1, totalSerie.Count() - 1);
            pChartValues = new ChartValues<double>();

            for (int i = 0; i <= detailCount; i++)
            {
                pChartValues.Add(totalSerie[i]);
            }

            colTotalSerie.Values = pChartValues;
            Panel.SetZIndex(colTotalSerie, 0);

            pSeries.Add(colTotalSerie);

            // Assigning a new collection replaces any series from an earlier Build.
            _Chart.Series = pSeries; //on assigne les valeurs qu'on a construites

            return true;
        }

        /// <summary>
        /// Two cases. When the measure is on the abscissa, labels use the measures selected for the
        /// graph and the detail axis uses only Mesure1. Otherwise labels use Mesure1 and the detail
        /// axis uses the selected measures only if it is itself the measure axis. Every branch
        /// returns after setting both headers and p_DetailHeaders.
        /// </summary>
        private void Get_DataForGraph(ref string[] p_Labels, ref string[] headers, ref List<vswCubeHeader> p_DetailHeaders)
        {
            eCubeDimension abscisse = _oVM.Model.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension;
            eCubeDimension detail = _oVM.Model.Doc.ConfigGraphique.Axe_Detaille.CubeDimension;
            int abscisseIndex = 0;
            int detailIndex = 0;

            List<string> mesures = null;

            // Pour les LABELS, on n'a pas spécialement besoin de récupérer selon les mesures ou selon les filtres complets.. Sauf peut être
            // pour le module ventes evolution avec signature de presse...
            // Tels qu'initialisés, les graphs ne sont pas trop clicables car le off n'a pas cet axe.
            if (abscisse == eCubeDimension.eRow)
            {
                abscisseIndex = _oVM.Model.Doc.AxeRow.Convert_CatIndex_2_LevelIndex(_oVM.Model.Doc.ConfigGraphique.Axe_Abscisse.CatIndex);
            }
            else
            {
                abscisseIndex = _oVM.Model.Doc.AxeCol.Convert_CatIndex_2_LevelIndex(_oVM.Model.Doc.ConfigGraphique.Axe_Abscisse.CatIndex);
            }

            if (detail == eCubeDimension.eRow)
            {
                detailIndex = _oVM.Model.Doc.AxeRow.Convert_CatIndex_2_LevelIndex(_oVM.Model.Doc.ConfigGraphique.Axe_Detaille.CatIndex);
            }
            else
            {
                detailIndex = _oVM.Model.Doc.AxeCol.Convert_CatIndex_2_LevelIndex(_oVM.Model.Doc.ConfigGraphique.Axe_Detaille.CatIndex);
            }

            // In this branch the labels list one entry per selected measure.
            if (_oVM.Model.Doc.ConfigGraphique.Axe_Abscisse.IsMeasure)
            {
                mesures = _oVM._dt_MesureSelect.Get_SelectedInGraph_MeasureList();

                if (abscisse == eCubeDimension.eRow)
                {
                    p_Labels = _oCube.RowAxis.GetLabelList(abscisseIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
                }
                else
                {
                    p_Labels =  _oCube.ColumnAxis.GetLabelList(abscisseIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
                }

                // Reset to the single first measure before the detail headers are read.
                mesures = new List<string> { _oVM.Model.Doc.ConfigGraphique.Mesure1 };

                // Ok, les labels c'est bon pour les colonnes, on récupère les headers pour l'axe de détail -------
                if (detail == eCubeDimension.eColumn)
                {
                    // Header objects and their texts are read from the same axis with the same
                    // arguments, which keeps them aligned for the series loop.
                    p_DetailHeaders = _oCube.ColumnAxis.GetHeaderList(detailIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
                    headers = _oCube.ColumnAxis.GetLabelList(detailIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
                    return;
                }

                else
                {
                    headers = _oCube.RowAxis.GetLabelList(detailIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
                    p_DetailHeaders = _oCube.RowAxis.GetHeaderList(detailIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
                    return;
                }
            }


            // Si la mesure n'est pas en abscisse --------------------
            mesures = new List<string> { _oVM.Model.Doc.ConfigGraphique.Mesure1 };

            if (abscisse == eCubeDimension.eRow)
            {
                p_Labels = _oCube.RowAxis.GetLabelList(abscisseIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
            }
            else
            {
                p_Labels =  _oCube.ColumnAxis.GetLabelList(abscisseIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
            }

            // Here the detail axis lists measures, so its headers follow the measures selected for
            // the graph.
            if (_oVM.Model.Doc.ConfigGraphique.Axe_Detaille.IsMeasure)
            {
                // Dans ce cas on prend les mesures filtrées à chaque prise
                mesures = _oVM._dt_MesureSelect.Get_SelectedInGraph_MeasureList();
            }

            // On récupère les headers de l'axe de détail
            if (detail == eCubeDimension.eColumn)
            {
                p_DetailHeaders = _oCube.ColumnAxis.GetHeaderList(detailIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
                headers = _oCube.ColumnAxis.GetLabelList(detailIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
                return;
            }

            else
            {
                headers = _oCube.RowAxis.GetLabelList(detailIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
                p_DetailHeaders = _oCube.RowAxis.GetHeaderList(detailIndex, mesures, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
                return;
            }
        }

        /// <summary>
        /// Abscissa on rows reads values along the column axis for that header, passing
        /// IgnorerAutres; abscissa on columns reads along the row axis without that flag.
        /// </summary>
        private double[] Get_Values_For_Colonne(int p_ColAbscisseIndex, List<String> p_MesureList, vswCubeHeader p_Header)
        {
            if (_oVM.Model.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension == eCubeDimension.eRow)
            {
                return _oCube.GetValues_ColumnAxis(p_ColAbscisseIndex, p_MesureList, p_Header, _oVM.Model.Doc.ConfigGraphique.IgnorerAutres);
            }
            else
            {
                return _oCube.GetValues_RowAxis(p_ColAbscisseIndex, p_MesureList, p_Header);
            }
        }

        /// <summary>
        /// Starts from the first header's values and adds every other header's values element by
        /// element, e.g. [1,2] plus [3,4] gives [4,6]. An empty list throws
        /// ArgumentOutOfRangeException at index 0, and each added array must be no longer than the
        /// first.
        /// </summary>
        private double[] Get_Values_For_Colonne(int p_ColAbscisseIndex, List<String> p_MesureList, List<vswCubeHeader> p_Headers)
        {
            double[] totalSerie;
            int i = 0;
            double[] serieToAdd;
            int j = 0;

            totalSerie = Get_Values_For_Colonne(p_ColAbscisseIndex, p_MesureList, p_Headers[0]);

            for (i = 1; i < p_Headers.Count; i++)
            {
                serieToAdd = Get_Values_For_Colonne(p_ColAbscisseIndex, p_MesureList, p_Headers[i]);

                for (j = 0; j < serieToAdd.Length; j++)
                {
                    totalSerie[j] += serieToAdd[j];
                }

            }

            return totalSerie;
        }


        #region ----------- Print  ---------------

        private void btnPrint_Click(object sender, RoutedEventArgs e)
        {
            Print();
        }

        //********************************************************
        private void Print()
        {
            // The dialog is never shown; it only provides a print ticket and the printable area
            // for A4 landscape.
            PrintDialog printer = new PrintDialog();
            printer.PrintTicket.PageMediaSize = new PageMediaSize(PageMediaSizeName.ISOA4);

            printer.PrintTicket.PageOrientation = PageOrientation.Landscape;

            System.Windows.Size page = new System.Windows.Size(printer.PrintableAreaWidth, printer.PrintableAreaHeight);

            Thickness margin = new Thickness(30, 40, 30, 40);

            // Sauvegarde le scaledTransform du grid
            Transform backup = _Tableau.LayoutTransform;
            // Scale that fits the table inside the page minus both margins, e.g. printable width
            // 1000, margin 30 and table width 1880 give 940 / 1880 = 0.5; the smaller of width and
            // height ratios wins.
            double scale = Math.Min((page.Width - margin.Left * 2) / _Tableau.ActualWidth, (page.Height - margin.Top * 2) / _Tableau.ActualHeight);

            // The transform is applied, then Measure and Arrange run so the table lays out at the
            // new scale before pages are cut.
            _Tableau.LayoutTransform = new ScaleTransform(scale, scale);
            _Tableau.Measure(page);
            _Tableau.Arrange(new Rect(new Point(30, 40), page));

            // GetFixedDocument measures and arranges the table again at its desired size.
            FixedDocument fixedDoc = GetFixedDocument(_Tableau, page, margin);

            // A unique temp path is reserved and the empty file removed, so XpsDocument can create
            // its package at that path.
            string tempFile = System.IO.Path.GetTempFileName();
            System.IO.File.Delete(tempFile);

            using (XpsDocument doc = new XpsDocument(tempFile, System.IO.FileAccess.ReadWrite))
            {
                PrintTicket printTicket = new PrintTicket();
                printTicket.PageMediaSize = new PageMediaSize(PageMediaSizeName.ISOA4);
                printTicket.PageOrientation = PageOrientation.Landscape;
                // The preview window is owned by this window and shown modally.
                CalreVo.Wpf.vswPrintPreview w = new CalreVo.Wpf.vswPrintPreview { Owner = this, Document = fixedDoc };
                w.ShowDialog();
            }

            // Restores the table's own transform once the preview has closed.
            _Tableau.LayoutTransform = backup;
        }

        //***********************************************************
        public static FixedDocument GetFixedDocument(FrameworkElement toPrint, Size p_pageSize, Thickness p_pageMargin)
        {
            // Cuts the element into vertical slices of one page height, each painted by a
            // VisualBrush on a canvas placed at the page margins.
            FixedDocument fixedDoc = new FixedDocument();

            // Infinite available size gives the element's natural size, which sets how many pages
            // are needed.
            toPrint.Measure(new Size(double.PositiveInfinity, double.PositiveInfinity));

            var width = toPrint.DesiredSize;

            toPrint.Arrange(new Rect(new Point(0, 0), toPrint.DesiredSize));

            double viewHeight = 0;

            // One page per slice, e.g. desired height 2500 and page height 800 give slices at 0,
            // 800, 1600 and 2400, so 4 pages; a zero height gives no pages.
            while (viewHeight < width.Height)
            {
                VisualBrush sourceBrush = new VisualBrush(toPrint);

                PageContent pageContent = new PageContent();
                FixedPage page = new FixedPage();

                page.Width = p_pageSize.Width;

                ((System.Windows.Markup.IAddChild)pageContent).AddChild(page);

                Canvas canvas = new Canvas();
                FixedPage.SetLeft(canvas, p_pageMargin.Left);
                FixedPage.SetTop(canvas, p_pageMargin.Top);
                canvas.Width = p_pageSize.Width;

                page.Children.Add(canvas);

                canvas.Background = sourceBrush;
                // The viewbox window starts at viewHeight in absolute units, so each page shows
                // the next band of the element.
                sourceBrush.Viewbox = new Rect(0, viewHeight, p_pageSize.Width, p_pageSize.Height);

                sourceBrush.ViewboxUnits = BrushMappingMode.Absolute;
                sourceBrush.TileMode = System.Windows.Media.TileMode.None;
                // No stretch with top-left alignment keeps the slice at its real size, anchored to
                // the canvas corner.
                sourceBrush.Stretch = System.Windows.Media.Stretch.None;
                sourceBrush.AlignmentX = System.Windows.Media.AlignmentX.Left;
                sourceBrush.AlignmentY = System.Windows.Media.AlignmentY.Top;

                canvas.Height = p_pageSize.Height;
                page.Height = p_pageSize.Height;

                fixedDoc.Pages.Add(pageContent);

                viewHeight += p_pageSize.Height;
            }
            return fixedDoc;
        }
        //**************************************************************

        //*********************************************
        public static void ShowPrintPreview(System.Windows.Documents.FixedDocument fixedDoc)
        {
            // Shows the document in a plain modal window holding a DocumentViewer.
            System.Windows.Window window = new Window();
            DocumentViewer viewer = new DocumentViewer();
            viewer.Document = fixedDoc;
            window.Content = viewer;
            window.ShowDialog();
        }
        //*********************************************
        #endregion
    }
}
