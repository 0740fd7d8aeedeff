/*
 * Appends SQL script fragments to the shared vm list: table-creation lines, an UPDATE header, and
 * privilege bit values.
 */
using System;

namespace ReflexClient.Common
{
    public partial class claDataBaseScripts
    {
        private void TableCreatePrim(string p_TableName, int p_IdLength = 15)
        {
            vm.Add(string.Format("CREATE TABLE {0} ({1} INT IDENTITY NOT NULL PRIMARY KEY,", p_TableName, p_IdLength));
            vm.Add(string.Format("DateCrea DATETIME NOT NULL {0}", p_TableName));
        }

        private void TableFeedPrim(string p_NomTable)
        {
            vm.Add("UPDATE " + p_NomTable);
        }

        private void AjoutPrivilege(ePrivilege p_enmPrivilege, bool p_blnComma)
        {
            // Each privilege maps to one bit, using the enum value minus one as the exponent, so a
            // value of 3 gives 2^2 = 4.
            long longDbValorisation = Convert.ToInt64(Math.Pow(2, (short)(p_enmPrivilege - 1)));

            // The flag chooses whether the value is joined with a plus or a comma.
            if (p_blnComma)
            {
                vm.Add(string.Format(" + {0} ", longDbValorisation));
            }
            else
            {
                vm.Add(string.Format(", {0}", longDbValorisation));
            }
        }
    }
}
