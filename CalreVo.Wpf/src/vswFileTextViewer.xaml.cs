/*
 * A window that reads one text file, named by FilePath, when it is loaded and shows it either as
 * Markdown or as plain monospaced text. The load handler calls LireFichier, which fills
 * MarkdownText or PlainText according to IsMarkdown. It also stores the scroll viewer of the
 * active document viewer in CurrentViewer__, and the scroll buttons and the optional scroll-to-end
 * all act on that shared field. Copying puts whichever text property matches IsMarkdown on the
 * clipboard. Another button opens the file's folder in Windows Explorer. A missing file or a read
 * failure never throws: a French message is written into both text properties instead.
 */
using Microsoft.Win32;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Shapes;
using MahApps.Metro.Controls;
using System.IO;
using System.ComponentModel;
using CalreVo.Wpf.Fenetres;

namespace CalreVo.Wpf
{
    public partial class vswFileTextViewer : MetroWindow
    {
        /// <summary>
        /// Set only by a successful read in LireFichier and null before it, so every user of this
        /// field checks for null first.
        /// </summary>
        private ScrollViewer CurrentViewer__;
        /// <summary>
        /// Backing field for ScrollToEndAtOpening; it is consulted only inside LireFichier, so it
        /// must be set before the window loads.
        /// </summary>
        private bool _ScrollToEndAtOpening = false;

        public vswFileTextViewer()
        {
            InitializeComponent(); 
            // Lets bindings that have no explicit source resolve against this window's own
            // dependency properties.
            this.DataContext = this;
        }

        //==== Propriétés dép. exposées de l'objet ================================

