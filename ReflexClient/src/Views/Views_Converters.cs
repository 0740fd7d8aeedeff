/*
 * Value converters that turn agenda response codes, column items, task statuses, priorities and
 * due dates into icons, visibilities, brushes or image sources for WPF bindings. Each converter
 * works on its own, with no shared state, and each ConvertBack throws, so they suit one-way
 * bindings only. Status and priority images come from VM_DetailTache; the remaining image paths
 * are written inline or taken from Constantes.
 */
using System;
using System.Windows.Data;
using MahApps.Metro.IconPacks;
using System.Windows.Media;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using CalreVo.Wpf;
using System.Data;
using ReflexClient.Common;

namespace ReflexClient.Views
{
    [ValueConversion(typeof(eReponseRdv), typeof(Object))]
    public class Agenda_Reponse_Icon_Converter : IValueConverter
    {
        /// <summary>
        /// Builds a fresh Canvas on every call, because a WPF element can have only one parent and
        /// each bound cell needs its own. An undefined value falls back to Aucune, which adds no
        /// icon and returns an empty Canvas.
        /// </summary>
        public Object Convert(object value, Type targetType, Object parameter, CultureInfo culture)
        {
            eReponseRdv anEnumValue = eReponseRdv.Aucune;
            if (Enum.IsDefined(typeof(eReponseRdv), value))
                anEnumValue = (eReponseRdv)value;
            Canvas c = new Canvas();
            // Each of the four answered states adds one 24 by 24 Material icon; Aucune goes to
            // default and leaves the canvas empty.
            switch (anEnumValue)
            {
                case eReponseRdv.Accepte:
                    var pi = new MahApps.Metro.IconPacks.PackIconMaterial()
                    {
                        Kind = MahApps.Metro.IconPacks.PackIconMaterialKind.Check,
                        Width = 24,
                        Height = 24,              
                    };
                    c.Children.Add(pi);
                    break;
                case eReponseRdv.Refuse:
                    var pi2 = new MahApps.Metro.IconPacks.PackIconMaterial()
                    {
                        Kind = MahApps.Metro.IconPacks.PackIconMaterialKind.Close,
                        Width = 24,
                        Height = 24,
                    };
                    c.Children.Add(pi2);
                    break;
                case eReponseRdv.Incertain:
                    var pi3 = new MahApps.Metro.IconPacks.PackIconMaterial()
                    {
                        Kind = MahApps.Metro.IconPacks.PackIconMaterialKind.HelpCircle,
                        Width = 24,
                        Height = 24
                    };
                    c.Children.Add(pi3);
                    break;
                case eReponseRdv.EnAttente:
                    PackIconMaterial pi4 = new PackIconMaterial()
                    {
                        Kind = PackIconMaterialKind.ClockAlert,
                        Width = 24,
                        Height = 24,
                    };
                    c.Children.Add(pi4);
                    break;
                default:
                    break;
            }
            return c;
        }

        public object ConvertBack(object value, Type targetType, object parameter,
         CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }

    [ValueConversion(typeof(eReponseRdv), typeof(Object))]
    public class Agenda_Reponse_Visibility_Converter : IValueConverter
    {
        /// <summary>
        /// Mirrors the icon converter: the four states that draw an icon give Visible, while Aucune
        /// or an undefined value gives Collapsed, so the empty canvas takes no space.
        /// </summary>
        public Object Convert(object value, Type targetType, Object parameter, CultureInfo culture)
        {
            eReponseRdv anEnumValue = eReponseRdv.Aucune;
            if (Enum.IsDefined(typeof(eReponseRdv), value))
                anEnumValue = (eReponseRdv)value;
            Visibility v = Visibility.Collapsed;
            switch (anEnumValue)
            {
                case eReponseRdv.Accepte:
                case eReponseRdv.Refuse:
                case eReponseRdv.Incertain:
                case eReponseRdv.EnAttente:
                    v = Visibility.Visible;
                    break;
            }
            return v;
        }

        public object ConvertBack(object value, Type targetType, object parameter,
         CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }

    [ValueConversion(typeof(eReponseRdv), typeof(Brush))]
    public class Agenda_Reponse_Color_Converter : IValueConverter
    {
        /// <summary>
        /// Starts from EnAttente rather than Aucune, so a defined value outside the three named
        /// cases, Aucune included, is painted in the same colour as EnAttente.
        /// </summary>
        public Object Convert(object value, Type targetType, Object parameter, CultureInfo culture)
        {
            eReponseRdv anEnumValue = eReponseRdv.EnAttente;
            if (Enum.IsDefined(typeof(eReponseRdv), value))
                anEnumValue = (eReponseRdv)value;
            else
                return anEnumValue;
            Color c;
            switch (anEnumValue)
            {
                case eReponseRdv.Accepte:
                    // ColorConverter.ConvertFromString returns object, so the cast to Color is
                    // needed before building the brush.
                    c = (Color)ColorConverter.ConvertFromString("#6dcd43");
                    break;
                case eReponseRdv.Refuse:
                    c = (Color)ColorConverter.ConvertFromString("#fe634e");
                    break;
                case eReponseRdv.Incertain:
                    c = (Color)ColorConverter.ConvertFromString("Gray");
                    break;
                // Covers EnAttente, Aucune and any other defined member.
                default:
                    c = (Color)ColorConverter.ConvertFromString("Orange");
                    break;
            }
            // A new SolidColorBrush is built on every call.
            return new SolidColorBrush(c);
        }

