/*
 * Extends the WPF DataGrid with typed columns, per-column header filters, mouse hit-testing
 * helpers and exports of the displayed rows to an XLSX workbook through ClosedXML, to CSV, and to
 * a list of length-prefixed text lines. Every export takes its columns from
 * GetOrdoneddShowedColumns, which keeps the visible, exportable ones in display order, and walks
 * Items row by row, getting each cell through GetCellContent, which reads the DataRowView field
 * and lets the column type format it. The XLSX and CSV exports report progress and honour
 * cancellation through the ProcessingStep event via ProcessStepLever, which keeps the last message
 * in _ExportStepMessage. They also write the current stage into _ExportCurrentStep, so a failure's
 * ErrorMsg tells where it stopped. BuildFilter combines the columns' own filter expressions into
 * FilterExpression, and sorting is blocked while the filters are shown.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

using System.Drawing;
using ClosedXML.Excel;
using CalreVo.Kernel;

namespace CalreVo.Wpf
{
    /// <summary>
    /// DataGrid toilete
    /// </summary>
    public class vswDataGrid : DataGrid
    {
        /// <summary>
        /// IsFilterVisible
        /// </summary>
        public static readonly DependencyProperty IsFilterVisibleProperty =
            DependencyProperty.Register("IsFilterVisible",
                typeof(bool),
                typeof(vswDataGrid),
                new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, PropertyChanged));


        /// <summary>
        /// Written into the caption cell on row 1 of the XLSX export; the other exports do not use
        /// it.
        /// </summary>
        private string _CaptionText = "";

        #region Export
        /// <summary>
        /// Cleared at the start of ExportOpenXML and ExportCSV and filled only when they catch an
        /// exception, so an empty value after a false return cannot happen.
        /// </summary>
        private string _ErrorMsg = "";

        // Event handler.
        private EventHandler m_FilterChanged;
        /// <summary>
        /// Backing delegate of FullSelectionChanged, combined and removed by the lock-free add and
        /// remove accessors below.
        /// </summary>
        private EventHandler m_FullSelectionChanged;
        /// <summary>
        /// Backing delegate of ProcessingStep; both ProcessStepLever and Raise_ProcessingStep copy
        /// it to a local before invoking it.
        /// </summary>
        private vswProcessingStepEventHandler m_ProcessingStep;
        /// <summary>
        /// Provide user selected search criteria
        /// </summary>
        private string _FilterExpression = "";
        /// <summary>
        /// Label of the export stage in progress, overwritten before each step and at each cell by
        /// GetCellContent, so the catch blocks can put the failing stage, row, column and field
        /// into ErrorMsg.
        /// </summary>
        private string _ExportCurrentStep = "";
        /// <summary>
        /// Dernier message d'avancement transmis.
        /// </summary>
        private string _ExportStepMessage = "";
        /// <summary>
        /// Syntaxe de la chaine de requête du filtre
        /// </summary>
        private bool _SyntaxError = false;

        /// <summary>
        /// Progress texts sent at the 5% start step, during the row loop and at the 95% save step;
        /// the constructor gives them defaults and the public properties let callers replace them.
        /// </summary>
        private string _ExportStartStepMessage = "";
        private string _ExportLinesStepMessage = "";
        private string _ExportWriteStepMessage = "";

        /// <summary>
        /// StartingCalculationWidthRowsMax
        /// </summary>
        private int _ExportAutoFitRows = -1;
        /// <summary>
        /// ExportColumnHeaders
        /// </summary>
        private bool _ExportColumnHeaders = true;
        /// <summary>
        /// Largeur max des colonnes pour l'export.
        /// </summary>
        private int _ExportMaxColumnWidth = 100;

        #endregion Export

        #region Constructor

        /// <summary>
        /// DataGrid toilete
        /// </summary>
        public vswDataGrid()
        {
            // Messages d'avancement de l'export.
            _ExportStartStepMessage = "Traitement de début ...";
            // The row-loop code replaces "#1" and "#2" in this text with the batch's first and
            // last row numbers; this default contains neither, so it is sent unchanged.
            _ExportLinesStepMessage = "Ecriture des lignes ...";
            _ExportWriteStepMessage = "Sauvegarde du fichier ...";

            // Header filters and the cell style of number columns.
            Resources.MergedDictionaries.Add(new vswDataGridStyles());
        }

        private void OnPreviewMouseUp(object sender, MouseEventArgs e)
        {
        }


        #endregion Constructor



        #region Propriétés

        #region Proprieté publiques

        /// <summary>
        /// FilterExpression
        /// </summary>
        public string FilterExpression
        {
            // Holds the AND-joined filter built by BuildFilter; assigning it directly does not
            // rebuild it or touch SyntaxError.
            get { return _FilterExpression; }
            set { _FilterExpression = value; }
        }


        /// <summary>
        /// SyntaxError
        /// </summary>
        public bool SyntaxError
        {
            // Set to true by BuildFilter when at least one column could not build its filter;
            // nothing in this class resets it otherwise.
            get { return _SyntaxError; }
            set { _SyntaxError = value; }
        }

        /// <summary>
        /// Texte de l'entête de l'impression
        /// </summary>
        public string CaptionText
        {
            get { return _CaptionText; }
            set { _CaptionText = value; }
        }



        /// <summary>
        /// Message de l'exception de la dernière opération.
        /// </summary>
        public string ErrorMsg
        {
            // Filled only by the catch blocks of ExportOpenXML and ExportCSV; a cancelled export
            // leaves it empty.
            get { return _ErrorMsg; }
            set { _ErrorMsg = value; }
        }


        /// <summary>
        /// Message d'avancement du début de l'export.
        /// </summary>
        [Browsable(false)]

        public string ExportStartStepMessage
        {
            get { return _ExportStartStepMessage; }
            set { _ExportStartStepMessage = value; }
        }
        /// <summary>
        /// Message d'avancement de la sauvegarde du fichier.
        /// </summary>
        [Browsable(false)]

        public string ExportWriteStepMessage
        {
            get { return _ExportWriteStepMessage; }
            set { _ExportWriteStepMessage = value; }
        }
        /// <summary>
        /// Message d'avancement de l'écriture des lignes.
        /// </summary>
        [Browsable(false)]

        public string ExportLinesStepMessage
        {
            // Sent every 100 rows; "#1" becomes the batch's first row number and "#2" its last,
            // capped at the row count, for example "101" and "200" out of 250 rows.
            get { return _ExportLinesStepMessage; }
            set { _ExportLinesStepMessage = value; }
        }



        /// <summary>
        /// StartingCalculationWidthRowsMax
        /// </summary>
        [Category("Export"), DefaultValue(-1), Description("Nombre de lignes max pour le calcul largeur colonnes (-1=toutes;0=pas de calcul).")]
        public int ExportAutoFitRows
        {
            get { return _ExportAutoFitRows; }
            // Values below -1 are ignored and the previous setting kept, so setting -5 leaves the
            // field unchanged; -1 fits on all rows and 0 skips the width adjustment.
            set { if (value >= -1) _ExportAutoFitRows = value; }
        }

        /// <summary>
        /// ExportColumnHeaders
        /// </summary>
        [Browsable(false)]
        public bool ExportColumnHeaders
        {
            get { return _ExportColumnHeaders; }
            // Read only by the CSV export; the XLSX export always writes the header row.
            set { _ExportColumnHeaders = value; }
        }

        #endregion Proprieté publiques



        #region Proprieté de dependance

        /// <summary>
        /// IsFilterVisible
        /// </summary>
        [Description("IsFilterVisible"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsFilterVisible
        {
            // Read by OnSorting, which blocks column sorting while this is true; the property is
            // two-way by default, so a binding without a Mode still writes back.
            get { return (bool)GetValue(IsFilterVisibleProperty); }
            set { SetValue(IsFilterVisibleProperty, value); }
        }

        /// <summary>
        /// IsFilterVisibleProperty
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void PropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
        }



        #endregion Proprieté de dependance

        #endregion Propriétés


        #region Event handlers
        /// <summary>
        /// Occurrence of the evenement FilterChanged
        /// </summary>
        public event EventHandler FilterChanged
        {
            // Lock-free subscription: read the current delegate, build the combined one and
            // publish it with CompareExchange only if the field still holds what was read; if
            // another thread changed it meanwhile, the loop retries with the new value, so no
            // subscription is lost.
            add
            {
                EventHandler eventHandler = null;
                EventHandler eventHandler2 = m_FilterChanged;
                do
                {
                    eventHandler = eventHandler2;
                    var value2 = (EventHandler)Delegate.Combine(eventHandler, value);
                    eventHandler2 = System.Threading.Interlocked.CompareExchange(ref m_FilterChanged, value2, eventHandler);
                }
                while (eventHandler2 != eventHandler);
            }
            // Same compare-and-retry loop as add, using Delegate.Remove; removing a handler that
            // was never added leaves the list as it was.
            remove
            {
                EventHandler eventHandler = null;
                EventHandler eventHandler2 = m_FilterChanged;
                do
                {
                    eventHandler = eventHandler2;
                    var value2 = (EventHandler)Delegate.Remove(eventHandler, value);
                    eventHandler2 = System.Threading.Interlocked.CompareExchange(ref m_FilterChanged, value2, eventHandler);
                }
                while (eventHandler2 != eventHandler);
            }
        }

        /// <summary>
        /// Lever l'évenement </summary>
        /// <remarks>
        /// A appeler dans FilterChanged 
        /// this.Raise_FilterChanged(e);
        /// </remarks>
        public void Raise_FilterChanged(EventArgs e)
        {
            // Copying the field to a local before the null test means a concurrent unsubscribe
            // between the test and the call cannot lead to invoking null.
            EventHandler _FilterChanged = m_FilterChanged;

            if (_FilterChanged != null)
            {
                _FilterChanged(this, e);
            }
        }



        /// <summary>
        /// occurrence de l'evenement FullSelectionChanged
        /// </summary>
        public event EventHandler FullSelectionChanged
        {
            // Same compare-and-retry subscription as FilterChanged, on the FullSelectionChanged
            // delegate.
            add
            {
                EventHandler eventHandler = null;
                EventHandler eventHandler2 = m_FullSelectionChanged;
                do
                {
                    eventHandler = eventHandler2;
                    var value2 = (EventHandler)Delegate.Combine(eventHandler, value);
                    eventHandler2 = System.Threading.Interlocked.CompareExchange(ref m_FullSelectionChanged, value2, eventHandler);
                }
                while (eventHandler2 != eventHandler);
            }

            // Retries the removal until CompareExchange confirms that no other thread changed the
            // delegate in between.
            remove
            {
                EventHandler eventHandler = null;
                EventHandler eventHandler2 = m_FullSelectionChanged;
                do
                {
                    eventHandler = eventHandler2;
                    var value2 = (EventHandler)Delegate.Remove(eventHandler, value);
                    eventHandler2 = System.Threading.Interlocked.CompareExchange(ref m_FullSelectionChanged, value2, eventHandler);
                }
                while (eventHandler2 != eventHandler);
            }
        }

        /// <summary>
        /// Lever l'événement FullSelectionChanged
        /// </summary>
        /// <remarks>
        ///  A appeler dans MaDataGridController_FullSelectionChanged event :
        ///  Raise_FullSelectionChanged(e);
        /// </remarks>
        public void Raise_FullSelectionChanged(EventArgs e)
        {
            // Local copy so that the null test and the call see the same delegate list.
            EventHandler _FullSelectionChanged = m_FullSelectionChanged;

            if (_FullSelectionChanged != null)
            {
                _FullSelectionChanged(this, e);
            }
        }



        /// <summary>
        /// Occurrence de l'évenement vswProcessingStep
        /// </summary>
        public event vswProcessingStepEventHandler ProcessingStep
        {
            // Compare-and-retry subscription for ProcessingStep; the delegate type takes its
            // arguments by ref so that handlers can set Cancel.
            add
            {
                vswProcessingStepEventHandler vswProcessingStepEventHandler = null;
                vswProcessingStepEventHandler vswProcessingStepEventHandler2 = m_ProcessingStep;
                do
                {
                    vswProcessingStepEventHandler = vswProcessingStepEventHandler2;
                    var value2 = (vswProcessingStepEventHandler)Delegate.Combine(vswProcessingStepEventHandler, value);
                    vswProcessingStepEventHandler2 = System.Threading.Interlocked.CompareExchange(ref m_ProcessingStep, value2, vswProcessingStepEventHandler);
                }
                while (vswProcessingStepEventHandler2 != vswProcessingStepEventHandler);
            }

            // Retries the removal until CompareExchange confirms that no other thread changed the
            // delegate in between.
            remove
            {
                vswProcessingStepEventHandler vswProcessingStepEventHandler = null;
                vswProcessingStepEventHandler vswProcessingStepEventHandler2 = m_ProcessingStep;
                do
                {
                    vswProcessingStepEventHandler = vswProcessingStepEventHandler2;
                    var value2 = (vswProcessingStepEventHandler)Delegate.Remove(vswProcessingStepEventHandler, value);
                    vswProcessingStepEventHandler2 = System.Threading.Interlocked.CompareExchange(ref m_ProcessingStep, value2, vswProcessingStepEventHandler);
                }
                while (vswProcessingStepEventHandler2 != vswProcessingStepEventHandler);
            }
        }

        /// <summary>
        /// Lever l'événement </summary>
        /// <remarks>
        /// A appeler dans l'event handler ProcessingStep :
        ///  this.Raise_ProcessingStep(e);
        /// </remarks>      
        /// <returns>
        /// True : continuer le traitement / False : Annuler le traitement
        /// </returns>
        public bool Raise_ProcessingStep(ref vswProcessingStepEventArgs e)
        {
            // Takes the arguments by ref, so handlers can set Cancel on the caller's own instance;
            // with no subscriber the caller's current Cancel value decides the result.
            vswProcessingStepEventHandler _ProcessingStep = m_ProcessingStep;

            if (_ProcessingStep != null)
            {
                _ProcessingStep(this, ref e);
            }

            // True means go on; a handler asks to stop by setting Cancel.
            return !e.Cancel;
        }



        /// <summary>
        /// Raises ProcessingStep for the exports and returns false when a handler cancelled. An
        /// empty message keeps the previous one, so a call with only a step value repeats the last
        /// text shown.
        /// </summary>
        private bool ProcessStepLever(int Stepvalue, string StepMessage = "")
        {

            if (StepMessage.Length > 0)
            {
                _ExportStepMessage = StepMessage;
            }
            // New arguments on each call, so a Cancel set by an earlier step does not carry over
            // to this one.
            vswProcessingStepEventArgs e = new vswProcessingStepEventArgs(Stepvalue, _ExportStepMessage);

            vswProcessingStepEventHandler _ProcessingStep = m_ProcessingStep;

            if (_ProcessingStep != null)
            {
                _ProcessingStep(this, ref e);
            }

            // Returns the inverse of Cancel as left by the handlers; with no subscriber the fresh
            // arguments decide it.
            return !e.Cancel;


        }

        /// <summary>
        /// OnKeyUp override
        /// </summary>
        /// <param name="e"></param>
        protected override void OnKeyUp(KeyEventArgs e)
        {
            // The base key handling runs first, then the filter text box gets its own update.
            base.OnKeyUp(e);

            var textBox = e.OriginalSource as TextBox;

            if (textBox != null)
            {
                // Only the filter text box inside the column headers is handled; other text boxes,
                // such as cell editors, keep their normal update timing.
                if (textBox.Name == "txtFilter")
                {
                    // Pushes the typed text into the bound source on every key release instead of
                    // waiting for the TextBox's default focus-loss update, so the filter follows
                    // typing.
                    textBox.GetBindingExpression(TextBox.TextProperty).UpdateSource();
                }
            }


        }





        #endregion Event handlers


        #region Méthodes publiques

        /// <summary>
        /// N'autorise le tri que si le filtre n'est pas visible.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnSorting(DataGridSortingEventArgs e)
        {
            // While the header filters are shown, marking the event handled skips the base sort,
            // so clicks on the headers leave the row order unchanged.
            if (IsFilterVisible == true)
            {
                e.Handled = true;
            }
            else
            {
                base.OnSorting(e);
            }
        }

        /// <summary>
        /// TryFindResource wrapper
        /// </summary>
        /// <param name="p_Key"></param>
        /// <returns></returns>
        public object TryFindResource(string p_Key)
        {
            // Passes the string key on as an object key to the base lookup; the result is null
            // when no resource with that key is found.
            return base.TryFindResource((object)p_Key);
        }


        /// <summary>
        /// AddTextColumn
        /// </summary>
        /// <param name="p_FieldName"></param>
        /// <returns></returns>
        public vswDataGridTextColumn AddTextColumn(string p_FieldName)
        {
            // The column is bound to the given field name and appended after the existing columns;
            // returning it lets the caller set its header and format.
            vswDataGridTextColumn vdgtcAdded = new vswDataGridTextColumn(p_FieldName);

            this.Columns.Add(vdgtcAdded);

            return vdgtcAdded;

        }

        /// <summary>
        /// AddDateTimeColumn
        /// </summary>
        /// <param name="p_FieldName"></param>
        /// <returns></returns>
        public vswDataGridDateTimeColumn AddDateTimeColumn(string p_FieldName)
        {
            // Appended after the existing columns; the export code recognises this exact type to
            // apply date formats and the VMC date text.
            vswDataGridDateTimeColumn vdgdtcAdded = new vswDataGridDateTimeColumn(p_FieldName);

            this.Columns.Add(vdgdtcAdded);

            return vdgdtcAdded;

        }


        /// <summary>
        /// AddCheckBoxColumn
        /// </summary>
        public vswDataGridCheckBoxColumn AddCheckBoxColumn(string p_FieldName)
        {
            // Appended after the existing columns; the exports convert its values through its own
            // GetValeur_Export, or to "1"/"0" for VMC.
            vswDataGridCheckBoxColumn vdgcbcAdded = new vswDataGridCheckBoxColumn(p_FieldName);

            this.Columns.Add(vdgcbcAdded);

            return vdgcbcAdded;
        }

        /// <summary>
        /// AddTemplateColumn
        /// </summary>
        public vswDataGridTemplateColumn AddTemplateColumn(string p_FieldName)
        {
            // Appended after the existing columns; none of the exports apply a type-specific
            // conversion to template columns.
            vswDataGridTemplateColumn vdgtcAdded = new vswDataGridTemplateColumn(p_FieldName);

            this.Columns.Add(vdgtcAdded);

            return vdgtcAdded;
        }

        /// <summary>
        /// Builds the filter of every column and joins them with AND into FilterExpression;
        /// SyntaxError tells that a column's filter text could not be read.
        /// </summary>
        public bool BuildFilter()
        {
            // Starts empty, so a grid with no filterable columns yields an empty expression and
            // returns true.
            string filter = "";
            bool valid = true;

            foreach (IvswDataGridColumn column in Columns.OfType<IvswDataGridColumn>())
            {
                // A column that fails is left out, but the others are still joined: with columns A
                // valid and B invalid, FilterExpression holds only A's part and the method returns
                // false.
                if (column.BuildFilter())
                    SqlTools.addAnd(ref filter, column.FilterExpression);
                else
                    valid = false;
            }

            FilterExpression = filter;
            SyntaxError = !valid;
            return valid;
        }

        /// <summary>
        /// Retourne la ligne sous le mouse.
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        public DataGridRow GetDataGridRow(MouseButtonEventArgs e)
        {
            // ContainerFromElement climbs from the clicked element to the row container holding
            // it; the result is null when the click was outside any row, such as on a header.
            return ItemsControl.ContainerFromElement(this, e.OriginalSource as DependencyObject) as DataGridRow;
        }

        /// <summary>
        /// true si le mouse est sur une ligne
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        public bool IsMouseOverRow(MouseButtonEventArgs e)
        {
            // True only when GetDataGridRow found a containing row for the click's original
            // source.
            if (GetDataGridRow(e) != null)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Retourne la ligne sous le mouse.
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        public vswDataGridRow GetVswDataGridRow(MouseButtonEventArgs e)
        {
            // Same lookup as GetDataGridRow, but the cast returns null when the containing row is
            // not a vswDataGridRow.
            return ItemsControl.ContainerFromElement(this, e.OriginalSource as DependencyObject) as vswDataGridRow;
        }

        /// <summary>
        /// true si le mouse est sur une ligne
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        public bool IsMouseOverVswRow(MouseButtonEventArgs e)
        {
            // True only when the row under the click is a vswDataGridRow; a plain DataGridRow
            // gives false.
            if (GetVswDataGridRow(e) != null)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Retourne le column header sous la souris
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        public DataGridColumnHeader GetDataGridColumnHeader(MouseButtonEventArgs e)
        {
            // Searches from the clicked element for an enclosing column header;
            // IsMouseOverColumnHeader treats a null result as "not over a header".
            return WpfHelper.FindParent<DataGridColumnHeader>(e.OriginalSource as DependencyObject);
        }

        /// <summary>
        /// true si la souris est sur un column header 
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        public bool IsMouseOverColumnHeader(MouseButtonEventArgs e)
        {
            // True only when GetDataGridColumnHeader returned a header for the click's original
            // source.
            if (GetDataGridColumnHeader(e) != null)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Returns the selected DataRow.
        /// </summary>
        /// <returns></returns>
        public DataRow GetSelectedRow()
        {
            // No selection gives null rather than an exception.
            if (this.SelectedItem == null)
            {
                return null;
            }
            var rowview = this.SelectedItem as DataRowView;

            // Null also when the grid is bound to items that are not DataRowView, that is, to
            // something other than a DataView.
            if (rowview == null)
            {
                return null;
            }

            return rowview.Row;
        }

        /// <summary>
        /// Retourne le IvswDataGridColumn object qui correspond au Fieldname donné.
        /// </summary>
        /// <param name="p_Fieldname"></param>
        /// <returns></returns>
        public IvswDataGridColumn FindColumnByFieldName(string p_Fieldname)
        {
            // Walks only the columns implementing IvswDataGridColumn; other DataGrid columns are
            // never matched.
            using (IEnumerator<IvswDataGridColumn> enumerator = Columns.OfType<IvswDataGridColumn>().GetEnumerator())
            {
                while (enumerator.MoveNext())
                {
                    IvswDataGridColumn item = enumerator.Current;
                    // Case-insensitive comparison in the current culture, so "amount" finds a
                    // column named "Amount"; the first match in column order wins.
                    if (string.Compare(item.FieldName, p_Fieldname, true) == 0)
                    {
                        return item;
                    }
                }
            }

            return null;
        }


        #region Export/Excel

        /// <summary>
        /// Export du contenu de la liste
        /// </summary>
        /// <param name="p_Path">Chemin du fichier excel</param>
        /// <returns></returns>
        public bool ExportOpenXML(string p_Path)
        {
            // The export runs in order: start step at 5%, workbook and sheet creation, rows
            // written by WriteInExportSheet, save step at 95%, then the file is replaced. A cancel
            // at any step returns true without saving the file, so only false signals an error,
            // with ErrorMsg set.
            XLWorkbook classeur = null;
            IXLWorksheet feuille = null;

            #region Init

            // Each stage name written here is what the catch block reports if that stage throws.
            _ExportCurrentStep = "Initialisation du classeur";
            ErrorMsg = "";

            //Lever l'avancement
            if (ProcessStepLever(5, _ExportStartStepMessage) == false)
            {
                // A cancel before anything is built returns true and no file is written.
                return true;
            }

            #endregion Init

            #region Create Excel handle and instanciate Excel Objects

            _ExportCurrentStep = "instanciation du classeur de l'export XLSX.";
            // This creation sits before the try, so an exception here is not turned into ErrorMsg
            // and reaches the caller.
            classeur = new XLWorkbook();

            #endregion Create Excel handle and instanciate Excel Objects

            try
            {

                #region Create excel sheet and call WriteInExportSheet to write / format the excel sheet.

                _ExportCurrentStep = "Appel de l'écriture du classeur";

                // All rows go on one sheet named "Export".
                feuille = classeur.Worksheets.Add("Export");

                if (WriteInExportSheet(feuille) == false)
                {
                    // WriteInExportSheet returns false only when the user cancelled during the row
                    // loop; that is reported as true and nothing is saved.
                    return true;
                }

                #endregion Create excel sheet and call WriteInExportSheet to write / format the excel sheet.

                #region Export file write/save

                _ExportCurrentStep = "Sauvegarde du fichier externe";

                // A last chance to cancel before the file on disk is touched.
                if (ProcessStepLever(95, _ExportWriteStepMessage) == false)
                {
                    return true;
                }

                // An existing file at the path is deleted first, so the saved workbook replaces
                // it.
                if (File.Exists(p_Path) == true)
                {
                    File.Delete(p_Path);
                }
                classeur.SaveAs(p_Path);

                #endregion Export file write/save

            }
            catch (Exception ex)
            {
                // The message combines a fixed text, the stage reached in _ExportCurrentStep,
                // which after GetCellContent names the row, column and field, and the exception
                // message.
                ErrorMsg = "Impossible d'instancier Excel, vérifiez que l'application est installé sur votre poste." +
                    Environment.NewLine + ".Net/COM exception:" + _ExportCurrentStep + Environment.NewLine + ex.Message;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Ecriture et mise en forme du contenu de la liste dans la feuille.
        /// </summary>
        /// <param name="p_WorkSheet"></param>
        private bool WriteInExportSheet(IXLWorksheet p_WorkSheet)
        {
            // Sheet layout: the caption on row 1, column headers on row 3 (OffsetLigne), data from
            // row 4; grid row r goes to sheet row r + 4, so 10 rows fill rows 4 to 13 and
            // LigneExportMax is 13.
            IXLRange oRng = null;
            int RowCount = 0;
            int LigneExportMax = 0;
            int LigneExportMax2 = 0;
            int ColExportMax = 0;
            int OffsetLigne = 3;
            int currentColumn = 0;
            string AdressRange = null;
            object CellValue = null;
            bool ExportIsText = false;
            string msgAvancement = "";
            int LocalStepvalue = 0;

            _ExportCurrentStep = "Export XLSX - Export Caption and header.";


            // Items is the view as displayed, so the export follows the grid's current sort and
            // filter.
            RowCount = this.Items.Count;

            LigneExportMax = RowCount + OffsetLigne;

            List<IvswDataGridColumn> columns = GetOrdoneddShowedColumns();

            #region Caption

            // The integer division happens before the cast, so the caption lands near the middle
            // of the table: 5 columns give 5/2 = 2, 1 column gives 0, which the next test raises
            // to 1.
            ColExportMax = (int)Math.Round((double)(columns.Count / 2)); // Place titre sur colonne du tableau
            if (ColExportMax == 0)
            {
                ColExportMax = 1;
            }

            // The caption is a single unmerged, unwrapped cell, centred within its own column.
            var wCaptionCell = p_WorkSheet.Cell(1, ColExportMax); ;

            wCaptionCell.Value = this._CaptionText;
            wCaptionCell.Style.Font.SetBold();
            wCaptionCell.Style.Alignment.SetWrapText(false);


            wCaptionCell.Style.Alignment.SetHorizontal(XLAlignmentHorizontalValues.Center);

            #endregion Caption

            #region Headers
            _ExportCurrentStep = "Export XLSX - Export des entetes de colonnes.";


            // The counter restarts so that after the loop it equals the number of exported
            // columns, which sets the right edge of every later range.
            ColExportMax = 0;
            foreach (IvswDataGridColumn dc in columns)
            {

                ColExportMax = ColExportMax + 1;
                p_WorkSheet.Cell(OffsetLigne, ColExportMax).Value = dc.HeaderText;

            }



            #endregion Headers


            #region Ligne 2

            int LocalColExportMax2 = 0;

            LocalColExportMax2 = ColExportMax;

            _ExportCurrentStep = "Export XLSX - Export des ligne de données.";

            // The range covers the header row from column 1 to the last exported column.
            AdressRange = ExcelTools.GetRangeText(OffsetLigne, 1, OffsetLigne, LocalColExportMax2);

            oRng = p_WorkSheet.Range(AdressRange);

            oRng.Style.Fill.SetBackgroundColor(XLColor.FromColor(Color.White));
            // "@" is the Excel text format, so header labels stay text even when they look like
            // numbers or dates.
            oRng.Style.NumberFormat.SetFormat("@");
            oRng.Style.Border.SetOutsideBorder(XLBorderStyleValues.Medium);
            oRng.Style.Border.SetInsideBorder(XLBorderStyleValues.Medium);

            currentColumn = 0;
            foreach (IvswDataGridColumn dc in columns)
            {
                currentColumn++;

                _ExportCurrentStep = "Export XLSX - Export des ligne de données - colonne=" + currentColumn.ToString();

                // The range covers one column from the first data row (row 4) to the last data
                // row, so each column's format is set once for the whole block before the cells
                // are filled.
                AdressRange = ExcelTools.GetRangeText(3 + 1, currentColumn, LigneExportMax, currentColumn);

                oRng = p_WorkSheet.Range(AdressRange);



                oRng.Style.Alignment.SetVertical(XLAlignmentVerticalValues.Top);

                if (dc.GetType() == typeof(vswDataGridTextColumn))
                {
                    // The column's export number format is applied to the whole data column of
                    // this text column.
                    oRng.Style.NumberFormat.SetFormat(((vswDataGridTextColumn)dc).GetFormat_Export(true));

                    if (((vswDataGridTextColumn)dc).ColumnType == eVswDataType.Text)
                    {
                        // Wrapping is only set for text-type columns flagged for full text; other
                        // columns keep a single line per cell.
                        if (((vswDataGridTextColumn)dc).ExportFullText == true)
                        {
                            oRng.Style.Alignment.SetWrapText();
                        }
                    }

                }
            }

            #endregion Ligne 2

            #region Boucle

            _ExportCurrentStep = "Export XLSX - Export des ligne de données";

            for (int RowLocal = 0; RowLocal < RowCount; RowLocal++)
            {
                // Progress is raised once per 100 rows. With 250 rows, row 100 gives 10 +
                // floor(0.4 * 80) = 42 and the range 101 to 200; row 200 gives 74 and 201 to 250,
                // since "#2" is capped at the row count.
                if ((RowLocal % 100) == 0)
                {
                    LocalStepvalue = Convert.ToInt32((10 + (Math.Floor(((double)RowLocal / (double)RowCount) * 80))));

                    msgAvancement = _ExportLinesStepMessage.Replace("#1", (RowLocal + 1).ToString());
                    msgAvancement = msgAvancement.Replace("#2", Math.Min(RowLocal + 100, RowCount).ToString());

                    if (ProcessStepLever(LocalStepvalue, msgAvancement) == false)
                    {
                        // Returning false here makes ExportOpenXML stop without saving.
                        return false;
                    }
                }

                currentColumn = 0;
                foreach (IvswDataGridColumn dc in columns)
                {
                    currentColumn++;

                    // Column numbers here are 1-based and match the sheet columns, since the
                    // columns list is already in display order.
                    CellValue = GetCellContent(RowLocal, currentColumn, dc, out ExportIsText);


                    if (ExportIsText == true)
                    {
                        // The text format is set before the value so that a value flagged as text
                        // is stored as text rather than converted to a number or date.
                        p_WorkSheet.Cell(3 + RowLocal + 1, currentColumn).Style.NumberFormat.SetFormat("@");
                    }

                    p_WorkSheet.Cell(3 + RowLocal + 1, currentColumn).SetValue(CellValue);

                    // Date columns get their export format per cell after the value is written,
                    // and only when the column gives a non-blank format.
                    if (dc.GetType() == typeof(vswDataGridDateTimeColumn))
                    {
                        string cellformatdate;
                        cellformatdate = ((vswDataGridDateTimeColumn)dc).GetFormat_Export(true);
                        if (string.IsNullOrWhiteSpace(cellformatdate) == false)
                        {
                            p_WorkSheet.Cell(3 + RowLocal + 1, currentColumn).Style.DateFormat.Format = cellformatdate;
                        }

                    }
                }

                // Format Borders - Release
                _ExportCurrentStep = "Export XLSX - Format des bordures - suite et fin.";

                // This pass covers the whole data block, rows 4 to LigneExportMax across all
                // exported columns, and gives it a medium outer frame.
                AdressRange = ExcelTools.GetRangeText(3 + 1, 1, LigneExportMax, LocalColExportMax2);
                oRng = p_WorkSheet.Range(AdressRange);

                oRng.Style.Border.SetOutsideBorder(XLBorderStyleValues.Medium);

                if (this.GridLinesVisibility == DataGridGridLinesVisibility.Horizontal ||
                    this.GridLinesVisibility == DataGridGridLinesVisibility.All)
                {
                    // Hairline inside borders on the data block are applied only when there is
                    // more than one data row.
                    if (RowCount > 1)
                    {
                        oRng.Style.Border.SetInsideBorder(XLBorderStyleValues.Hair);
                    }
                }
                if (this.GridLinesVisibility == DataGridGridLinesVisibility.Vertical ||
                    this.GridLinesVisibility == DataGridGridLinesVisibility.All)
                {
                    // Vertical separators are only needed when there are at least two columns.
                    if (LocalColExportMax2 > 1)
                    {
                        currentColumn = 0;
                        // Running i from 0 to Count - 2 gives thin right borders to every column
                        // but the last: with 4 columns, columns 1, 2 and 3, so the last keeps the
                        // medium outer edge.
                        for (int i = 0; i <= columns.Count - 2; i++)
                        {
                            currentColumn++;
                            AdressRange = ExcelTools.GetRangeText(3 + 1, currentColumn, LigneExportMax, currentColumn);
                            oRng = p_WorkSheet.Range(AdressRange);

                            oRng.Style.Border.SetRightBorder(XLBorderStyleValues.Thin);

                        }
                    }
                }
            }
            #endregion Boucle

            #region Auto size of columns

            // 0 skips the width adjustment; -1 fits on every row; a positive value n fits on the
            // header row plus at most n - 1 data rows.
            if (_ExportAutoFitRows != 0)
            {
                // Ligne header colonne du tableau
                LigneExportMax2 = OffsetLigne + _ExportAutoFitRows - 1;
                currentColumn = 0;

                foreach (IvswDataGridColumn dc in columns)
                {
                    currentColumn++;

                    _ExportCurrentStep = "Export XLSX - Auto size of columns - colonne " + currentColumn.ToString();

                    // With n = 50 and 1000 rows the widths come from rows 3 to 52; when the table
                    // has n rows or fewer, all its rows are used.
                    if (_ExportAutoFitRows == -1 || RowCount <= _ExportAutoFitRows)
                    {
                        p_WorkSheet.Cell(1, currentColumn).WorksheetColumn().AdjustToContents(OffsetLigne, LigneExportMax);
                    }
                    else
                    {
                        p_WorkSheet.Cell(1, currentColumn).WorksheetColumn().AdjustToContents(OffsetLigne, LigneExportMax2);
                    }

                    // Fitted widths are capped at _ExportMaxColumnWidth (100), so a long text cell
                    // cannot make its column overly wide.
                    if (p_WorkSheet.Cell(1, currentColumn).WorksheetColumn().Width > _ExportMaxColumnWidth)
                    {
                        p_WorkSheet.Cell(1, currentColumn).WorksheetColumn().Width = _ExportMaxColumnWidth;
                    }
                }
            }
            #endregion Auto size of columns

            oRng = null;

            return true;
        }




        #endregion Export/Excel


        #region Export/Csv

        /// <summary>
        /// Ecriture du contenu de la liste dans le flux CSV.
        /// </summary>
        /// <param name="p_CsvWriter"></param>
        /// <returns>False si le traitement a été annulé.</returns>
        private bool WriteInExportCsv(claCsvStreamWriter p_CsvWriter)
        {
            // Writes the optional header line, then for each row a new line followed by one value
            // per exported column, reporting progress every 100 rows the same way as the XLSX
            // export.
            int RowCount = 0;
            int currentColumn = 0;
            int LocalStepvalue = 0;
            object CellValue = null;
            string msgAvancement = null;

            List<IvswDataGridColumn> columns = GetOrdoneddShowedColumns();

            _ExportCurrentStep = "Export CSV - Export des entetes de colonnes.";

            RowCount = this.Items.Count;

            // The headers are written with the same column list and order as the data, so each
            // header sits above its values.
            if (_ExportColumnHeaders == true)
            {
                foreach (IvswDataGridColumn dc in columns)
                {
                    p_CsvWriter.AddValue(dc.HeaderText);
                }
            }

            _ExportCurrentStep = "Export CSV - Export des ligne de données.";

            for (int RowLocal = 0; RowLocal < RowCount; RowLocal++)
            {
                if ((RowLocal % 100) == 0)
                {
                    // Same progress formula as the XLSX export: 10% plus up to 80% in proportion
                    // to the rows done, for example 42% at row 100 of 250.
                    LocalStepvalue = Convert.ToInt32((10 + (Math.Floor(((double)RowLocal / (double)RowCount) * 80))));

                    msgAvancement = _ExportLinesStepMessage.Replace("#1", (RowLocal + 1).ToString());
                    msgAvancement = msgAvancement.Replace("#2", Math.Min(RowLocal + 100, RowCount).ToString());

                    if (ProcessStepLever(LocalStepvalue, msgAvancement) == false)
                    {
                        // A cancel stops the writing; ExportCSV then returns true without raising
                        // the 95% step.
                        return false;
                    }
                }

                // A new line is started before each data row, so the rows follow the header values
                // instead of joining them.
                p_CsvWriter.NewLine();

                currentColumn = 0;
                foreach (IvswDataGridColumn dc in columns)
                {
                    currentColumn++;

                    // Values come through the same GetCellContent path as the XLSX export, so
                    // columns format them identically; the text flag is discarded here.
                    CellValue = GetCellContent(RowLocal, currentColumn, dc);

                    p_CsvWriter.AddValue(CellValue);
                }
            }

            return true;
        }

        /// <summary>
        /// Export du contenu de la liste en CSV (séparateur p_Separator, ";" par défaut), en Unicode
        /// pour les formats "csv_unicode" et "csv_avec_format_unicode", sinon dans le codage Windows du poste.
        /// </summary>
        public bool ExportCSV(string p_Path, string p_Format, string p_Separator = ";")
        {
            // Cleared so that a value left by an earlier failed export does not show after this
            // one.
            ErrorMsg = "";

            if (ProcessStepLever(5, _ExportStartStepMessage) == false)
            {
                // A cancel at the start returns true and the writer is never created.
                return true;
            }

            try
            {
                _ExportCurrentStep = "Ecriture du fichier CSV";
                // The choice depends only on the format's ending: "csv_unicode" gives UTF-16
                // (Encoding.Unicode), any format not ending with "unicode" gives Encoding.Default.
                var encoding = p_Format.EndsWith("unicode") ? System.Text.Encoding.Unicode : System.Text.Encoding.Default;

                // The using block disposes the writer even when the row loop cancels or throws.
                using (var writer = new claCsvStreamWriter(p_Path, p_Separator, false, encoding))
                {
                    if (WriteInExportCsv(writer) == false)
                    {
                        // A cancel during the rows returns true; the return leaves the using
                        // block, which disposes the writer.
                        return true;
                    }
                }

                // The result is not checked because the file is already written, so a cancel here
                // has no effect.
                ProcessStepLever(95, _ExportWriteStepMessage);
            }
            catch (Exception ex)
            {
                // The stage in _ExportCurrentStep, after GetCellContent naming the row, column and
                // field, is put before the exception message.
                ErrorMsg = _ExportCurrentStep + Environment.NewLine + ex.Message;
                return false;
            }

            return true;
        }

        #endregion Export/Csv

        #region Export/VMC

        /// <summary>
        /// Export des lignes de la liste au format VMC.
        /// </summary>
        /// <returns></returns>
        public List<string> ExportVMCData()
        {

            // Builds one string per grid row: each exported cell is turned into text by its column
            // type, prefixed with its length by StringToBinary, and the results are joined with no
            // separator.
            List<string> ListeRetour = new List<string>();

            string CellString = null;
            string LineString = null;
            int CountLine = 0;
            DateTime vDateLocal = new DateTime();
            object CellValue = null;
            int currentColumn;



            CountLine = this.Items.Count;

            // Same column list and order as ExportVMCColumns, so header i describes field i of
            // every line.
            List<IvswDataGridColumn> columns = GetOrdoneddShowedColumns();

            for (int RowLocal = 0; RowLocal < CountLine; RowLocal++)
            {
                LineString = "";
                currentColumn = 0;
                foreach (IvswDataGridColumn dc in columns)
                {
                    currentColumn++;

                    CellValue = GetCellContent(RowLocal, currentColumn, dc);
                    CellString = "";

                    // A DBNull still present after GetCellContent becomes an empty field.
                    if (Convert.IsDBNull(CellValue) == true)
                    {
                        CellString = "";
                    }
                    else
                    {
                        // Exact type tests, so a class derived from a column type falls through to
                        // the next branch instead of matching this one.
                        if (dc.GetType() == typeof(vswDataGridTextColumn))
                        {
                            try
                            {
                                switch (((vswDataGridTextColumn)dc).ColumnType)
                                {
                                    case eVswDataType.String:
                                    case eVswDataType.Text:
                                        CellString = CellValue.ToString();
                                        break;
                                    // Whole numbers without grouping or decimals; a value that
                                    // Convert.ToInt32 cannot handle lands in the catch and gives
                                    // an empty field.
                                    case eVswDataType.Integer:
                                        Int32 vInt32Local = Convert.ToInt32(CellValue);
                                        CellString = vInt32Local.ToString("0");
                                        break;
                                    case eVswDataType.Decimal:
                                        Double vDoubleLocal = Convert.ToDouble(CellValue);
                                        // The pattern has DecimalDigits zeros after the point and
                                        // uses the invariant culture, so with 2 digits 3.14159
                                        // becomes "3.14", always with '.' as separator.
                                        CellString = vDoubleLocal.ToString("0." + new string('0', ((vswDataGridTextColumn)dc).DecimalDigits), CultureInfo.InvariantCulture);
                                        break;
                                    case eVswDataType.Pourcent:
                                        // Stored values are divided by 100 and written with two
                                        // decimals in the invariant culture, so 45 becomes "0.45".
                                        Double vDoubleLocalPourcentage = Convert.ToDouble(CellValue) / 100;
                                        CellString = vDoubleLocalPourcentage.ToString("F2", CultureInfo.InvariantCulture);
                                        break;
                                    default:
                                        CellString = CellValue.ToString();
                                        break;
                                }
                            }
                            catch
                            {
                                CellString = "";
                            }
                        }
                        else
                        {
                            if (dc.GetType() == typeof(vswDataGridDateTimeColumn))
                            {
                                try
                                {
                                    if (CellValue is DateTime)
                                    {
                                        vDateLocal = (DateTime)CellValue;
                                    }
                                    else
                                    {
                                        vDateLocal = Convert.ToDateTime(CellValue);
                                    }

                                    // A date equal to the column's MinDate is written as an empty
                                    // field rather than as a real date.
                                    if (vDateLocal == ((vswDataGridDateTimeColumn)dc).MinDate)
                                    {
                                        CellString = "";
                                    }
                                    else
                                    {
                                        // Eight digits, year then month then day, with no
                                        // separators.
                                        CellString = vDateLocal.ToString("yyyyMMdd");
                                    }
                                }
                                catch
                                {
                                    CellString = "";
                                }
                            }
                            else
                            {

                                if (dc.GetType() == typeof(vswDataGridCheckBoxColumn))
                                {
                                    try
                                    {
                                        // Checkbox values become "1" for true and "0" for false;
                                        // values Convert.ToBoolean rejects give an empty field.
                                        var vBoolValue = Convert.ToBoolean(CellValue);
                                        var vBoolValueInt = vBoolValue ? 1 : 0;

                                        CellString = vBoolValueInt.ToString();
                                    }
                                    catch
                                    {
                                        CellString = "";
                                    }
                                }



                            }
                        }
                    }

                    // Each field carries its length before its text, so a reader can split the
                    // line without a separator even when the values contain any character.
                    LineString += StringToBinary(CellString);
                }
                ListeRetour.Add(LineString);
            }




            return ListeRetour;
        }




        /// <summary>
        /// Titres des colonnes exportées au format VMC, dans l'ordre des données.
        /// </summary>
        public List<string> ExportVMCColumns()
        {
            // Headers come from the same column list and order as the data lines of ExportVMCData.
            return GetOrdoneddShowedColumns().Select(c => c.HeaderText).ToList();
        }

        #endregion Export/VMC

        #region Export Helper

        /// <summary>
        /// Préfixe la chaine par sa longueur.
        /// </summary>
        /// <param name="p_Texte"></param>
        /// <returns></returns>
        private string StringToBinary(string p_Texte)
        {
            // The prefix describes the text's length in characters.
            uint length32 = (uint)(p_Texte.Length);
            string ret = null;

            if (length32 > 255)
            {
                // Longer texts get this fixed prefix followed by the length in at least two
                // uppercase hex digits, for example "12C" for 300 characters.
                ret = "\\x02\\x" + length32.ToString("X2");
            }
            else
            {
                // Up to 255 characters, the prefix is exactly two hex digits: 5 gives "05", 200
                // gives "C8"; the caller keeps the length below 256, so DecToBin does not throw on
                // this path.
                ret = DecToBin(length32, 2);
            }

            ret += p_Texte;
            return ret;
        }


        /// <summary>
        /// Conversion hexadécimale sur p_NbChiffres caractères.
        /// </summary>
        /// <param name="p_Nombre"></param>
        /// <param name="p_NbChiffres"></param>
        /// <returns></returns>
        private string DecToBin(uint p_Nombre, byte p_NbChiffres)
        {
            // The limit is 16 raised to the digit count, so with 2 digits any value of 256 or more
            // throws instead of producing a longer prefix.
            if (p_Nombre >= Math.Pow(16, p_NbChiffres))
            {
                throw new Exception("DecToBin ne fonctionne pas avec ce nombre :" + p_Nombre.ToString() + ".");
            }
            // Uppercase hex padded on the left with zeros: 10 on 2 digits gives "0A".
            return p_Nombre.ToString("X").PadLeft(p_NbChiffres, '0');
        }

        private List<IvswDataGridColumn> GetOrdoneddShowedColumns()
        {
            // Only IvswDataGridColumn columns that are visible, have a width above 0 and are
            // flagged for export are kept, ordered by DisplayIndex, so the export follows the
            // column order the user sees after any reordering.
            return Columns.OfType<IvswDataGridColumn>()
                .Where(
                dc1 => dc1.Visibility == System.Windows.Visibility.Visible && dc1.ActualWidth > 0 && dc1.ExportVisible
                ).OrderBy(o => o.DisplayIndex).ToList();
        }

        private object GetCellContent(int p_Row, int p_CurrentColumn, IvswDataGridColumn p_Column)
        {
            bool ExportIsText = false;

            // For callers that do not need to know whether the value must be kept as text.
            return GetCellContent(p_Row, p_CurrentColumn, p_Column, out ExportIsText);
        }

        private object GetCellContent(int p_Row, int p_CurrentColumn, IvswDataGridColumn p_Column, out bool p_OutIsExportText)
        {
            object CellValue = null;
            p_OutIsExportText = false;

            // Row, column and field are recorded first, so an exception raised during this cell's
            // formatting is reported with its position.
            _ExportCurrentStep = "Export - ligne=" + p_Row.ToString() + " colonne=" + p_CurrentColumn.ToString() + " champ=" + p_Column.FieldName + ".";

            CellValue = GetCelValueFromDatasource(p_Row, p_Column.FieldName);


            // DBNull becomes an empty string before the column's own conversion sees it.
            if (Convert.IsDBNull(CellValue) == true)
            {
                CellValue = "";
            }

            // Each column type applies its own export conversion; columns of other types pass the
            // raw field value through.
            if (p_Column.GetType() == typeof(vswDataGridTextColumn))
            {
                CellValue = ((vswDataGridTextColumn)p_Column).GetValeur_Export(CellValue, out p_OutIsExportText);
            }
            else
            {
                if (p_Column.GetType() == typeof(vswDataGridDateTimeColumn))
                {
                    vswDataGridDateTimeColumn dc_localdate = p_Column as vswDataGridDateTimeColumn;
                    if (dc_localdate != null)
                    {
                        // Calendar start or end columns that name an all-day field read that field
                        // from the same row, so their conversion can take it into account;
                        // otherwise false is passed.
                        if ((dc_localdate.IsCalendarStart == true ||
                            dc_localdate.IsCalendarEnd == true) &&
                            string.IsNullOrWhiteSpace(dc_localdate.AllDayColumn) == false)
                        { 
                            var allDayValue = GetCelValueFromDatasource(p_Row, dc_localdate.AllDayColumn);
                            CellValue = dc_localdate.GetValeur_Export(CellValue, allDayValue, out p_OutIsExportText);
                        }
                        else
                        {
                            CellValue = dc_localdate.GetValeur_Export(CellValue, false, out p_OutIsExportText);
                        }
                    }
                }
                else
                {
                    if (p_Column.GetType() == typeof(vswDataGridCheckBoxColumn))
                    {
                        CellValue = ((vswDataGridCheckBoxColumn)p_Column).GetValeur_Export(CellValue);
                    }

                }
            }

            try
            {
                // The cell's text is appended for error messages; a null value makes ToString
                // throw, which the catch turns into a fixed suffix so the export goes on.
                _ExportCurrentStep = _ExportCurrentStep + @" Export/CellContent=" + CellValue.ToString() + @".";
            }
            catch
            {
                _ExportCurrentStep += @" Damn container";
            }


            return CellValue;
        }



        private object GetCelValueFromDatasource(int p_row, string p_FieldName)
        {
            try
            {
                // Items[p_row] is the item at that position in the displayed view, so the row
                // index follows the current sort and filter.
                DataRowView currentView = Items[p_row] as DataRowView;

                if (currentView == null)
                {
                    // Items that are not DataRowView give null, which GetCellContent passes on to
                    // the column's conversion.
                    return null;
                }

                // Try catch for bad field name in vswDataGridTextColumn="ExportText"
                return currentView.Row[p_FieldName];
            }
            catch
            {
                // Any failure while reading, such as a field name missing from the table, becomes
                // DBNull, which GetCellContent then turns into an empty string.
                return DBNull.Value;
            }

        }





        #endregion Export Helper

        #endregion Méthodes publiques

    }
}
