/*
 * Builds a list in vm by calling k.dai with an empty first argument and a numeric second argument,
 * then adding each result in turn. The numbers are fixed in the code, so the contents and order of
 * the list depend only on what k.dai and xd return. vm receives the results in the same order as
 * the calls appear.
 */
using System.Data.SqlClient;

namespace ReflexClient.Common
{
    public partial class claDataBaseScripts
    {
        /// <summary>
        /// Makes 40 Add calls on vm and never clears or checks it first, so a second call to wr
        /// appends all 40 entries again after the first set. Each entry's position is set by its
        /// place in this sequence.
        /// </summary>
        private void wr()
        {
            string spt = k.dai("", 57881);
            vm.Add(spt);
            spt = k.dai("", 59375);
            vm.Add(spt);
            spt = k.dai("", 60671);
            vm.Add(spt);
            spt = k.dai("", 59948);
            vm.Add(spt);
            spt = k.dai("", 59839);
            vm.Add(spt);
            spt = k.dai("", 57921);
            vm.Add(spt);
            spt = k.dai("", 63051);
            vm.Add(spt);
            spt = k.dai("", 61892);
            vm.Add(spt);
            spt = k.dai("", 61794);
            vm.Add(spt);
            spt = k.dai("", 57697);
            vm.Add(spt);
            spt = k.dai("", 63097);
            vm.Add(spt);
            spt = k.dai("", 58234);
            vm.Add(spt);
            spt = k.dai("", 57724);
            vm.Add(spt);
            spt = k.dai("", 58505);
            vm.Add(spt);
            spt = k.dai("", 58170);
            vm.Add(spt);
            spt = k.dai("", 59446);
            vm.Add(spt);
            spt = k.dai("", 60253);
            vm.Add(spt);
            spt = k.dai("", 61809);
            vm.Add(spt);
            spt = k.dai("", 62249);
            vm.Add(spt);
            spt = k.dai("", 62707);
            vm.Add(spt);
            spt = k.dai("", 63131);
            vm.Add(spt);
            spt = k.dai("", 62396);
            vm.Add(spt);
            spt = k.dai("", 62706);
            vm.Add(spt);
            spt = k.dai("", 62476);
            vm.Add(spt);
            spt = k.dai("", 61675);
            vm.Add(spt);
            spt = k.dai("", 59164);
            vm.Add(spt);
            spt = k.dai("", 61588);
            vm.Add(spt);
            spt = k.dai("", 59934);
            vm.Add(spt);
            spt = k.dai("", 62565);
            vm.Add(spt);
            spt = k.dai("", 61814);
            vm.Add(spt);
            spt = k.dai("", 60164);
            vm.Add(spt);
            spt = k.dai("", 62836);
            vm.Add(spt);
            spt = k.dai("", 61769);
            vm.Add(spt);
            spt = k.dai("", 58583);
            vm.Add(spt);
            // The 35th entry is the only one not added straight from k.dai. Two k.dai results are
            // passed to xd, and what xd returns is added in their place.
            spt = xd(k.dai("", 60907), k.dai("", 61198));
            vm.Add(spt);
            spt = k.dai("", 62117);
            vm.Add(spt);
            spt = k.dai("", 62005);
            vm.Add(spt);
            spt = k.dai("", 62528);
            vm.Add(spt);
            spt = k.dai("", 58225);
            vm.Add(spt);
            // This is the 40th and last entry. Any code that reads vm by count or position must
            // change along with this sequence.
            spt = k.dai("", 61537);
            vm.Add(spt);
        }
    }
}
