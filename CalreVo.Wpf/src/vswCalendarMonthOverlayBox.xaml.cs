/*
 * Lists copies of a week slot's month items that cover the day given by IndexOfWeek, wiring each
 * copy to the month view's right-click, tooltip-close and double-click handlers. Decharger_Items
 * later detaches those same handlers and empties the list, so oWeekSlot must still reach that
 * month view when it runs.
 */
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using MahApps.Metro.IconPacks;

namespace CalreVo.Wpf
{
    public partial class vswCalendarMonthOverlayBox : UserControl
    {
        public vswCalendarMonthOverlayBox(vswCalendarMonthWeekSlot p_WeekSlot)
        {
            InitializeComponent();
            oWeekSlot = p_WeekSlot;
        }
        public vswCalendarMonthWeekSlot oWeekSlot { get; set; }
        /// <summary>
        /// Day position within the week; stays -1 until a caller sets it, so set it before
        /// Charger_Items.
        /// </summary>
        public int IndexOfWeek { get; set; } = -1;
        public void Charger_Items()
        {
            ItemsList.Items.Clear();
            foreach (vswCalendarMonthItem oItem in this.oWeekSlot.Children.OfType<vswCalendarMonthItem>())
            {
                // Keeps only items whose StartDayIndex..EndDayIndex range contains IndexOfWeek,
                // e.g. an item spanning 2..4 shows for index 3 but not 5.
                if (oItem.EndDayIndex < this.IndexOfWeek) continue;
                if (oItem.StartDayIndex > this.IndexOfWeek) continue;
                // Adds a clone because the original is already a child of the week slot, and a WPF
                // element can have only one logical parent.
                var oItemDup = oItem.Clone();
                oItemDup.Margin = new Thickness(0, 0, 0, 0);
                oItemDup.RightClick += this.oWeekSlot.oMonthView.ev_MonthItem_TooltipOpenRequest;
                oItemDup.TooltipCloseRequest += this.oWeekSlot.oMonthView.ev_MonthItem_TooltipCloseRequest;
                oItemDup.Height = 30;
                oItemDup.DoubleClick += this.oWeekSlot.oMonthView.ev_MonthItem_DoubleClick;
                ItemsList.Items.Add(oItemDup);
            }
        }
        public void Decharger_Items()
        {
            foreach (vswCalendarMonthItem oItem in ItemsList.Items)
            {
                // Any exception while detaching is swallowed so the list is still cleared
                // afterwards.
                try { 
                    oItem.DoubleClick -= this.oWeekSlot.oMonthView.ev_MonthItem_DoubleClick;
                    oItem.RightClick -= this.oWeekSlot.oMonthView.ev_MonthItem_TooltipOpenRequest;
                    oItem.TooltipCloseRequest -= this.oWeekSlot.oMonthView.ev_MonthItem_TooltipCloseRequest;
                } catch { }
            }
            ItemsList.Items.Clear();
        }
    }
}
