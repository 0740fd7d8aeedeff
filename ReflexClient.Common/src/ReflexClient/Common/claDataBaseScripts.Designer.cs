#pragma warning disable 1591

namespace ReflexClient.Common {
    /// <summary>
    ///Code de base données
    ///</summary>
    public partial class claDataBaseScripts {
    }
}
#pragma warning restore 1591
