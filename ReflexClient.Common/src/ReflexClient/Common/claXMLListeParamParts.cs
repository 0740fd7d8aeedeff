namespace ReflexClient.Common
{
    /// <summary>Version of the saved list settings.</summary>
    public class claXMLListeParamHeader
    {
        public int Version { get; set; }
    }

    /// <summary>One shown column of a list: its field and width.</summary>
    public class claXMLListeParamChamp
    {
        public string FieldName { get; set; } = "";
        public int Width { get; set; }

        public claXMLListeParamChamp()
        {
        }

        public claXMLListeParamChamp(string p_FieldName)
        {
            FieldName = p_FieldName;
        }
    }

    /// <summary>One sort key of a list: field, rank and direction.</summary>
    public class claXMLListeParamTri
    {
        public string FieldName { get; set; } = "";
        public int Ordre { get; set; }
        public bool Ascendant { get; set; } = true;
    }

    public class claXMLListeParamImpression
    {
    }

    public class claXMLListeParamFenetre
    {
    }

    /// <summary>Selection settings every list shares: cancelled records and the advanced filter.</summary>
    public class claXMLListeParamSelectionBase
    {
        public bool chk_annules { get; set; }
        public bool activerfiltreavance { get; set; }
        public string filtreavance { get; set; } = "";
    }

    /// <summary>Opening settings every list shares: mine, new and recent records.</summary>
    public class claXMLListeParamInitBase
    {
        public bool chk_mes { get; set; }
        public bool chk_nouveaux { get; set; }
        public bool chk_recents { get; set; }
    }
}
