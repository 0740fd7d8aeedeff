using System.Reflection;
using System.Runtime.Serialization;
using ReflexClient.Common;
using Xunit;

namespace ReflexClient.Tests
{
    // Options of the batch mode (batch -t:tenant -l:login -cltr:functions), read by MainBatch.Lire_Options.
    // MainBatch's constructor hooks the WPF application, which Mono lacks: the object is made
    // without it and given only the bag the options are read into. The batch settings write their
    // journal in the user's settings folder, which other tests move: same collection as theirs.
    [Collection("UserSettingsFolder")]
    public class MainBatchOptionsTests
    {
        private static claBag Lire_Options(out string p_Tenant, params string[] p_Args)
        {
            MainBatch l_Batch = (MainBatch)FormatterServices.GetUninitializedObject(typeof(MainBatch));
            claBag l_Bag = new claBag(false);
            typeof(MainBatch).GetField("bag", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(l_Batch, l_Bag);
            typeof(MainBatch).GetField("tenant", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(l_Batch, "");
            typeof(MainBatch).GetMethod("Lire_Options", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(l_Batch, new object[] { p_Args });
            p_Tenant = (string)typeof(MainBatch).GetField("tenant", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(l_Batch);
            return l_Bag;
        }

        [Fact]
        public void TheFunctionsAfterCltrAreSelectedWhateverTheirCase()
        {
            claBag l_Bag = Lire_Options(out string l_Tenant, "ReflexClient.exe", "batch", "-t:Acme", "-l:Admin", "-CLTR:CubeC2,-Cube0");

            Assert.Equal("tenantacme", l_Tenant);
            Assert.Equal("admin", l_Bag.Batch.Login);
            Assert.True(l_Bag.Batch.Synchronisation_CRM);
            Assert.Equal((short)1, l_Bag.Batch.Synchronisation_CRM_Level);
            Assert.True(l_Bag.Batch.Synchronisation_CUBE);
            Assert.True(l_Bag.Batch.Consolidation_Phase_1);
            Assert.True(l_Bag.Batch.Consolidation_Phase_2);
        }

        [Fact]
        public void WithoutCltrNoFunctionIsSelected()
        {
            claBag l_Bag = Lire_Options(out _, "ReflexClient.exe", "batch", "-t:acme", "-l:admin");

            Assert.False(l_Bag.Batch.Synchronisation_CRM);
            Assert.False(l_Bag.Batch.Synchronisation_CUBE);
            Assert.Equal((short)-1, l_Bag.Batch.Synchronisation_CRM_Level);
        }
    }
}
