using System.Reflection;
using System.Runtime.Serialization;
using CalreVo.Wpf;
using ReflexClient.Common;
using ReflexClient.Models;
using ReflexClient.ViewModels;
using Xunit;

namespace ReflexClient.Tests
{
    // Data restriction of companies (WinAdminDetailRestriction): the SQL saved with the
    // restriction is the one its syntax test runs. The view model is made without its
    // constructor (it opens the user's session) and given only its model and its row.
    public class AdminDetailRestrictionCRMTests
    {
        private const BindingFlags cFlags = BindingFlags.NonPublic | BindingFlags.Instance;

        [Fact]
        public void TheCommentLinesOfTheAdvancedFilterAreNotSavedInTheRestrictionSql()
        {
            var l_VM = (VM_AdminDetailRestriction_CRM)FormatterServices.GetUninitializedObject(typeof(VM_AdminDetailRestriction_CRM));
            l_VM.Model = new modelAdminDetailRestriction { activer_filtre_avance = true, filtre_avance = "ville = 'Lyon'\n-- Lyon only" };
            dsRestriction0.crmp_restrictionRow l_Row = new dsRestriction0().crmp_restriction.Newcrmp_restrictionRow();
            typeof(VM_AdminDetailRestriction).GetField("row_DetailRestriction", cFlags).SetValue(l_VM, l_Row);
            l_VM.Demande_Expression_Filtres += (s, e) => { e.Result = "pays = 'FR'"; e.Completed = true; };

            typeof(VM_AdminDetailRestriction_CRM).GetMethod("f_Serialiser_Filtres_Heritage", cFlags).Invoke(l_VM, null);

            Assert.Equal("(pays = 'FR') AND (ville = 'Lyon')", l_Row.requete_sql);
        }
    }
}
