/*
 * A WPF user control that holds two integer identifiers, two strings and an image in dependency
 * properties, so XAML bindings and styles can set them and the control's markup can display them.
 * Each CLR property is only a typed wrapper over GetValue and SetValue. The registrations give no
 * default value and no change callback, so the integers start at 0 and the strings and image start
 * at null.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Une ligne de résultat du sélecteur universel : l'enregistrement (table et id), ses deux libellés
    /// et son image.
    /// </summary>
    public partial class ctlSlotStandard : UserControl
    {
        /// <summary>
        /// Registered without metadata, so no change callback runs and the initial value is the
        /// type's default, which is 0 here.
        /// </summary>
        public static readonly DependencyProperty IdTableProperty = DependencyProperty.Register("IdTable", typeof(int), typeof(ctlSlotStandard));
        public static readonly DependencyProperty IdEnregProperty = DependencyProperty.Register("IdEnreg", typeof(int), typeof(ctlSlotStandard));
        public static readonly DependencyProperty Libelle_1Property = DependencyProperty.Register("Libelle_1", typeof(string), typeof(ctlSlotStandard));
        public static readonly DependencyProperty Libelle_2Property = DependencyProperty.Register("Libelle_2", typeof(string), typeof(ctlSlotStandard));
        public static readonly DependencyProperty Image_slotProperty = DependencyProperty.Register("Image_slot", typeof(BitmapImage), typeof(ctlSlotStandard));

        public ctlSlotStandard()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Keep this wrapper limited to GetValue and SetValue: bindings set the dependency property
        /// directly and would skip any extra code added here.
        /// </summary>
        public int IdTable
        {
            get { return (int)GetValue(IdTableProperty); }
            set { SetValue(IdTableProperty, value); }
        }

        public int IdEnreg
        {
            get { return (int)GetValue(IdEnregProperty); }
            set { SetValue(IdEnregProperty, value); }
        }

        public string Libelle_1
        {
            get { return (string)GetValue(Libelle_1Property); }
            set { SetValue(Libelle_1Property, value); }
        }

        public string Libelle_2
        {
            get { return (string)GetValue(Libelle_2Property); }
            set { SetValue(Libelle_2Property, value); }
        }

        public BitmapImage Image_slot
        {
            get { return (BitmapImage)GetValue(Image_slotProperty); }
            set { SetValue(Image_slotProperty, value); }
        }
    }
}
