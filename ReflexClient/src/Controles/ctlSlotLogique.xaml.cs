/*
 * Holds an ordered list of ctlSlotFiltre controls in lst_Slots_filtres and keeps IsMultiple true
 * exactly when that list has more than one entry. Filters should go through AddSlotFiltre,
 * InsertSlotFiltre and RemoveSlotFiltre so the flag stays in step with the count. The up and down
 * buttons do not move anything themselves: they raise MoveButtonClick with a bool and leave the
 * move to the handler, while SetPosition sets the buttons from the control's place among its
 * siblings.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using CalreVo.Wpf;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Logique d'interaction pour ctlSlotLogique.xaml
    /// </summary>
    public partial class ctlSlotLogique : UserControl
    {
        public ctlSlotLogique()
        {
            InitializeComponent();
        }
        #region GenericSelectedItemCode

        /// <summary>
        /// Defaults to false and binds two-way by default, so a bound source receives each value
        /// recomputed from the item count.
        /// </summary>
        public static readonly DependencyProperty IsMultipleProperty = DependencyProperty.Register("IsMultiple", typeof(bool), typeof(ctlSlotLogique), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnBoolPropertyChanged)));
        [System.ComponentModel.Description("IsMultiple")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool IsMultiple
        {
            get
            {
                return (bool)GetValue(IsMultipleProperty);
            }
            set
            {
                SetValue(IsMultipleProperty, value);
            }
        }

        private static void OnBoolPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {

        }
        #endregion
        #region RaiseButtonEvent
        /// <summary>
        /// Returns without raising anything when no handler is attached.
        /// </summary>
        protected void Raise_MoveButtonClick(GenericEventArgs<bool> e)
        {
            if (MoveButtonClick == null)
                return;

            MoveButtonClick(this, e);
        }

        public event GenericBoolEventHandler MoveButtonClick;
        #endregion


        public void AddSlotFiltre(ctlSlotFiltre p_slot_filtre)
        {
            lst_Slots_filtres.Items.Add(p_slot_filtre);
            this.IsMultiple = (lst_Slots_filtres.Items.Count > 1);
        }



        /// <summary>
        /// Places the new filter directly after the existing one, so inserting after B in [A, B, C]
        /// gives [A, B, new, C]; if the existing filter is absent, IndexOf returns -1 and the new
        /// one is appended.
        /// </summary>
        public void InsertSlotFiltre(ctlSlotFiltre p_slot_filtre_existant, ctlSlotFiltre p_slot_filtre_nouveau)
        {
            int i = lst_Slots_filtres.Items.IndexOf(p_slot_filtre_existant);

            if (i == -1)
                lst_Slots_filtres.Items.Add(p_slot_filtre_nouveau);
            else
                lst_Slots_filtres.Items.Insert(i + 1, p_slot_filtre_nouveau);

            this.IsMultiple = (lst_Slots_filtres.Items.Count > 1);
        }



        public void RemoveSlotFiltre(ctlSlotFiltre p_slot_filtre)
        {
            lst_Slots_filtres.Items.Remove(p_slot_filtre);
            this.IsMultiple = (lst_Slots_filtres.Items.Count > 1);
        }
        /// <summary>
        /// A control that is both first and last, the only one, hides both buttons; otherwise both
        /// show, with up disabled on the first and down disabled on the last.
        /// </summary>
        public void SetPosition(bool IsFirst, bool IsLast)
        {
            btn_haut.Visibility = (IsFirst && IsLast) ? Visibility.Collapsed : Visibility.Visible;
            btn_bas.Visibility = btn_haut.Visibility;
            btn_haut.IsEnabled = !IsFirst;
            btn_bas.IsEnabled = !IsLast;
        }
        private void btn_bas_Click(object sender, RoutedEventArgs e)
        {

            // The argument true means move down; btn_haut_Click sends false for move up.
            Raise_MoveButtonClick(new GenericEventArgs<bool>(true));

        }

        private void btn_haut_Click(object sender, RoutedEventArgs e)
        {

            Raise_MoveButtonClick(new GenericEventArgs<bool>(false));
        }
    }
}
