/*
 * Fills vm in a fixed order with strings from k.dai: thirty per-index entries, one combined entry
 * for indices 31 to 100, then one per key in scriptKeys.
 */
namespace ReflexClient.Common
{
    public partial class claDataBaseScripts
    {
        private void wm()
        {
            for (int index = 1; index <= 30; index++)
            {
                vm.Add(string.Format(k.dai("", 58793), index));
            }

            // Indices 31 to 100 are concatenated between a leading and trailing piece, so vm gains
            // one item here rather than seventy.
            string script = k.dai("", 63366);
            for (int index = 31; index <= 100; index++)
            {
                script += string.Format(k.dai("", 63531), index);
            }
            script += k.dai("", 59036);
            vm.Add(script);

            int[] scriptKeys =
            {
                60394, 61072, 61791, 59361, 57576, 62447, 61188, 60465, 63445, 60199,
                58895, 59563, 63389, 61496, 57635, 57831, 62486, 59373, 58306, 60178,
                60745, 63687, 62694, 63180, 62653, 60159, 59243, 59380, 58538, 61626,
                62478, 63155, 63648, 58373, 62987, 61689, 60147, 62065, 57462, 59708,
                60577, 58402, 59805, 63435, 62791, 58301, 59986, 61731, 61908, 58641,
                59026, 60398, 59654, 58040, 60555, 60973, 60057, 58665
            };

            // Fifty-eight entries follow, in array order.
            foreach (int key in scriptKeys)
            {
                vm.Add(k.dai("", key));
            }
        }
    }
}
