using System.Collections.ObjectModel;
using System.Windows.Media;

namespace CalreVo.Wpf
{
    /// <summary>
    /// A node of a vswTreeView: its name and label, the text it drops when dragged, its parent and
    /// children, its check state and the colours the tree gives it when selected.
    /// </summary>
    public class vswTreeviewItem : ObservableObject
    {
        private string _Label;
        private string _DragText;
        private bool? _IsChecked = false;
        private bool _IsSelected;
        private bool _IsExpanded;
        private Brush _Background = Brushes.Transparent;
        private Brush _Foreground = Brushes.Black;

        public vswTreeviewItem(string p_Name, string p_DataType = "")
        {
            Name = p_Name;
            DataType = p_DataType;
            Enfants = new ObservableCollection<vswTreeviewItem>();
        }

        public string Name { get; }
        public string DataType { get; set; }
        public vswTreeviewItem Parent { get; set; }
        public ObservableCollection<vswTreeviewItem> Enfants { get; }

        /// <summary>Position among the parent's children (-1 at the root).</summary>
        public int Index => Parent == null ? -1 : Parent.Enfants.IndexOf(this);

        public string Label { get => _Label ?? Name; set => SetProperty(ref _Label, value); }

        /// <summary>Text dropped in an editor: the name unless set.</summary>
        public string DragText { get => _DragText ?? Name; set => SetProperty(ref _DragText, value); }

        public bool? IsChecked { get => _IsChecked; set => SetProperty(ref _IsChecked, value); }
        public bool IsSelected { get => _IsSelected; set => SetProperty(ref _IsSelected, value); }
        public bool IsExpanded { get => _IsExpanded; set => SetProperty(ref _IsExpanded, value); }
        public Brush Background { get => _Background; set => SetProperty(ref _Background, value); }
        public Brush Foreground { get => _Foreground; set => SetProperty(ref _Foreground, value); }
    }

    /// <summary>A table of the SQL editor tree; its children are its columns.</summary>
    public class vswTableItem : vswTreeviewItem
    {
        public vswTableItem(string p_Name) : base(p_Name) { }
    }

    /// <summary>A column (field) node.</summary>
    public class vswColonneItem : vswTreeviewItem
    {
        public vswColonneItem(string p_Name) : base(p_Name) { }

        public bool IsPrimaryKey { get; set; }
    }

    /// <summary>A folder (group of fields) node.</summary>
    public class vswDossierItem : vswTreeviewItem
    {
        public vswDossierItem(string p_Name, string p_DataType) : base(p_Name, p_DataType) { }
    }
}
