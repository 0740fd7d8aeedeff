namespace ReflexClient.Controles.Cube
{
    /// <summary>
    /// Couleurs et textes du cube. Les textes d'opérateurs et de codes cachés dans la copie VB de
    /// ReflexCube restent cachés : ar.a rend son texte (vide), comme le fait cette copie.
    /// </summary>
    internal static class CstColor
    {
        /// <summary>Saut de ligne entre le nom d'un niveau et le libellé dans une bulle.</summary>
        public static readonly string CarReturn = System.Environment.NewLine;
        /// <summary>Séparateur des segments d'un libellé dans une bulle.</summary>
        public const string defaultColorCodeStyleWinPicker = "_";
        /// <summary>Fond des totaux (ARGB -6763009 dans la copie VB).</summary>
        public const string defaultColorTotals = "#FF98CDFF";
    }

    internal static class CstCube
    {
        public static readonly string CubeOpPlusText = ar.a("", 59206);
        public static readonly string cstCalcOperatEgal = ar.a("", 58493);
        public static readonly string cstCalcOperatEgalInvisible = ar.a("", 58482);
    }
}
