/*
 * Handles the filter controls in vswDataGrid column headers, turning typing, check box clicks,
 * focus changes and Enter into FilterChanged or FullSelectionChanged raises on the grid found by
 * walking up from the sender. Every text path goes through SearchTextBox_TextChanged, which raises
 * only when the text differs from the value field. GotFocus therefore records the text first, so
 * that leaving the box or pressing Enter without an edit raises nothing. Clicking the search icon
 * puts a text or date column into filter editing, and losing focus takes it out again. All search
 * text boxes using these handlers share the one value field.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace CalreVo.Wpf
{
    public partial class vswDataGridStyles : ResourceDictionary
    {
        /// <summary>
        /// Last text seen by a search box, compared in SearchTextBox_TextChanged so that an
        /// unchanged filter raises no event.
        /// </summary>
        string value = "";

        public vswDataGridStyles()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Flush helper: if the text differs from value, it stores the new text and raises
        /// FilterChanged on the enclosing grid, if one exists. For example, with value "ab", text
        /// "ab" raises nothing, while text "abc" raises once and stores "abc".
        /// </summary>
        private void SearchTextBox_TextChanged(object sender)
        {
            if (sender is TextBox tb)
            {
                if (tb.Text != value)
                {
                    value = tb.Text;

                    if (WpfHelper.FindParent<vswDataGrid>(sender as DependencyObject) is vswDataGrid dg)
                    {
                        dg.Raise_FilterChanged(new EventArgs());
                    }
                }
            }
        }

        private void SearchCheckBox_Click(object sender)
        {
            if (sender is CheckBox cb)
            {
                vswDataGrid dg = WpfHelper.FindParent<vswDataGrid>(sender as DependencyObject);

                // Without an enclosing grid there is nothing to notify.
                if (dg == null)
                    return;

                DataGridColumnHeader header = WpfHelper.FindParent<DataGridColumnHeader>(sender as DependencyObject);

                if (header != null)
                {
                    if (header.Column is vswDataGridCheckBoxColumn col)
                    {
                        // A select column's box toggles the selection of all rows; any other check
                        // box column treats its box as a filter.
                        if (col.IsSelectColumn)
                            dg.Raise_FullSelectionChanged(new EventArgs());
                        else
                            dg.Raise_FilterChanged(new EventArgs());
                    }
                }
            }
        }

        private void SearchIconGrid_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (WpfHelper.FindParent<DataGridColumnHeader>(sender as DependencyObject) is DataGridColumnHeader dgrCellHeader)
            {
                if (dgrCellHeader.Column is vswDataGridTextColumn col)
                {
                    col.FilterEditing = true;
                }
                else
                {
                    if (dgrCellHeader.Column is vswDataGridDateTimeColumn col2)
                    {
                        col2.FilterEditing = true;
                    }
                    else
                    {
                        // For columns other than text or date columns, the mouse press is marked
                        // handled.
                        e.Handled = true;
                    }
                }
            }
        }

        private void FilterToolTip_PropertyChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // Focuses the text box when the watched boolean property turns true.
            if ((bool)e.NewValue)
            {
                (sender as TextBox).Focus();
            }
        }

        private void SearchTextBox_GotFocus(object sender, RoutedEventArgs e)
        {
            if (sender is TextBox tb)
            {
                // Sets the baseline, so that leaving the box without edits raises no filter
                // change.
                value = tb.Text;
            }
        }

        private void SearchTextBox_LostFocus(object sender, RoutedEventArgs e)
        {
            if (WpfHelper.FindParent<DataGridColumnHeader>(sender as DependencyObject) is DataGridColumnHeader dgrCellHeader)
            {
                if (dgrCellHeader.Column is vswDataGridTextColumn col)
                {
                    // Ends filter editing and then flushes the text; the return skips the date
                    // column check.
                    col.FilterEditing = false;
                    SearchTextBox_TextChanged(sender);
                    return;
                }

                if (dgrCellHeader.Column is vswDataGridDateTimeColumn col2)
                {
                    col2.FilterEditing = false;
                    SearchTextBox_TextChanged(sender);
                    return;
                }
            }
        }

        private void SearchTextBox_KeyDown(object sender, KeyEventArgs e)
        {
            // Enter flushes the filter, then moves focus to the grid; the key is marked handled
            // only when a grid was found.
            if (e.Key == Key.Enter)
            {
                SearchTextBox_TextChanged(sender);

                vswDataGrid dg = null;

                if ((dg = WpfHelper.FindParent<vswDataGrid>(sender as DependencyObject)) != null)
                {
                    dg.Focus();

                    e.Handled = true;
                }
            }
        }

        private void SearchTextBox_TextChanged_1(object sender, TextChangedEventArgs e)
        {
            if (WpfHelper.FindParent<DataGridColumnHeader>(sender as DependencyObject) is DataGridColumnHeader dgrCellHeader)
            {
                if (dgrCellHeader.Column is vswDataGridTextColumn col)
                {
                    // Only string columns filter on every keystroke; other column types wait for
                    // Enter or for focus loss.
                    if (col.ColumnType == eVswDataType.String)
                    {
                        SearchTextBox_TextChanged(sender);
                    }
                }
            }
        }

        private void CheckSearchIconGrid_MouseDown(object sender, RoutedEventArgs e)
        {
            if (WpfHelper.FindParent<DataGridColumnHeader>(sender as DependencyObject) is DataGridColumnHeader dgrCellHeader)
            {
                if (dgrCellHeader.Column is vswDataGridCheckBoxColumn col)
                {
                    if (col.IsSelectColumn)
                    {
                        CheckBox cb = sender as CheckBox;

                        // This local shadows the field.
                        bool? value = cb.IsChecked;
                        // A checked or unchecked box becomes checked, and an indeterminate one
                        // becomes unchecked: true gives true, false gives true, null gives false.
                        cb.IsChecked = value == true || value == false ? true : false;

                        e.Handled = true;
                    }
                }
            }
        }

        private void CheckSearchIconGrid_MouseLeave(object sender, RoutedEventArgs e)
        {
            if (WpfHelper.FindParent<DataGridColumnHeader>(sender as DependencyObject) is DataGridColumnHeader dgrCellHeader)
            {
                if (dgrCellHeader.Column is vswDataGridCheckBoxColumn)
                {
                    // Leaving the check box reuses the click logic, which raises a selection or
                    // filter change for the column.
                    SearchCheckBox_Click(sender);
                }
            }
        }
    }
}
