/*
 * Builds a list of text entries in vm, each made by joining strings from k.dai with the caller's
 * arguments. LoadScript_CreateFunctions replaces vm with a new ArrayList and adds one entry
 * through xc. xa, xb, xe, xf, xg and xh each append entries to whatever list vm holds, while xd
 * returns its composed string instead of appending it.
 */
using System.Collections;

namespace ReflexClient.Common
{
    public partial class claDataBaseScripts
    {
        #region CreateFunctions

        #region Load_CreateFunctions
        /// <summary>
        /// LoadScript_CreateFunctions
        /// </summary>
        public void LoadScript_CreateFunctions()
        {
            // Replacing the list drops every earlier entry, so xc's entry becomes the first.
            vm = new ArrayList();
            string vb = k.dai("", 63641);
            xc(k.dai("", 60715), vb);
        }
        #endregion

        #region xa
        /// <summary>
        /// xa
        /// </summary>
        private void xa()
        {
            // xj is called before this method appends its own entry.
            xj(k.dai("", 58932));
            string vd = k.dai("", 59854);
            vm.Add((object)vd);
        }
        #endregion

        #region xb
        /// <summary>
        /// xb
        /// </summary>
        private void xb(string vc)
        {
            string vd = k.dai("", 59923);
            vm.Add((object)vd);
            vd = k.dai("", 59371);
            vm.Add((object)vd);
            // Three entries are appended in this order, with vc joined onto the end of the third.
            vm.Add((object)(k.dai("", 61380) + vc));
        }
        #endregion

        #region xc
        /// <summary>
        /// xc
        /// </summary>
        private void xc(string var, string var_sql)
        {
            // No separators are added here: with var "A" and var_sql "B" the entry is the first
            // k.dai string, then "A", the second, "B", the third.
            string per_num_regexp = k.dai("", 63095) + var + k.dai("", 60566) + var_sql + k.dai("", 60316);
            vm.Add((object)per_num_regexp);
        }
        #endregion

        #region xd
        /// <summary>
        /// xd
        /// </summary>
        private string xd(string champ_tri, string sens_tri)
        {
            string fragment = k.dai("", 62161);
            string per_num_regexp = k.dai("", 61437) + fragment + k.dai("", 60810);
            // fragment appears four times, champ_tri twice, sens_tri once. The result goes back to
            // the caller and is not added to vm.
            per_num_regexp = per_num_regexp + k.dai("", 62649) + fragment + k.dai("", 62870) + champ_tri + k.dai("", 62766) + sens_tri + k.dai("", 61558) + fragment + k.dai("", 60883) + champ_tri + k.dai("", 58686) + fragment + k.dai("", 62658);
            return per_num_regexp;
        }
        #endregion

        #region xe
        /// <summary>
        /// xe
        /// </summary>
        private void xe(string champ_var, string var_sql)
        {
            // var_sql is inserted twice, and champ_var comes last.
            vm.Add((object)(k.dai("", 58475) + var_sql + k.dai("", 59638) + var_sql + k.dai("", 60486) + champ_var));
        }
        #endregion

        #region xf
        /// <summary>
        /// xf
        /// </summary>
        private void xf(string champ1, string champ2)
        {
            vm.Add((object)(k.dai("", 62783) + champ2 + k.dai("", 59141) + champ1 + k.dai("", 58281) + champ2));
        }
        #endregion

        #region xg
        /// <summary>
        /// xg
        /// </summary>
        private void xg(string champ, string var_sql, int val)
        {
            // val is turned into text with ToString, so 12 becomes "12".
            vm.Add((object)(k.dai("", 58801) + champ + k.dai("", 59953) + var_sql + k.dai("", 59454) + val.ToString() + k.dai("", 58454)));
        }
        #endregion

        #region xh
        /// <summary>
        /// xh
        /// </summary>
        private void xh(string cle, string champ2, string champ1)
        {
            var val = k.dai("", 62335);
            // champ2 fills placeholder {1} and champ1 fills {2}, the reverse of the parameter
            // order. An index above {2} in the format makes string.Format throw FormatException.
            vm.Add((object)string.Format(val, (object)cle, (object)champ2, (object)champ1));
        }
        #endregion
        #endregion
    }
}
