using System;

namespace ReflexClient.Common
{
    /// <summary>
    /// One filter of a list or restriction: the field, its table alias, the text typed by the user
    /// and whether it joins the previous filter with OR (otherwise with AND).
    /// </summary>
    public class claXMLListeFiltre : IEquatable<claXMLListeFiltre>
    {
        public string FieldName { get; set; } = "";
        public string TableAlias { get; set; } = "";
        public string FilterText { get; set; } = "";
        public bool Or { get; set; }

        /// <summary>
        /// Same field, alias, text and link: the lists compare their filters with it to know
        /// whether the user changed them.
        /// </summary>
        public bool Equals(claXMLListeFiltre other)
        {
            return other != null
                && FieldName == other.FieldName
                && TableAlias == other.TableAlias
                && FilterText == other.FilterText
                && Or == other.Or;
        }

        public override bool Equals(object obj) => Equals(obj as claXMLListeFiltre);

        public override int GetHashCode() => (FieldName ?? "").GetHashCode() ^ (FilterText ?? "").GetHashCode();
    }
}
