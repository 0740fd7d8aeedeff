/*
 * Provides two static helpers. One loads the embedded default avatar once and keeps its bytes for
 * the life of the process. The other turns a start and end DateTime into a French text phrase for
 * a range, choosing the wording from the all-day flag and from whether both ends fall on the same
 * day.
 */
namespace ReflexClient
{
    using ReflexClient.Fenetres;
    using System;
    using System.IO;
    using System.Reflection;
    using CalreVo.Kernel;

    public class ReflexHelper
    {
        private static byte[] _byteAvatar_Defaut;

        public static byte[] Get_Avatar_Defaut()
        {
            if (_byteAvatar_Defaut == null)
            {
                using (Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream("Images\\avatar_Defaut.jpg"))
                {
                    if (stream != null)
                    {
                        _byteAvatar_Defaut = new byte[stream.Length];
                        stream.Read(_byteAvatar_Defaut, 0, _byteAvatar_Defaut.Length);
                    }
                    else
                    {
                        // A missing resource is cached as an empty array, so later calls return it
                        // without looking again, and callers must handle a length of zero.
                        _byteAvatar_Defaut = new byte[0];
                    }
                }
            }
            // The cached array itself is returned, so a caller that writes into it changes it for
            // every later caller.
            return _byteAvatar_Defaut;
        }

        public static string GetTextRangeDate(ReflexClient.Common.claBag p_bag, DateTime p_dateDeb, DateTime p_dateFin, bool p_journeeEntiere)
        {
            string str = "";
            // For all-day ranges the end is treated as exclusive and moved back one day, so a
            // start on the 3rd with an end at midnight on the 5th prints the 3rd and the 4th.
            DateTime dateFin = !p_journeeEntiere ? p_dateFin : p_dateFin.AddDays(-1.0);
            DateTime dateDeb = p_dateDeb.ToLocalTime();
            dateFin = dateFin.ToLocalTime();
            // This compares full DateTime values, so the single-day wording needs both times to
            // match after the shift.
            if (p_journeeEntiere && (dateDeb == dateFin))
            {
                str = StringTools.FirstLetterToUpper(dateDeb.ToString("dddd d MMMM yyyy"));
            }
            if (p_journeeEntiere && (dateDeb != dateFin))
            {
                if (dateDeb.Month != dateFin.Month)
                {
                    str = dateDeb.ToString("%d") + " " + dateDeb.ToString("MMMM") + " et " + dateFin.ToString("%d") + " " + dateFin.ToString("MMMM") + " " + dateFin.ToString("yyyy");
                }
                else
                {
                    str = dateDeb.ToString("%d") + " et " + dateFin.ToString("%d") + " " + dateFin.ToString("MMMM") + " " + dateFin.ToString("yyyy");
                }
            }
            if (!p_journeeEntiere && (dateDeb.Date == dateFin.Date))
            {
                str = StringTools.FirstLetterToUpper(dateDeb.ToString("dddd d MMMM yyyy")) + " " + dateDeb.ToString("HH:mm") + " et " + dateFin.ToString("HH:mm");
            }
            if (p_journeeEntiere || (dateDeb.Date == dateFin.Date))
            {
                return str;
            }
            // Timed ranges over different days reach this line and print numeric dates only,
            // without the times.
            return (dateDeb.ToString("dd/MM/yyyy") + " et " + dateFin.ToString("dd/MM/yyyy"));
        }
    }
}
