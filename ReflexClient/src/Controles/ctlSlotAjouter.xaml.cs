/*
 * A WPF user control that turns clicks into two events: AddButtonClick, which carries a bool, and
 * ExpertButtonClick. The _ET label and button handlers pass false, and the _OU ones pass true. It
 * also exposes two dependency properties for binding, OrButtonIsVisible and AddIcon. The
 * constructor loads the XAML and then sets AddIcon to a canvas holding a 12-by-12 plus icon. Each
 * event keeps its handlers in a private delegate field that is updated with compare-exchange
 * loops, and its protected Raise method reads that field once before calling it.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using CalreVo.Wpf;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Logique d'interaction pour ctlSlotAjouter.xaml
    /// </summary>
    public partial class ctlSlotAjouter : UserControl
    {
        // ========================================
        //               DP OrButtonIsVisible
        // ========================================
        public static readonly DependencyProperty OrButtonIsVisibleProperty =
         DependencyProperty.Register("OrButtonIsVisible",
         typeof(bool), typeof(ctlSlotAjouter),
         new FrameworkPropertyMetadata(false,
         FrameworkPropertyMetadataOptions.AffectsRender |
         FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
         new PropertyChangedCallback(OnOrButtonIsVisiblePropertyChanged)));

        /// <summary>
        /// The default is false. BindsTwoWayByDefault makes a binding on this property write
        /// changes back to its source without Mode=TwoWay being set.
        /// </summary>
        [System.ComponentModel.Description("OrButtonIsVisible"),
        System.ComponentModel.Category("Controle"),
        System.ComponentModel.Browsable(true),
        System.ComponentModel.DesignerSerializationVisibility(
        System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool OrButtonIsVisible
        {
            get
            {
                return (bool)GetValue(OrButtonIsVisibleProperty);
            }
            set { SetValue(OrButtonIsVisibleProperty, value); }
        }
        /// <summary>
        /// This callback does nothing on change, so the AffectsRender flag is the only reaction to
        /// a new value.
        /// </summary>
        static void OnOrButtonIsVisiblePropertyChanged(DependencyObject d,
         DependencyPropertyChangedEventArgs e)
        { }

        // ========================================
        //               DP AddIcon
        // ========================================
        public static readonly DependencyProperty AddIconProperty =
            DependencyProperty.Register(
            "AddIcon",
            typeof(object),
            typeof(ctlSlotAjouter),
            new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.AffectsRender |
            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
            new PropertyChangedCallback(OnAddIconPropertyChanged)));

        /// <summary>
        /// The property is typed as object so any content can be assigned. The null default is
        /// replaced in the constructor, and bindings are two-way by default, as for
        /// OrButtonIsVisible.
        /// </summary>
        [System.ComponentModel.Description("AddIcon"),
        System.ComponentModel.Category("Controle"),
        System.ComponentModel.Browsable(true),
        System.ComponentModel.DesignerSerializationVisibility(
        System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public object AddIcon
        {
            get
            {
                return GetValue(AddIconProperty);
            }
            set { SetValue(AddIconProperty, value); }
        }
        static void OnAddIconPropertyChanged(DependencyObject d,
         DependencyPropertyChangedEventArgs e)
        { }

        // ========================================
        //                  EVENT AddButtonClick
        // ========================================
        private GenericBoolEventHandler _addButtonClick;
        public event GenericBoolEventHandler AddButtonClick
        {
            // Handlers are added without a lock. The loop reads the current delegate, builds a
            // combined copy and stores it only if the field still holds what was read. If another
            // thread changed the field in between, CompareExchange returns the newer value and the
            // loop retries with it. Delegates are immutable, so readers never see a half-built
            // list.
            add
            {
                GenericBoolEventHandler prevHandler;
                GenericBoolEventHandler currHandler = _addButtonClick;
                do
                {
                    prevHandler = currHandler;
                    GenericBoolEventHandler newHandler = (GenericBoolEventHandler)Delegate.Combine(prevHandler, value);
                    currHandler = System.Threading.Interlocked.CompareExchange<GenericBoolEventHandler>(ref _addButtonClick, newHandler, prevHandler);
                } while (currHandler != prevHandler);
            }

            // This uses the same retry loop as add. Delegate.Remove returns null once the last
            // handler is gone, which leaves the field null so Raise_AddButtonClick returns early.
            remove
            {
                GenericBoolEventHandler prevHandler;
                GenericBoolEventHandler currHandler = _addButtonClick;
                do
                {
                    prevHandler = currHandler;
                    GenericBoolEventHandler newHandler = (GenericBoolEventHandler)Delegate.Remove(prevHandler, value);
                    currHandler = System.Threading.Interlocked.CompareExchange<GenericBoolEventHandler>(ref _addButtonClick, newHandler, prevHandler);
                } while (currHandler != prevHandler);
            }
        }
        protected void Raise_AddButtonClick(GenericEventArgs<bool> e)
        {
            // Copying the field to a local first means that a handler removed on another thread
            // after the null check cannot turn the call into a null invocation.
            GenericBoolEventHandler handler = _addButtonClick;

            // With no subscribers, the click is dropped without effect.
            if (handler == null) return;

            handler(this, e);
        }

        // ========================================
        //              EVENT ExpertButtonClick
        // ========================================
        private EventHandler _expertButtonClick;
        /// <summary>
        /// This event is built the same way as AddButtonClick, with the same compare-exchange loops
        /// for add and remove.
        /// </summary>
        public event EventHandler ExpertButtonClick
        {
            add
            {
                EventHandler prevHandler;
                EventHandler currHandler = _expertButtonClick;
                do
                {
                    prevHandler = currHandler;
                    EventHandler newHandler = (EventHandler)Delegate.Combine(prevHandler, value);
                    currHandler = System.Threading.Interlocked.CompareExchange<EventHandler>(ref _expertButtonClick, newHandler, prevHandler);
                } while (currHandler != prevHandler);
            }

            remove
            {
                EventHandler prevHandler;
                EventHandler currHandler = _expertButtonClick;
                do
                {
                    prevHandler = currHandler;
                    EventHandler newHandler = (EventHandler)Delegate.Remove(prevHandler, value);
                    currHandler = System.Threading.Interlocked.CompareExchange<EventHandler>(ref _expertButtonClick, newHandler, prevHandler);
                } while (currHandler != prevHandler);
            }
        }
        protected void Raise_ExpertButtonClick()
        {
            EventHandler handler = _expertButtonClick;

            if (handler == null) return;

            // A new, empty EventArgs is sent each time, so subscribers get no data beyond the
            // sender.
            handler(this, new EventArgs());
        }






        /// <summary>
        /// Constructor
        /// </summary>
        public ctlSlotAjouter()
        {
            InitializeComponent();

            // A Canvas measures as zero size whatever its children are, so the 12-by-12 icon draws
            // without taking layout space wherever AddIcon is shown.
            Canvas dpIconCanvas = new Canvas();

            MahApps.Metro.IconPacks.PackIconMaterial addIcon_EyeChevronRight = new MahApps.Metro.IconPacks.PackIconMaterial
            {
                Kind = MahApps.Metro.IconPacks.PackIconMaterialKind.PlusThick,
                Width = 12,
                Height = 12            
            };
            dpIconCanvas.Children.Add(addIcon_EyeChevronRight);
            // This local value replaces the null default. A later SetValue or a binding on AddIcon
            // overrides it.
            AddIcon = dpIconCanvas;
        }

    
        /// <summary>
        /// The _ET label and button both raise AddButtonClick with false, so subscribers cannot
        /// tell which of the two was used.
        /// </summary>
        private void lbl_ajout_ET_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            Raise_AddButtonClick(new GenericEventArgs<bool>(false));
        }

        private void btn_ajout_ET_Click(object sender, RoutedEventArgs e)
        {
            Raise_AddButtonClick(new GenericEventArgs<bool>(false));
        }

        /// <summary>
        /// The _OU pair passes true. This bool is the only data that tells the two kinds of add
        /// request apart.
        /// </summary>
        private void lbl_ajout_OU_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            Raise_AddButtonClick(new GenericEventArgs<bool>(true));
        }

        private void btn_ajout_OU_Click(object sender, RoutedEventArgs e)
        {
            Raise_AddButtonClick(new GenericEventArgs<bool>(true));
        }

        /// <summary>
        /// This forwards the click as ExpertButtonClick, with no arguments from the routed event
        /// passed on.
        /// </summary>
        private void btn_Expert_Click(object sender, RoutedEventArgs e)
        {
            Raise_ExpertButtonClick();
        }
    }
}
