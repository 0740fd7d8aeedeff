/*
 * Appends a fixed sequence of 38 string items to vm through one private method of the partial
 * claDataBaseScripts class; only the 29th item varies, taking the value of vn at call time.
 */
namespace ReflexClient.Common
{
    public partial class claDataBaseScripts
    {
        /// <summary>
        /// Items reach vm in exactly the order written, and the method neither clears nor checks vm
        /// before adding.
        /// </summary>
        private void wp()
        {
            // The single local data is reassigned before each Add, so no item carries over text
            // from an earlier one.
            string data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            // In C# string concatenation a null vn contributes no text instead of throwing.
            data = "" + vn + "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            vm.Add(data);
            data = "";
            // This is the 38th and last item; adding or removing items above would move the
            // position of every later item.
            vm.Add(data);
        }
    }
}
