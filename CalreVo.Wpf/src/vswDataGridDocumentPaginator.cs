/*
 * Splits a vswDataGrid's rows into printable pages, each a StackPanel built on demand with the
 * title, a bold header row and a run of data rows. The constructor takes the visible,
 * non-zero-width columns in display order once and fixes the rows per page from the page height,
 * so setting PageSize later changes neither the row count nor PageCount. GetPage scales the column
 * widths to the printable width and lays out the panel itself.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;

namespace CalreVo.Wpf
{
    /// <summary>
    /// Pages of a vswDataGrid for printing: the title, then the shown columns' headers and the grid's
    /// rows, as many rows a page as fit between the margins. Column widths follow the grid's.
    /// </summary>
    public class vswDataGridDocumentPaginator : DocumentPaginator
    {
        private const double RowHeight = 20;
        private const double TitleHeight = 30;

        private readonly vswDataGrid _Grid;
        private readonly string _Title;
        private readonly Thickness _Margins;
        private readonly List<IvswDataGridColumn> _Columns;
        private readonly int _RowsPerPage;
        private Size _PageSize;

        public vswDataGridDocumentPaginator(vswDataGrid p_Grid, string p_Title, Size p_PageSize, Thickness p_Margins)
        {
            _Grid = p_Grid;
            _Title = p_Title;
            _PageSize = p_PageSize;
            _Margins = p_Margins;
            _Columns = p_Grid.Columns.OfType<IvswDataGridColumn>()
                .Where(c => c.Visibility == Visibility.Visible && c.ActualWidth > 0)
                .OrderBy(c => c.DisplayIndex).ToList();
            // The title and the header row are taken off the printable height, e.g. 1100 high with
            // 50 margins gives 1100-100-30-20 = 950, so 47 rows.
            double rowsHeight = p_PageSize.Height - p_Margins.Top - p_Margins.Bottom - TitleHeight - RowHeight;
            // At least one row a page even when the margins leave no room, which also keeps
            // PageCount from dividing by zero.
            _RowsPerPage = Math.Max(1, (int)(rowsHeight / RowHeight));
        }

        /// <summary>Style of the border drawn behind every other row.</summary>
        public Style AlternatingRowBorderStyle { get; set; }

        public override bool IsPageCountValid => true;

        /// <summary>
        /// Rounds up, e.g. 100 items at 47 a page gives 146/47 = 3 pages; an empty grid still gets
        /// one page with title and header.
        /// </summary>
        public override int PageCount => Math.Max(1, (_Grid.Items.Count + _RowsPerPage - 1) / _RowsPerPage);

        public override Size PageSize
        {
            get { return _PageSize; }
            set { _PageSize = value; }
        }

        public override IDocumentPaginatorSource Source => null;

        public override DocumentPage GetPage(int pageNumber)
        {
            double width = _PageSize.Width - _Margins.Left - _Margins.Right;
            double totalWidth = _Columns.Sum(c => c.ActualWidth);
            // Keeps the grid's proportions, e.g. columns of 100 and 300 on an 800 wide page become
            // 200 and 600; with no columns the total is 0.
            var widths = _Columns.Select(c => totalWidth > 0 ? c.ActualWidth * width / totalWidth : 0).ToList();

            var page = new StackPanel { Margin = _Margins, Width = _PageSize.Width };
            page.Children.Add(new TextBlock { Text = _Title, FontSize = 16, FontWeight = FontWeights.Bold, Height = TitleHeight });
            page.Children.Add(MakeRow(_Columns.Select(c => c.HeaderText), widths, FontWeights.Bold, null));

            int first = pageNumber * _RowsPerPage;
            for (int index = first; index < Math.Min(first + _RowsPerPage, _Grid.Items.Count); index++)
            {
                var row = _Grid.Items[index] as DataRowView;
                // Items that are not DataRowView, and fields missing from the row's table, print
                // as empty text.
                var texts = _Columns.Select(c => row == null || !row.Row.Table.Columns.Contains(c.FieldName) ? "" : Convert.ToString(row.Row[c.FieldName]));
                // Alternation counts from the page's first row, so every page starts unstyled.
                page.Children.Add(MakeRow(texts, widths, FontWeights.Normal, (index - first) % 2 == 1 ? AlternatingRowBorderStyle : null));
            }

            var size = _PageSize;
            // The panel is never shown in a window, so its layout must be run here or it would
            // print with no size.
            page.Measure(size);
            page.Arrange(new Rect(size));
            page.UpdateLayout();
            return new DocumentPage(page, size, new Rect(size), new Rect(_Margins.Left, _Margins.Top, width, size.Height - _Margins.Top - _Margins.Bottom));
        }

        private static Border MakeRow(IEnumerable<string> p_Texts, List<double> p_Widths, FontWeight p_Weight, Style p_Style)
        {
            var line = new StackPanel { Orientation = Orientation.Horizontal, Height = RowHeight };
            int column = 0;
            // Widths are taken by position, so there must be at least as many widths as texts.
            foreach (string text in p_Texts)
                line.Children.Add(new TextBlock { Text = text, Width = p_Widths[column++], FontWeight = p_Weight, TextTrimming = TextTrimming.CharacterEllipsis });
            return new Border { Child = line, Style = p_Style };
        }
    }
}