        public static readonly DependencyProperty TitreProperty = DependencyProperty.Register("Titre", typeof(string), 
            typeof(vswFileTextViewer), new FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, TitreChanged)) ;
        [Description("Titre"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Titre { get { return (string)GetValue(TitreProperty); } set { SetValue(TitreProperty, value); } }
        private static void TitreChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) { }

        /// <summary>
        /// Read and trimmed once at load time; the default empty string leads to the "Aucun fichier
        /// trouvé" message rather than a read attempt.
        /// </summary>
        public static readonly DependencyProperty FilePathProperty = DependencyProperty.Register("FilePath", typeof(string), 
            typeof(vswFileTextViewer), new FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, FilePathChanged));
        [Description("FilePath"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string FilePath { get { return (string)GetValue(FilePathProperty); } set { SetValue(FilePathProperty, value); } }
        private static void FilePathChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) { }

        /// <summary>
        /// Chooses both which viewer is filled at load and which text property the copy button puts
        /// on the clipboard; changing it after loading does not reload the file.
        /// </summary>
        public static readonly DependencyProperty IsMarkdownProperty = DependencyProperty.Register("IsMarkdown", typeof(bool), typeof(vswFileTextViewer), 
            new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, IsMarkdownChanged));
        [Description("IsMarkdown"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsMarkdown { get { return (bool)GetValue(IsMarkdownProperty); } set { SetValue(IsMarkdownProperty, value); } }
        private static void IsMarkdownChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) { }

        public static readonly DependencyProperty MarkdownTextProperty = DependencyProperty.Register("MarkdownText", typeof(string), 
            typeof(vswFileTextViewer), new FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, MarkdownTextChanged));
        [Description("MarkdownText"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string MarkdownText { get { return (string)GetValue(MarkdownTextProperty); } set { SetValue(MarkdownTextProperty, value); } }
        private static void MarkdownTextChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) { }

        /// <summary>
        /// Filled from the generated FlowDocument's text range in plain mode, or with the same
        /// error message as MarkdownText.
        /// </summary>
        public static readonly DependencyProperty PlainTextProperty = DependencyProperty.Register("PlainText", typeof(string), 
            typeof(vswFileTextViewer), new FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, PlainTextChanged));
        [Description("PlainText"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string PlainText { get { return (string)GetValue(PlainTextProperty); } set { SetValue(PlainTextProperty, value); } }
        private static void PlainTextChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) { }

        /// <summary>
        /// A plain CLR property, so unlike the properties above it cannot be a binding target.
        /// </summary>
        public bool ScrollToEndAtOpening { get => _ScrollToEndAtOpening; set => _ScrollToEndAtOpening = value; }

        //==== Events =============================================================

        private void this_Loaded(object sender, RoutedEventArgs e)
        {
            // Guards against the handler being attached to another element's Loaded event, so the
            // file is read only for this window.
            if(sender is vswFileTextViewer)
            {
                LireFichier() ;
            }
        }

        private void OpenLocalDocument_Click(object sender, RoutedEventArgs e)
        {
            // Strips the file name, so "C:\logs\run.txt" gives "C:\logs"; the bool result is
            // ignored, so a missing folder simply does nothing.
            var filePath = System.IO.Path.GetDirectoryName(FilePath) ;
            OpenLocalDirectoryBySe(filePath) ;
        }

        private void ScrollToTop_Click(object sender, RoutedEventArgs e)
        {
            if(CurrentViewer__ != null)
            {
                CurrentViewer__.ScrollToTop();
            }
        }

        private void ScrollToBottom_Click(object sender, RoutedEventArgs e)
        {
            if(CurrentViewer__ != null)
            {
                CurrentViewer__.ScrollToBottom();
            }
        }

        private void CopyToClipboard_Click(object sender, RoutedEventArgs e)
        {
            // Copies the property matching the current mode; after a failed read both hold the
            // same error text.
            if(IsMarkdown == true)
            {
                Clipboard.SetData(DataFormats.Text, MarkdownText) ;
            }
            else
            {
                Clipboard.SetData(DataFormats.Text, PlainText);
            }
        }

        //==== Methodes ===========================================================

        /// <summary>
        /// Read the file and show its content
        /// </summary>
        private void LireFichier()
        {
            Paragraph theParagraph;
            // Trimming means a path made only of spaces is treated like an empty path.
            var theName = FilePath.Trim();

            var theRichTextName = theName ;
            // The message keeps the empty path between the quotes, giving "…à l'adresse ''.".
            if (string.IsNullOrEmpty(theRichTextName))
            {
                MarkdownText = @"Aucun fichier trouvé à l'adresse '" + theRichTextName + @"'." ;
                PlainText = MarkdownText ;
            }
            else if (File.Exists(theRichTextName) == true)
            {
                String theRTF ;
                try
                {
                    // In Markdown mode only MarkdownText receives the raw file content; PlainText
                    // keeps its previous value.
                    if (IsMarkdown == true)
                    {
                        MarkdownText = File.ReadAllText(theRichTextName) ;
                        CurrentViewer__ = CalreVo.Wpf.Fenetres.flowDocumentScrollViewerExtension.FindScrollViewer(this.FlowDoc) ;
                    }
                    else
                    {
                        FlowDocument theFlowDocument;
                        theFlowDocument = new FlowDocument();
                        // The whole file goes into a single Run inside one Paragraph, shown in
                        // Consolas at size 12.
                        theParagraph = new Paragraph(new Run(File.ReadAllText(theRichTextName)));
                        theParagraph.FontFamily = new FontFamily("Consolas");
                        theParagraph.FontSize = 12;
                        theFlowDocument.Blocks.Add(theParagraph);
                        FlowDocPlainText.Document = theFlowDocument ;
                        // PlainText is taken back out of the document rather than straight from
                        // the file, so it holds the text as the FlowDocument stores it.
                        PlainText = new TextRange(theFlowDocument.ContentStart, theFlowDocument.ContentEnd).Text ;
                        CurrentViewer__ = CalreVo.Wpf.Fenetres.flowDocumentScrollViewerExtension.FindScrollViewer(this.FlowDocPlainText);
                    }

                    // Runs only after the content and CurrentViewer__ have been set; with no
                    // viewer found, nothing scrolls.
                    if (this.ScrollToEndAtOpening == true)
                    {
                        if (CurrentViewer__ != null)
                        {
                            CurrentViewer__.ScrollToEnd();
                        }
                    }
                }
                catch (Exception ex)
                {
                    // The exception message replaces both texts, and the early return skips any
                    // scrolling.
                    theRTF = "Exception lors de la lecture du fichier :"+ex.Message;
                    MarkdownText = theRTF;
                    PlainText = theRTF;
                    return;
                }
            }
            else
            {
                // The trimmed path is quoted in the message, so the user sees exactly which
                // address was looked up.
                var theRTF = @"Aucun fichier trouvé à l'adresse '" + theRichTextName + @"'." ;
                MarkdownText = theRTF;
                PlainText = theRTF;
            }
        }

        private bool OpenLocalDirectoryBySe(string adresselocale)
        {
            bool Ok = false;

            // Explorer is started only for an existing directory; otherwise the method returns
            // false without launching anything.
            if (Directory.Exists(adresselocale) == true)
            {
                var subprocess = new System.Diagnostics.ProcessStartInfo
                {
                    Arguments = "\"" + adresselocale.Replace("\"", "") + "\"",
                    FileName = "explorer.exe"
                } ;
                try
                {
                    System.Diagnostics.Process.Start(subprocess);
                    Ok = true;
                }
                catch (Exception ex)
                {
                    // A failure to start Explorer is swallowed and reported only through the false
                    // return value.
                    Ok = false;
                }
            }
            return (Ok);
        }
    }
}
