/*
 * Carries a recurrence rule as plain read-write properties that implement the IRecurrence
 * contract, so the external calculator can derive occurrence dates from it. It holds no logic or
 * validation: each value, including the optional end date and the seven weekday flags, is only
 * what the code filling it assigns.
 */
using System;
using RecurrenceCalculator;

namespace CalreVo.Sync.Outlook_Local
{
    /// <summary>
    /// Règle de récurrence d'une série Outlook, sous la forme que lit RecurrenceCalculator.Calculator
    /// (remplie par claSourceOutlookLocal.CalculerDatesOccurrences).
    /// </summary>
    public class RecurrenceSettings : IRecurrence
    {
        public RecurrenceType RecurrenceType { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime? EndDate { get; set; }
        public int Occurrences { get; set; }
        public int Interval { get; set; }
        public int DayOfMonth { get; set; }
        public int MonthOfYear { get; set; }
        public int Instance { get; set; }
        public bool Sunday { get; set; }
        public bool Monday { get; set; }
        public bool Tuesday { get; set; }
        public bool Wednesday { get; set; }
        public bool Thursday { get; set; }
        public bool Friday { get; set; }
        public bool Saturday { get; set; }
    }
}