        public object ConvertBack(object value, Type targetType, object parameter,
         CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
    public class ColonneImageConverter : IValueConverter
    {
        public Object Convert(object value, Type targetType, Object parameter, CultureInfo culture)
        {
            // Anything that is not a vswColonneItem, null included, is passed back unchanged.
            vswColonneItem c = value as vswColonneItem;
            if (c == null)
                return value;
            // Returns a relative path string, which the binding target turns into an image:
            // primary-key columns get one picture and the other columns another.
            return c.IsPrimaryKey ? "./images/cle.png" : "./images/colonne_vue.png";
        }

        public object ConvertBack(object value, Type targetType, object parameter,
         CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }

    [ValueConversion(typeof(DataRowView), typeof(System.Windows.Media.Imaging.BitmapImage))]
    public class Row_Statut_Tache_To_Bitmap_Converter : IValueConverter
    {
        public Object Convert(object value, Type targetType, Object parameter, CultureInfo culture)
        {
            System.Windows.Media.Imaging.BitmapImage bi = null;
            if (value is DataRowView)
            {
                DataRowView drv = (DataRowView)value;
                try
                {
                    // The cast to the typed row throws if the view wraps a row from another table;
                    // the catch below turns that into no image.
                    var row_Evt = (dsAgendaEvt3.dtEvenementRow)drv.Row;
                    // Rows marked nouveau show the insert image whatever their status; all other
                    // rows get the image for their id_statut_tache.
                    if (row_Evt.nouveau)
                        bi = new System.Windows.Media.Imaging.BitmapImage(new Uri(Constantes.ctTableImageINSERT, UriKind.Relative));
                    else
                        bi = VM_DetailTache.Get_Image_From_Id_Statut((eStatutTache)row_Evt.id_statut_tache);
                }
                catch (Exception)
                {
                    // Any failure, such as a cast error or an exception from a typed column read,
                    // leaves the cell without an image.
                    bi = null;
                }
            }
            return bi;
        }

        public object ConvertBack(object value, Type targetType, object parameter,
         CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
    [ValueConversion(typeof(int), typeof(System.Windows.Media.Imaging.BitmapImage))]
    public class Id_Statut_Tache_To_Bitmap_Converter : IValueConverter
    {
        public Object Convert(object value, Type targetType, Object parameter, CultureInfo culture)
        {
            System.Windows.Media.Imaging.BitmapImage bi = null;
            try
            {
                bool b = true;
                // Convert.ToInt32 accepts boxed numbers and numeric strings; a value it cannot
                // convert throws and ends in the catch.
                eStatutTache n = (eStatutTache)System.Convert.ToInt32(value);
                string p = parameter as string;
                // A missing parameter or the string "Text" means the Aucun status shows nothing;
                // any other parameter string lets Aucun get its image like the other statuses.
                if (p == null || p == "Text")
                    b = false;
                // The non-short-circuit & is harmless here since both operands are plain bools.
                if (b == false & (n == eStatutTache.Aucun))
                    return null;
                bi = VM_DetailTache.Get_Image_From_Id_Statut(n);
            }
            catch (Exception)
            {
                bi = null;
            }
            return bi;

        }

        public object ConvertBack(object value, Type targetType, object parameter,
         CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
    [ValueConversion(typeof(int), typeof(System.Windows.Media.Imaging.BitmapImage))]
    public class Id_prio_Tache_To_Bitmap_Converter : IValueConverter
    {
        public Object Convert(object value, Type targetType, Object parameter, CultureInfo culture)
        {
            System.Windows.Media.Imaging.BitmapImage bi = null;
            try
            {
                // The priority id is converted to int and passed straight to the lookup; a
                // conversion or lookup failure gives null.
                bi = VM_DetailTache.Get_Image_From_Id_Priorite(System.Convert.ToInt32(value));
            }
            catch (Exception)
            {
                bi = null;
            }
            return bi;
        }

        public object ConvertBack(object value, Type targetType, object parameter,
         CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
    [ValueConversion(typeof(DateTime), typeof(System.Windows.Media.Imaging.BitmapImage))]
    public class Date_Echeance_Tache_To_Bitmap_Converter : IValueConverter
    {
        public Object Convert(object value, Type targetType, Object parameter, CultureInfo culture)
        {
            System.Data.DataRowView row;
            DateTime day = DateTime.Now;
            int id_prio = -1;

            System.Windows.Media.Imaging.BitmapImage bi = null;
            // Takes the whole DataGridRow, not a DateTime, so it can read both the due date and
            // the status of the row.
            var dgrow = value as System.Windows.Controls.DataGridRow;
            if (dgrow == null)
                return bi;
            // If Item is not a DataRowView, row is null and the first access inside the try
            // throws, which sets f to false.
            row = dgrow.Item as System.Data.DataRowView;
            bool f = false;
            try
            {
                // Field<DateTime> throws on a DBNull due date, so rows with no due date end with f
                // false and no image.
                day = row.Row.Field<DateTime>("d_echeance");
                // Despite its name, id_prio holds the id_statut_tache value.
                id_prio = int.Parse(row.Row["id_statut_tache"].ToString());
                f = true;
            }
            catch (Exception) { f = false; }
            // Tasks with status Valide or SansSuite never show the overdue mark.
            if (f == false || id_prio == (int)eStatutTache.Valide || id_prio == (int)eStatutTache.SansSuite)
                return bi;
            // A due date equal to ctDATE_MIN is treated as having no due date.
            if (day.Date == Constantes.ctDATE_MIN)
                return bi;
            DateTime now = DateTime.Now;
            // Only the Date parts are compared, so time of day is ignored: with a due date on the
            // 10th, the red image appears from the 11th but not on the 10th itself.
            if (now.Date > day.Date)
            {
                bi = new System.Windows.Media.Imaging.BitmapImage(new Uri("../Contenu/Coches/red.png", UriKind.Relative));
            }
            return bi;
        }

        public object ConvertBack(object value, Type targetType, object parameter,
         CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
