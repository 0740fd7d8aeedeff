
/*
 * Appends one script from k.dai to the shared script list vm.
 */
namespace ReflexClient.Common
{
    public partial class claDataBaseScripts
    {
        private void AddScript()
        {
            string script = k.dai("", 58573);
            vm.Add(script);
        }
    }
}
