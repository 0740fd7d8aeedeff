namespace ReflexClient.Common
{
    /// <summary>Page settings used to print a cube table or graph.</summary>
    public class claXMLCubePrintSettings
    {
        public bool Landscape { get; set; }
        public int MarginTop { get; set; }
        public int MarginBottom { get; set; }
        public int MarginLeft { get; set; }
        public int MarginRight { get; set; }
        public CalreVo.Kernel.ePrintAdjustment Adjustment { get; set; }
    }
}
