using System;
using System.Reflection;
using System.Runtime.Serialization;
using ReflexClient.Models;
using ReflexClient.ViewModels;
using Xunit;

namespace ReflexClient.Tests
{
    // Profile administration (WinAdminDetailProfil): each right the window saves from its box
    // ("1"/"0" under its registry key) is read back into that box when the profile is opened.
    // The view model is made without its constructor (it opens the user's session) and given
    // only its model.
    public class AdminProfilTests
    {
        private const BindingFlags cFlags = BindingFlags.NonPublic | BindingFlags.Instance;
        private static readonly MethodInfo mLire = typeof(VM_AdminDetailProfil).GetMethod("fp_Affecter_cmp_Enregis", cFlags, null, new[] { typeof(eCleProfilRegis), typeof(string) }, null);
        private static readonly MethodInfo mEcrire = typeof(VM_AdminDetailProfil).GetMethod("fp_Affecter_cmp_Enregis", cFlags, null, new[] { typeof(eCleProfilRegis) }, null);

        private static VM_AdminDetailProfil Nouveau_VM(bool p_Toutes_Cochees)
        {
            var l_VM = (VM_AdminDetailProfil)FormatterServices.GetUninitializedObject(typeof(VM_AdminDetailProfil));
            l_VM.Model = new modelAdminDetailProfil();
            if (p_Toutes_Cochees)
                foreach (PropertyInfo l_Prop in typeof(modelAdminDetailProfil).GetProperties())
                    if (l_Prop.PropertyType == typeof(bool) && l_Prop.CanWrite) l_Prop.SetValue(l_VM.Model, true);
            return l_VM;
        }

        [Fact]
        public void EveryRightSavedIsReadBackWhenTheProfileIsOpened()
        {
            foreach (eCleProfilRegis l_Cle in Enum.GetValues(typeof(eCleProfilRegis)))
            {
                if ((string)mEcrire.Invoke(Nouveau_VM(true), new object[] { l_Cle }) != "1")
                    continue; // no box for this key

                VM_AdminDetailProfil l_VM = Nouveau_VM(false);
                mLire.Invoke(l_VM, new object[] { l_Cle, "1" });
                Assert.True((string)mEcrire.Invoke(l_VM, new object[] { l_Cle }) == "1", l_Cle + " is saved but not read back");
            }
        }
    }
}
