namespace ReflexClient.Properties
{
    /// <summary>Strongly typed access to Properties/Resources.resx.</summary>
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("ReflexClient.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture { get; set; }

        internal static string e => ResourceManager.GetString("e", Culture);

        internal static string txt_Version => ResourceManager.GetString("txt_Version", Culture);

        internal static string txt_Build => ResourceManager.GetString("txt_Build", Culture);
    }
}
