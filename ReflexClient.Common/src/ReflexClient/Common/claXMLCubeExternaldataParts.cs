using System;

namespace ReflexClient.Common
{
    /// <summary>Version of an external cube data file.</summary>
    public class claXMLCubeExternaldataHeader
    {
        public int Version { get; set; }
    }

    /// <summary>A category declared in the schema of external data, and the code given to rows
    /// that leave it empty.</summary>
    public class claXMLCubeExternaldataSchemaCat
    {
        public string FieldName { get; set; } = "";
        public string NotFilledCode { get; set; } = "";
    }

    /// <summary>A date declared in the schema of external data.</summary>
    public class claXMLCubeExternaldataSchemaDate
    {
        public string FieldName { get; set; } = "";
    }

    /// <summary>A measure declared in the schema of external data.</summary>
    public class claXMLCubeExternaldataSchemaMeasure
    {
        public string FieldName { get; set; } = "";
    }

    /// <summary>The code of one category in a row of external data.</summary>
    public class claXMLCubeExternaldataRowCat
    {
        public string FieldName { get; set; } = "";
        public string Code { get; set; } = "";
    }

    /// <summary>The date of one column of a row of external data.</summary>
    public class claXMLCubeExternaldataColumnDate
    {
        public string FieldName { get; set; } = "";
        public DateTime Value { get; set; }
    }

    /// <summary>The measure of one column of a row of external data.</summary>
    public class claXMLCubeExternaldataColumnMeasure
    {
        public string FieldName { get; set; } = "";
        public double Value { get; set; }
    }
}
