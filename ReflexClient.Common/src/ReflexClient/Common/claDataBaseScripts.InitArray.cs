/*
 * Passes eleven strings to vm.Add in one fixed sequence, each got from k.dai with an empty first
 * argument and its own number.
 */
using System;

namespace ReflexClient.Common
{
    public partial class claDataBaseScripts
    {
        #region Methods

        /// <summary>
        /// Each result goes to vm.Add right after its call, so the order of these calls is the
        /// order vm.Add receives them.
        /// </summary>
        private void m_InitArray()
        {
            String sValue = k.dai("", 62987);

            vm.Add(sValue);

            sValue = k.dai("", 60933);
            vm.Add(sValue);

            sValue = k.dai("", 62046);
            vm.Add(sValue);

            sValue = k.dai("", 59550);
            vm.Add(sValue);

            sValue = k.dai("", 57607);
            vm.Add(sValue);

            sValue = k.dai("", 57626);
            vm.Add(sValue);

            sValue = k.dai("", 59922);
            vm.Add(sValue);

            sValue = k.dai("", 63479);
            vm.Add(sValue);

            sValue = k.dai("", 58918);
            vm.Add(sValue);

            sValue = k.dai("", 60979);
            vm.Add(sValue);

            // The method returns nothing, so its only effect is through vm.Add.
            sValue = k.dai("", 61206);
            vm.Add(sValue);
        }

        #endregion
    }
}
