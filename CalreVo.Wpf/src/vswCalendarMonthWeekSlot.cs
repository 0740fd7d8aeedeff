/*
 * Lays out one week row of a month calendar view as a WPF panel. The row holds a week-number
 * header on the left, one day box per displayed day, one item per event overlapping the week, and
 * one overlay box per day. Charger builds these children in a fixed order from the owning month
 * view's calendar, while Refresh rebuilds only the items and overlays. Set_Item_Allocations gives
 * each item a vertical row so that items covering the same days never share one. ArrangeOverride
 * turns each item's start index, end index and row into a rectangle, and the month view's handlers
 * are detached by Decharger.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Globalization;
using System.Windows.Threading;

using MahApps.Metro.IconPacks;

using CalreVo.Kernel;

namespace CalreVo.Wpf
{
    public class vswCalendarMonthWeekSlot : Panel
    {
        /// <summary>
        /// Set to midnight of the date passed to Charger. _week_end is that date plus NbDays days
        /// minus one minute, so a Monday 00:00 start with seven days ends on Sunday at 23:59.
        /// </summary>
        DateTime _week_start;
        DateTime _week_end;


        /// <summary>
        /// Position of this row among the view's weeks, set by SetWeekIndex; it stays -1 until
        /// then.
        /// </summary>
        int _week_index = -1;


        /// <summary>
        /// Row-occupancy grid built by Set_Item_Allocations: one list per day, each holding the
        /// same number of row slots.
        /// </summary>
        List<List<Week_Slot_Column>> _week_slot_columns;
        List<vswCalendarMonthDay> _day_boxes;
        List<vswCalendarMonthOverlayBox> _overlay_boxes;
        List<vswCalendarMonthItem> _items;
        vswCalendarMonthItem _creating_item = null;


        vswCalendarMonthView _month_view;



        #region class Week_Slot_Column
        /// <summary>
        /// Classe représentant les colones des weeks slots qui permettent de déterminer le nombre de events en aller-retour d'un slot.
        /// Dans les cas ou des events en ver et en all-day se superposent.
        /// </summary>
        private class Week_Slot_Column
        {
            /// <summary>
            /// Row number of this slot, equal to its position in every day's list.
            /// </summary>
            private int _index;
            /// <summary>
            /// Id of the event occupying this slot on this day; 0 means free, which is what
            /// Get_Avaibility looks for.
            /// </summary>
            private int _id_event;

            public int Index
            {
                get { return _index; }
                set { _index = value; }
            }
            public int Id_Event
            {
                get { return _id_event; }
                set { _id_event = value; }
            }

            public Week_Slot_Column(int p_Index)
            {
                Index = p_Index;
            }
        }

        #endregion




        #region Constructeur

        /// <summary>
        /// The owning view supplies NbDays, RowHeaderWidth, the calendar and every handler the
        /// children are wired to, so it must be set before Charger runs.
        /// </summary>
        public vswCalendarMonthWeekSlot(vswCalendarMonthView p_MonthView)
        {

            _month_view = p_MonthView;

            Items = new List<vswCalendarMonthItem>();
            DayBoxes = new List<vswCalendarMonthDay>();
            OverlayBoxes = new List<vswCalendarMonthOverlayBox>();

            #region Layout
            Background = Brushes.White;

            #endregion
        }


        #endregion

        #region Propriétés

        public List<vswCalendarMonthDay> DayBoxes
        {
            get { return _day_boxes; }
            set { _day_boxes = value; }
        }

        public List<vswCalendarMonthOverlayBox> OverlayBoxes
        {
            get { return _overlay_boxes; }
            set { _overlay_boxes = value; }
        }

        public List<vswCalendarMonthItem> Items
        {
            get { return _items; }
            set { _items = value; }
        }

        public vswCalendarMonthItem CreatingItem
        {
            get { return _creating_item; }
            set { _creating_item = value; }
        }
        public vswCalendarMonthView oMonthView
        {
            get { return _month_view; }
            set { _month_view = value; }
        }

        public DateTime WeekStartDate
        {
            get { return _week_start; }
        }
        public DateTime WeekEndDate
        {
            get { return _week_end; }
        }
        #endregion








        #region Override


        /// <summary>
        /// Every child is measured with unlimited space, yet the panel reports a zero desired size;
        /// the size it works with is the one handed to ArrangeOverride.
        /// </summary>
        protected override Size MeasureOverride(Size p_availableSize)
        {
            Size size = new Size(
                              double.PositiveInfinity,
                              double.PositiveInfinity);

            foreach (UIElement child in Children)
                child.Measure(size);

            return new Size();
        }


        protected override Size ArrangeOverride(Size p_finalSize)
        {
            double day_width = 0;
            // Top offset of the first item row, leaving room above the items; each row below it is
            // 30 high.
            double item_height = 26;




            // Taille des boxes
            day_width = ((p_finalSize.Width - oMonthView.RowHeaderWidth) / (double)oMonthView.NbDays);


            #region Week Col
            double x = 0.0;
            double y = 0.0;
            double width = oMonthView.RowHeaderWidth;
            double height = p_finalSize.Height;

            // First() needs the header added by Create_Elements_Weeknumber, so arranging before
            // Charger throws.
            Children.OfType<vswCalendarMonthRowHeader>().First().Arrange(new Rect(x, y, width, height));
            #endregion


            #region DayBox

            int i = -1;
            // Day boxes sit in Children in the same order as in DayBoxes, so i addresses the same
            // box in both.
            foreach (vswCalendarMonthDay childBox in Children.OfType<vswCalendarMonthDay>())
            {
                i++;


                x = oMonthView.RowHeaderWidth + day_width * i;
                y = 0;
                width = day_width;
                height = p_finalSize.Height;

                childBox.Arrange(new Rect(x, y, width, height));

                // Arrows are reset on every pass and set again only by the item loop below, so
                // this loop must run first. ActualLeft and ActualRight are read by the item loop
                // and by GetDateAtPosition.
                DayBoxes[i].ArrowVisible = false;
                DayBoxes[i].ActualLeft = x;
                DayBoxes[i].ActualRight = x + day_width;
            }


            #endregion


            #region Items

            
            foreach (UIElement child in Children.OfType<vswCalendarMonthItem>())
            {

                vswCalendarMonthItem item = (vswCalendarMonthItem)child;

                x = DayBoxes[item.StartDayIndex].ActualLeft;
                // Row 0 sits at y 26; row 2 sits at 26 + 60 = 86 and ends at 116, so in a 110-high
                // panel it is collapsed.
                y = item_height + 30 * item.DisplayRowIndex;
                // An item from index 1 to 3 at 100 per day is 300 wide.
                width = (item.EndDayIndex - item.StartDayIndex + 1) * day_width;
                height = 30;

                item.MaxWidth = width;

                item.Arrange(new Rect(x, y, width, height));


                if ((y + height) > p_finalSize.Height)
                {
                    item.Visibility = Visibility.Collapsed;
                    // The start day of a hidden item shows an arrow.
                    DayBoxes[item.StartDayIndex].ArrowVisible = true;
                }
                else
                {
                    item.Visibility = Visibility.Visible;
                }
            }

            #endregion

            #region Overlay Box

            i = -1;
            foreach (vswCalendarMonthOverlayBox ob in Children.OfType<vswCalendarMonthOverlayBox>())
            {
                i++;

                // Each overlay box reaches 10 past both sides of its day and spans from 120 above
                // the panel top to 14 above its bottom. For a 110-high panel that gives y -120 and
                // height 216.
                x = oMonthView.RowHeaderWidth + day_width * i - 10;
                y = -120;
                height = p_finalSize.Height + 106;
                width = day_width + 20;

                ob.Arrange(new Rect(x, y, width, height));

                // The computed size is also stored on the box itself.
                OverlayBoxes[i].Height = height;
                OverlayBoxes[i].Width = width;
            }

            #endregion

            return p_finalSize;           // Returns the final Arranged size
        }



        #endregion

        #region Element







        #region Loaded

        /// <summary>
        /// Runs whenever an overlay box's visibility changes; when the box becomes hidden, it
        /// unloads its own items through Decharger_Items.
        /// </summary>
        private void oBox_Loaded(object p_sender, DependencyPropertyChangedEventArgs p_e)
        {
            if ((bool)p_e.NewValue != true)
            {
                (p_sender as vswCalendarMonthOverlayBox).Decharger_Items();
            }
        }



        #endregion

        #region Charger

        public void Charger(DateTime p_date_debut)
        {
            // Only the date part becomes the week start that every later step uses.
            _week_start = p_date_debut.Date;

            #region Clear
            // Header, days, items and overlays are all dropped, so calling Charger again replaces
            // the whole row.
            DayBoxes.Clear();
            Children.Clear();
            OverlayBoxes.Clear();
            Items.Clear();
            #endregion






            _week_end = p_date_debut.AddDays(oMonthView.NbDays).AddMinutes(-1);




            // The header is added first, then days and items. Overlays come last, so in Children
            // they follow the items and are drawn above them.
            Create_Elements_Weeknumber();

            Create_Elements_Day();




            Create_Elements_Event();

            // Allocation reads the start and end indexes set while the items are created, so it
            // must follow Create_Elements_Event.
            Set_Item_Allocations();

            Create_Elements_Overlay();
        }

        #endregion



        #region SetWeekIndex

        public void SetWeekIndex(int p_Index)
        {
            _week_index = p_Index;

            foreach (vswCalendarMonthDay day in DayBoxes)
            {
                // Only the first box of week 0 is marked as the view's first day, and only the box
                // at index NbDays - 1 in the last week as its last day. Every other box is
                // cleared, so calling this again resets stale flags.
                if (day.IndexOfWeek == 0)
                {
                    if (_week_index == 0)
                    {
                        day.IsFirstDayOfView = true;
                    }
                    else
                        day.IsFirstDayOfView = false;
                }
                else
                    day.IsFirstDayOfView = false;




                if (day.IndexOfWeek == oMonthView.NbDays - 1 && _week_index == oMonthView.NbWeeks - 1)
                {
                    day.IsLastDayOfView = true;
                }
                else
                    day.IsLastDayOfView = false;



                // Update lets each box redraw with the new flags.
                day.Update();
            }



        }

        #endregion



        #region Create Elements

        #region Create_Elements_Day

        private void Create_Elements_Day()
        {
            DateTime dt_val = _week_start;
            int day_index = -1;
            // Loops over NbDays calendar days. In work-week mode non-working days get no box,
            // while day_index counts only created boxes, so IndexOfWeek stays contiguous.
            for (int i = 0; i < oMonthView.NbDays; i++)
            {
                bool bIsWorkingDay = oMonthView.Calendar.WorkDays.Contains(dt_val.DayOfWeek);

                if (oMonthView.WorkWeekMode == false || bIsWorkingDay)
                {
                    vswCalendarMonthDay oDay = new vswCalendarMonthDay(this);

                    day_index++;

                    oDay.DayDate = dt_val;
                    oDay.DayNumber = dt_val.Day;

                    oDay.AllowDrop = true;
                    if (oMonthView.SelectedDates.Contains(dt_val))
                    {
                        oDay.IsSelected = true;
                    }

                    oDay.IsWorkingDay = bIsWorkingDay;
                    oDay.IndexOfWeek = day_index;


                    // Free_Elements_Day removes these handlers; removing a new delegate for the
                    // same target and method detaches the one added here.
                    oDay.SelectedChanged += new vswClickEventHandler(oMonthView.ev_MonthDay_SelectedChanged);
                    oDay.DoubleClick += new EventHandler(oMonthView.ev_MonthDay_DoubleClick);

                    oDay.Drop += new DragEventHandler(oMonthView.ev_MonthDay_Drop);




                    DayBoxes.Add(oDay);
                    Children.Add(oDay);
                }



                dt_val = dt_val.AddDays(1);
            }
        }

        #endregion

        #region Create_Elements_Weeknumber

        private void Create_Elements_Weeknumber()
        {
            vswCalendarMonthRowHeader oWeekNumber = new vswCalendarMonthRowHeader();
            oWeekNumber.Foreground = Brushes.Black;

            // Content is the upper-cased week text, a hyphen, then the week number of the week
            // start, computed with the calendar's week rule and first day of week.
            oWeekNumber.Content = string.Format("{0}-{1}", oMonthView.Calendar.WeekText.ToUpper(), DateTimeTools.GetWeekOfYear(_week_start, oMonthView.Calendar.WeekRule, oMonthView.Calendar.FirstDayOfWeek, true));

            Children.Add(oWeekNumber);


            // Copies the panel's brush, which the constructor sets to white.
            oWeekNumber.Background = Background;
        }

        #endregion

        #region Create_Elements_Event

        private void Create_Elements_Overlay()
        {
            DateTime dt_date = _week_start;
            int day_index = -1;
            // Uses the same skip rule as Create_Elements_Day, so overlay box i belongs to day box
            // i.
            for (int i = 0; i < oMonthView.NbDays; i++)
            {
                bool workingDay = oMonthView.Calendar.WorkDays.Contains(dt_date.DayOfWeek);

                if (oMonthView.WorkWeekMode == false || workingDay)
                {
                    vswCalendarMonthOverlayBox oOB = new vswCalendarMonthOverlayBox(this);

                    day_index++;


                    oOB.IndexOfWeek = day_index;
                    // The label shows the day's long date in the current culture.
                    oOB.lbl_day.Content = dt_date.ToLongDateString();
                    // Free_Elements_Overlay removes this handler again.
                    oOB.IsVisibleChanged += new System.Windows.DependencyPropertyChangedEventHandler(oBox_Loaded);


                    OverlayBoxes.Add(oOB);
                    Children.Add(oOB);
                }


                dt_date = dt_date.AddDays(1);
            }
        }

        private void Create_Elements_Event()
        {
            vswCalendarMonthItem box;
            // Each event the calendar finds between week start and end becomes one item, including
            // events that begin before the week or end after it.
            foreach (vswCalendarEvent dinCalendarEvent in oMonthView.Calendar.FindEventsBetween(_week_start, _week_end))
            {
                box = new vswCalendarMonthItem(this);
                box.Event = dinCalendarEvent;
                // Row 0 is a placeholder until Set_Item_Allocations assigns the real row.
                box.DisplayRowIndex = 0;


                this.Set_Overlay_Allocation(box);


                // The start time is prefixed only when the item begins on the event's own start
                // day and the event does not start at midnight. An event starting Tuesday at 14:30
                // reads "14:30 - Text" there, while a segment starting on a later week reads just
                // the text.
                box.txt_Title.Text = (box.StartDayDate == box.Event.StartDate.Date && box.Event.StartDate.Date != box.Event.StartDate) ? box.Event.StartDate.ToShortTimeString() + " - " + box.Event.Text : box.Event.Text;
                box.txt_Chip.Text = box.Event.ChipText;


                box.Definir_Couleurs();


                box.RightIcon = dinCalendarEvent.RightIcon;


                // Keeps the view's selected event highlighted after the row is rebuilt.
                if (oMonthView.Id_SelectedEvent == box.Event.id_Event)
                    box.IsSelected = true;



                // All five handlers wired here are removed again in Free_Elements_Event.
                box.SelectedChanged += new vswClickEventHandler(oMonthView.ev_MonthItem_SelectedChanged);
                box.Click += new vswClickEventHandler(oMonthView.ev_MonthItem_Click);
                box.RightClick += new vswClickEventHandler(oMonthView.ev_MonthItem_TooltipOpenRequest);
                box.TooltipCloseRequest += new EventHandler(oMonthView.ev_MonthItem_TooltipCloseRequest);

                box.DoubleClick += new EventHandler(oMonthView.ev_MonthItem_DoubleClick);





                Items.Add(box);
                Children.Add(box);
            }
        }


        #endregion






        #endregion


        #region Free Elements


        /// <summary>
        /// Doit décharger les evenements manuellement!
        /// </summary>
        public void Refresh()
        {
            // Only overlays and items are rebuilt; the header and day boxes keep their selection
            // and handlers. Overlays are removed before items and added back after them, so they
            // stay above the items in Children.
            Free_Elements_Overlay();

            foreach (vswCalendarMonthOverlayBox ob in OverlayBoxes)
            {
                Children.Remove(ob);
            }

            OverlayBoxes.Clear();

            Free_Elements_Event();

            foreach (vswCalendarMonthItem item in Items)
            {
                Children.Remove(item);
            }

            Items.Clear();



            Create_Elements_Event();
            Set_Item_Allocations();
            Create_Elements_Overlay();
        }


        /// <summary>
        /// Detaches the week from the view's handlers before the view drops it.
        /// </summary>
        public void Decharger()
        {
            // Children stay in place; only the month view's handlers are removed, overlays first,
            // then items, then days.
            Free_Elements_Overlay();
            Free_Elements_Event();
            Free_Elements_Day();
        }

        #region Day

        private void Free_Elements_Day()
        {
            // ToList takes a snapshot of the day boxes in Children before the loop.
            foreach (vswCalendarMonthDay childBox in Children.OfType<vswCalendarMonthDay>().ToList())
            {
                try
                {
                    childBox.SelectedChanged -= new vswClickEventHandler(oMonthView.ev_MonthDay_SelectedChanged);

                    childBox.DoubleClick -= new EventHandler(oMonthView.ev_MonthDay_DoubleClick);

                    childBox.Drop -= new DragEventHandler(oMonthView.ev_MonthDay_Drop);
                }
                catch
                {

                }
            }
        }

        #endregion

        #region Overlay

        private void Free_Elements_Overlay()
        {
            foreach (vswCalendarMonthOverlayBox ob in OverlayBoxes)
            {
                try
                {
                    ob.IsVisibleChanged -= new System.Windows.DependencyPropertyChangedEventHandler(oBox_Loaded);
                }
                catch
                {

                }
            }
        }

        #endregion




        #region ShowAddButton

        public void ShowAddButton(DateTime p_date)
        {
            // When the calendar is locked, loading or read-only, or has the add button turned off,
            // every day's button is hidden.
            if (oMonthView.Calendar.IsLocked || oMonthView.Calendar.IsLoading || oMonthView.Calendar.IsReadOnly ||
                oMonthView.Calendar.AddButtonVisible == false)
            {
                foreach (vswCalendarMonthDay childBox in DayBoxes)
                    childBox.AddButtonVisible = false;
            }
            else
            {
                // Otherwise only the box whose DayDate equals p_date shows it. DayDate is at
                // midnight, so p_date must be too, and a date outside the week hides all buttons.
                foreach (vswCalendarMonthDay childBox in DayBoxes)
                    childBox.AddButtonVisible = (childBox.DayDate == p_date);
            }
        }

        #endregion


        #region GetDayAt/Between

        /// <summary>
        /// The first box whose right edge lies past the position wins. With a 70 header and
        /// 100-wide days the rights are 170, 270 and so on, so 250 falls in the second box. A
        /// position in the header maps to the first day, and one past the last right edge maps to
        /// the last day.
        /// </summary>
        public DateTime GetDateAtPosition(double p_position)
        {


            // With no boxes the result is DateTime.MinValue.
            if (DayBoxes.Count == 0) return DateTime.MinValue;
            vswCalendarMonthDay box = DayBoxes.FirstOrDefault(b => b.ActualRight > p_position);
            if (box == null) return DayBoxes.Last().DayDate;
            return box.DayDate;
        }

        public bool Select_Day(DateTime p_date, bool p_select)
        {
            // Comparing only the date part keeps a time late on the last day from landing past
            // WeekEndDate, which is 23:59.
            p_date = p_date.Date;
            if (p_date < WeekStartDate || p_date > WeekEndDate) return false;
            // In work-week mode a date inside the range may have no box, which also returns false.
            vswCalendarMonthDay box = DayBoxes.FirstOrDefault(b => b.DayDate == p_date);
            if (box != null)
            {
                box.IsSelected = p_select;
                return true;
            }
            return false;
        }

        public void Select_1_Day(DateTime p_date)
        {
            foreach (vswCalendarMonthDay day in DayBoxes)
            {
                // Every other day is deselected and all add buttons are hidden. Collapsing the
                // overlays also makes each one unload its items through oBox_Loaded.
                day.IsSelected = (day.DayDate == p_date);
                day.AddButtonVisible = false;
            }

            foreach (vswCalendarMonthOverlayBox ob in OverlayBoxes)
                ob.Visibility = System.Windows.Visibility.Collapsed;
        }

        public void Select_1_Event(int p_id_event)
        {
            foreach (vswCalendarMonthItem childMonthItem in Items)
            {
                // Selects the items whose event id matches and clears all the others.
                bool child_selected = (childMonthItem.Event.id_Event == p_id_event);
                childMonthItem.IsSelected = child_selected;
            }
        }

        #endregion



        #region Free EventControl

        private void Free_Elements_Event()
        {
            foreach (vswCalendarMonthItem item in Items)
            {
                try
                {
                    item.SelectedChanged -= new vswClickEventHandler(oMonthView.ev_MonthItem_SelectedChanged);
                    item.DoubleClick -= new EventHandler(oMonthView.ev_MonthItem_DoubleClick);
                    item.Click -= new vswClickEventHandler(oMonthView.ev_MonthItem_Click);
                    item.RightClick -= new vswClickEventHandler(oMonthView.ev_MonthItem_TooltipOpenRequest);
                    item.TooltipCloseRequest -= new EventHandler(oMonthView.ev_MonthItem_TooltipCloseRequest);

                }
                catch
                {

                }
            }
        }

        #endregion


        #region Set_Event_Allocation

        /// <summary>
        /// Sets the start and end day indexes of the item within this week and its displayed dates.
        /// </summary>
        private void Set_Overlay_Allocation(vswCalendarMonthItem p_item)
        {


            // The start index is the event start's day offset from the week start, capped at
            // NbDays - 1; events starting before the week begin at index 0.
            if (p_item.Event.StartDate >= _week_start)
            {
                p_item.StartDayIndex = DateTimeTools.DateDiffInDays(_week_start, p_item.Event.StartDate);

                p_item.StartDayIndex = Math.Min(p_item.StartDayIndex, oMonthView.NbDays - 1);
            }

            else
            {
                p_item.StartDayIndex = 0;
            }








            // The end uses Display_EndDate rather than EndDate. An event running past _week_end
            // reaches the last index; otherwise its offset is floored at 0. An event from before
            // the week to after it therefore spans 0 to 6 in a seven-day week.
            if (p_item.Event.Display_EndDate > _week_end)
                p_item.EndDayIndex = oMonthView.NbDays - 1;
            else
            {
                p_item.EndDayIndex = DateTimeTools.DateDiffInDays(_week_start, p_item.Event.Display_EndDate);
                p_item.EndDayIndex = Math.Max(p_item.EndDayIndex, 0);
            }



            // The item's dates become the first and last day it covers within this week.
            p_item.SetDates(_week_start.AddDays(p_item.StartDayIndex), _week_start.AddDays(p_item.EndDayIndex));
        }

        #endregion



        #region SetItemAllocations


        /// <summary>
        /// Assigns a DisplayRowIndex to each already created item
        /// </summary>
        private void Set_Item_Allocations()
        {

            // The grid always has seven day lists, so NbDays and every EndDayIndex must stay below
            // seven. A new row is appended to every day at once, so all lists keep the same length
            // and a row index means the same row on each day.
            _week_slot_columns = new List<List<Week_Slot_Column>>();

            for (int x = 0; x < 7; x++)
                _week_slot_columns.Add(new List<Week_Slot_Column>());






            int iColVisual = 0;
            Week_Slot_Column visuals_cols = null;
            for (int x = 0; x < oMonthView.NbDays; x++)
            {
                // Items starting on day x are placed in order: all-day first, then by the row
                // their event got last time, then earlier start, then later end first.
                foreach (vswCalendarMonthItem child in Items.Where(b => b.StartDayIndex == x).OrderByDescending(a => a.Event.isAllDay).ThenBy(b => b.Event.DisplayRowIndex).ThenBy(c => c.Event.StartDate).ThenByDescending(d => d.Event.EndDate))
                {



                    // A free row is reused only if it stays free on every later day the item
                    // covers; otherwise a new row is added at the bottom.
                    visuals_cols = Get_Avaibility(child, x);
                    if (visuals_cols == null)
                    {
                        // The new row's index is the current row count, so rows are numbered 0, 1,
                        // 2 in creation order.
                        iColVisual = _week_slot_columns[x].Count;

                        foreach(List<Week_Slot_Column> wsc in _week_slot_columns)
                            wsc.Add(new Week_Slot_Column(iColVisual));

                        visuals_cols = _week_slot_columns[x][iColVisual];
                    }
                    else
                    { 
                        iColVisual = visuals_cols.Index;
                    }

                // The slot is marked here for day x and by the loop below for the item's later
                // days. An item from Monday to Wednesday takes row 0 on days 0 to 2, so an item
                // starting Tuesday finds row 0 taken and opens row 1.
                visuals_cols.Id_Event = child.Event.id_Event;



                    child.DisplayRowIndex = iColVisual;

                    // Writing the row back onto the event makes the next allocation, such as after
                    // Refresh, sort by it and keep rows stable.
                    child.Event.DisplayRowIndex = iColVisual;



                    // Bloc the room for multi-days
                    for (int iDay = x; iDay <= child.EndDayIndex; iDay++)
                        _week_slot_columns[iDay][iColVisual].Id_Event = child.Event.id_Event;
                }
            }
        }

        #endregion

        #region GetAvaibalility


        /// <summary>
        /// Returns the first free slot on the item's start day that also stays free through
        /// EndDayIndex, or null when there is none. A one-day item skips the inner loop, so any
        /// free row on its day qualifies.
        /// </summary>
        private Week_Slot_Column Get_Avaibility(vswCalendarMonthItem p_event, int p_date_index)
        {
            bool Free_Until_End;
            Week_Slot_Column result=null;

            // FindAll keeps list order, which is row order, so the lowest free row wins.
            foreach (Week_Slot_Column columnn in _week_slot_columns[p_date_index].FindAll(b=>b.Id_Event==0))
            {
                Free_Until_End = true;
                for (int x = p_date_index + 1; x <= p_event.EndDayIndex; x++)
                {
                    if (_week_slot_columns[x][columnn.Index].Id_Event > 0)
                    {
                        Free_Until_End = false;
                        break;
                    }
                }


                if (Free_Until_End)
                {
                    result = columnn;
                    break;
                }
            }

            return result;
        }



        #endregion
        #endregion
        #endregion
    }
}
