using System.Linq ;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Printing;
using System.Windows.Xps ;

namespace CalreVo.Wpf
{
    /// <summary>
    /// Interaction logic for vswPrintPreview.xaml
    /// </summary>
    public partial class vswPrintPreview
    {
        public static readonly DependencyProperty DocumentProperty = DependencyProperty.Register("Document",
            typeof(IDocumentPaginatorSource), typeof(vswPrintPreview), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, DocumentChanged));

        public vswPrintPreview()
        {
            InitializeComponent();
        }

        [System.ComponentModel.Description("Document"), System.ComponentModel.Category("Controle"), System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public IDocumentPaginatorSource Document
        {
            get { return (IDocumentPaginatorSource)GetValue(DocumentProperty); }
            set { SetValue(DocumentProperty, value); }
        }
        private static void DocumentChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) { }

        // Events 

        private void btn_Imprimer_Click(object sender, RoutedEventArgs e)
        {
            Imprimer();
        }

        private void btn_ZoomPlus_Click(object sender, RoutedEventArgs e)
        {
            this._viewer.IncreaseZoom();
        }

        private void btn_ZoomMoins_Click(object sender, RoutedEventArgs e)
        {
            this._viewer.DecreaseZoom();
        }

        // Methodes 

        public void Imprimer()
        {
            /* Get a PrintDialog object - that is actually a *Window* that opens with Printing Preferences like
             * number of copies, pages etc...*/
            FixedDocumentSequence document;
            PrintDialog printDlg = new PrintDialog();

            // Get the *Actual* PrintQueue object and set it to the PrintDialog's PrintQueue object.
            printDlg.PrintQueue = LocalPrintServer.GetDefaultPrintQueue();

            // Start from the default PrintTicket of the queue.
            printDlg.PrintTicket = printDlg.PrintQueue.DefaultPrintTicket;

            // Set our FixedDocumentSequence.
            document = this.Document as FixedDocumentSequence ;

            // Set the PageOrientation from the first page.
            // If the width of the page is less than the height - this is a Portrait page - else a Landscape page.
            printDlg.PrintTicket.PageOrientation = GetPageOrientation(document) ;

            // Show the Dialog.
            // If the user clicks OK, then the PrintDialog.ShowDialog() method returns true.
            // Print the FixedDocumentSequence only if printDlg.ShowDialog()==true.
            if (printDlg.ShowDialog() == true)
            {
                // Set the document's PrintTicket to the PrintDialog's PrintTicket.
                document.PrintTicket = printDlg.PrintTicket;

                // Create an XpsDocumentWriter object - with the printTicket and PrintQueue objects...
                XpsDocumentWriter xpsdw = PrintQueue.CreateXpsDocumentWriter(printDlg.PrintQueue);

                // Print.
                xpsdw.Write(document, printDlg.PrintTicket);
            }
        }

        // This helper will check if we set the PageOrientation as Portrait or Landscape
        private static PageOrientation GetPageOrientation(FixedDocumentSequence document)
        {
            PageOrientation theOrientation = PageOrientation.Portrait;
            FixedPage theFirstPage = GetFirstPage(document);

            // If the first page is NOT null...
            if (theFirstPage != null)
            {
                if (theFirstPage.Width < theFirstPage.Height)
                {
                    theOrientation = PageOrientation.Portrait;
                }
                else
                {
                    theOrientation = PageOrientation.Landscape;
                }
            }
            return (theOrientation);
        }
        // Helper for getting the first page of the current FixedDocumentSequence!
        private static FixedPage GetFirstPage(FixedDocumentSequence document)
        {
            FixedPage page = null;
            FixedDocument theFirstDocument = GetFirstDocument(document);

            if (theFirstDocument != null)
            {
                // make sure the FixedDocument has pages!!
                if (theFirstDocument.Pages != null && theFirstDocument.Pages.Count > 0)
                {
                    // Get the first page of the FixedDocument...
                    page = theFirstDocument.Pages[0].GetPageRoot(false);
                }
            }
            return (page);
        }
        // helper for getting FixedDocument from FixedDocumentSequence object
        private static FixedDocument GetFirstDocument(FixedDocumentSequence document)
        {
            FixedDocument theDocument = null;
            FixedDocumentSequence theDocumentSquence = document;

            if (theDocumentSquence != null)
            {
                if (document.References != null && document.References.Count > 0)
                {
                    // pick the very first one out of the bunch
                    theDocument = document.References[0].GetDocument(true);
                }
            }
            return (theDocument);
        }
    }
}
