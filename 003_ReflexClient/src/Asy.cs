namespace ReflexClient
{
    public class Asy
    {
        // ReSharper disable once UnusedMember.Global
        public static int IdRes { get; }
    }
}
