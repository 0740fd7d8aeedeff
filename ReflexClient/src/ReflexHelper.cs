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
                        _byteAvatar_Defaut = new byte[0];
                    }
                }
            }
            return _byteAvatar_Defaut;
        }

        public static string GetTextRangeDate(ReflexClient.Common.claBag p_bag, DateTime p_dateDeb, DateTime p_dateFin, bool p_journeeEntiere)
        {
            string str = "";
            DateTime date = p_dateDeb;
            DateTime p = !p_journeeEntiere ? p_dateFin : p_dateFin.AddDays(-1.0);
            DateTime time = date.ToLocalTime();
            p = p.ToLocalTime();
            if (p_journeeEntiere && (time == p))
            {
                str = StringTools.FirstLetterToUpper(time.ToString("dddd d MMMM yyyy"));
            }
            if (p_journeeEntiere && (time != p))
            {
                if (time.Month != p.Month)
                {
                    str = time.ToString("%d") + " " + time.ToString("MMMM") + " et " + p.ToString("%d") + " " + p.ToString("MMMM") + " " + p.ToString("yyyy");
                }
                else
                {
                    str = time.ToString("%d") + " et " + p.ToString("%d") + " " + p.ToString("MMMM") + " " + p.ToString("yyyy");
                }
            }
            if (!p_journeeEntiere && (time.Date == p.Date))
            {
                str = StringTools.FirstLetterToUpper(time.ToString("dddd d MMMM yyyy")) + " " + time.ToString("HH:mm") + " et " + p.ToString("HH:mm");
            }
            if (p_journeeEntiere || (time.Date == p.Date))
            {
                return str;
            }
            return (time.ToString("dd/MM/yyyy") + " et " + p.ToString("dd/MM/yyyy"));
        }
    }
}
