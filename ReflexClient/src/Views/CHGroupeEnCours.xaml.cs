/*
 * WPF value converters for views bound to document data rows, each turning a bound value into text
 * or an icon. One reads the first item of a collection, follows a named relation to its parent row
 * and shows that row's groupe_liste column. Another appends fixed text and a user name for typed
 * document rows whose id_groupe_liste is 2. Two more build a Canvas holding a 24 by 24 MahApps
 * icon, chosen from a sharing level or a boolean. Only the username converter holds state, the
 * text given to its constructor.
 */
using ReflexClient.Common;
using System;
using System.Data;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using static ReflexClient.Common.dsListeDoc;

namespace ReflexClient.Views
{
    /// <summary>
    /// Turns a group's item collection into the groupe_liste text of the parent row reached from
    /// its first item.
    /// </summary>
    [ValueConversion(typeof(System.Collections.ObjectModel.ReadOnlyObservableCollection<object>), typeof(string))]
    public class groupe_Liste_Name_Converter : IValueConverter
    {
        public object Convert(object value, Type targetType,
            object parameter, System.Globalization.CultureInfo culture)
        {
            // A null value or a value of any other type gives empty text rather than an exception.
            if (value as System.Collections.ObjectModel.ReadOnlyObservableCollection<object> == null) return "";

            System.Collections.ObjectModel.ReadOnlyObservableCollection<object> myValue = (System.Collections.ObjectModel.ReadOnlyObservableCollection<object>)value;
            if (myValue.Count == 0) return "";

            // The result depends on the first item alone; later items are not compared against it,
            // and a first item that is not a DataRowView gives empty text.
            DataRowView Child_Drv = myValue[0] as DataRowView;
            if (Child_Drv == null) return "";
            try
            {
                // Follows the ChildListeGroupe relation from the item's table to its parent; any
                // exception while resolving it, caught below, gives empty text, as does a row with
                // no parent.
                DataRow Row_Liste = Child_Drv.Row.GetParentRow(Child_Drv.Row.Table.ParentRelations["ChildListeGroupe"]);
                if (Row_Liste == null) return "";
                // Returns the raw column value, which can be DBNull rather than a string when the
                // column holds no value.
                return Row_Liste["groupe_liste"];
            } catch
            {
                return "";
            }
        }

        //No need to implement converting back on a one-way binding 
        public object ConvertBack(object value, Type targetType,
            object parameter, System.Globalization.CultureInfo culture)
        {
            // Passes the value back unchanged instead of throwing, unlike the other converters
            // here.
            return value;
        }
    }

    [ValueConversion(typeof(string), typeof(string))]
    public class Partage_UserName_Converter : IValueConverter
    {
        /// <summary>
        /// Text placed before the user name, fixed at construction; there is no parameterless
        /// constructor, so every instance needs this text.
        /// </summary>
        private string mTextePasPartage;

        public Partage_UserName_Converter(string p_texte)
        {
            this.mTextePasPartage = p_texte;
        }

        public object Convert(object value, Type targetType,
            object parameter, System.Globalization.CultureInfo culture)
        {
            DataRowView Child_Drv = value as DataRowView;
            if (Child_Drv == null) return "";

            DataRow Dr = Child_Drv.Row;

            // Only the typed dtDocRow qualifies; a plain DataRow of another table gives empty
            // text.
            dtDocRow Dr_Doc = Dr as dtDocRow;
            if (Dr_Doc == null) return "";

            if (Dr_Doc.id_groupe_liste == 2)
            {
                // Example: with text "T" and nom_prenom_user "U" the result is " (T U)", including
                // the leading space; every other id_groupe_liste gives empty text.
                return " (" + mTextePasPartage + " " + Dr_Doc.nom_prenom_user + ")";
            }
            return "";
        }

        //No need to implement converting back on a one-way binding 
        public object ConvertBack(object value, Type targetType,
            object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException("ConvertBackACreerPartage non implementé");
        }
    }



    [ValueConversion(typeof(eNiveauPartageXusers), typeof(Object))]
    public class Partage_Icon_Converter : IValueConverter
    {
        public object Convert(object value, Type targetType,
            object parameter, System.Globalization.CultureInfo culture)
        {
            eNiveauPartageXusers niveau = eNiveauPartageXusers.Prive;
            // Enum.IsDefined also accepts a boxed value of the enum's underlying type, so such a
            // value that matches a member is unboxed by the cast below; any value that matches no
            // member is returned as the Prive enum value itself, not as a Canvas.
            if (Enum.IsDefined(niveau.GetType(), value))
                niveau = (eNiveauPartageXusers)value;
            else
                return niveau;

            // A new Canvas on each call, since a WPF element can have only one visual parent and
            // each bound element needs its own icon.
            Canvas F_Canvas = new Canvas();
            switch (niveau)
            {
                case eNiveauPartageXusers.Groupe:
                    F_Canvas.Children.Add(new MahApps.Metro.IconPacks.PackIconEntypo
                    {
                        Kind = MahApps.Metro.IconPacks.PackIconEntypoKind.Users,
                        Width = 24,
                        Height = 24
                    });
                    break;
                case eNiveauPartageXusers.Tous:
                    F_Canvas.Children.Add(new MahApps.Metro.IconPacks.PackIconModern
                    {
                        Kind = MahApps.Metro.IconPacks.PackIconModernKind.ServerInternet,
                        Width = 24,
                        Height = 24
                    });
                    break;
                case eNiveauPartageXusers.Personnes:
                    F_Canvas.Children.Add(new MahApps.Metro.IconPacks.PackIconMaterial
                    {
                        Kind = MahApps.Metro.IconPacks.PackIconMaterialKind.AccountMultiple,
                        Width = 24,
                        Height = 24
                    });
                    break;
                // Prive and any other defined level not listed above share this icon.
                default:
                    F_Canvas.Children.Add(new MahApps.Metro.IconPacks.PackIconMaterial
                    {
                        Kind = MahApps.Metro.IconPacks.PackIconMaterialKind.AccountOff,
                        Width = 24,
                        Height = 24
                    });
                    break;
            }
            return F_Canvas;
        }

        //No need to implement converting back on a one-way binding 
        public object ConvertBack(object value, Type targetType,
            object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException("ConvertBackACreerPartage non implementé");
        }
    }

    [ValueConversion(typeof(bool), typeof(Object))]
    public partial class Synchro_Icon_Converter : IValueConverter
    {
        /// <summary>Elément synchronisé : une coche, comme les icônes de partage ; sinon rien.</summary>
        public object Convert(object value, Type targetType,
            object parameter, CultureInfo culture)
        {
            Canvas F_Canvas = new Canvas();
            // Null or non-bool values are treated like false.
            if (value is bool && (bool)value)
            {
                F_Canvas.Children.Add(new MahApps.Metro.IconPacks.PackIconMaterial
                {
                    Kind = MahApps.Metro.IconPacks.PackIconMaterialKind.Check,
                    Width = 24,
                    Height = 24
                });
            }
            // An empty Canvas rather than null is returned when unchecked, so the binding target
            // always receives an element.
            return F_Canvas;
        }

        //No need to implement converting back on a one-way binding 
        public object ConvertBack(object value, Type targetType,
            object parameter, CultureInfo culture)
        {
            throw new NotImplementedException("ConvertBack Synchro_Icon_Converter non implementé");
        }

    }
}
