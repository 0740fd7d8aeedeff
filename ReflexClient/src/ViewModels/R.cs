// Hidden-string helper: the first commit's R.<key> members stand for cube texts and codes hidden
// under a key (calculation names, codes and operators of VM_Cube). This helper decodes nothing:
// each member returns its key (the member name) unchanged.
// ReSharper disable InconsistentNaming
namespace ReflexClient.ViewModels
{
    internal static class R
    {
        public const string C1 = "C1";
        public const string C12 = "C12";
        public const string C507 = "C507";
        public const string Colonnes = "Colonnes";
        public const string From = "From";
        public const string Lignes = "Lignes";
        public const string M2 = "M2";
        public const string M276 = "M276";
        public const string M3 = "M3";
        public const string M314 = "M314";
        public const string M315 = "M315";
        public const string M316 = "M316";
        public const string M38 = "M38";
        public const string M396 = "M396";
        public const string M397 = "M397";
        public const string M399 = "M399";
        public const string M400 = "M400";
        public const string M409 = "M409";
        public const string M411 = "M411";
        public const string M414 = "M414";
        public const string M422 = "M422";
        public const string M445 = "M445";
        public const string M467 = "M467";
        public const string M57 = "M57";
        public const string M58 = "M58";
        public const string M6 = "M6";
        public const string M741 = "M741";
        public const string M8 = "M8";
        public const string Mean = "Mean";
        public const string Mesures = "Mesures";
        public const string Products = "Products";
        public const string Statistics = "Statistics";
        public const string SubFamily = "SubFamily";
        public const string Tableau = "Tableau";
        public const string Totaux = "Totaux";
        public const string Vivantes = "Vivantes";
        public const string von = "von";
    }
}
