using System;
using System.Reflection;
using System.Runtime.Serialization;
using ReflexClient.ViewModels;
using Xunit;

namespace ReflexClient.Tests
{
    // Agenda page: moving the view before the loaded period loads the earlier events
    // (ListeEvenements_Actualisation is raised first). The view model is made without its
    // constructor (it opens the session's agenda layers); the handler stops the loading there,
    // as the base it would read is not here.
    public class PageAgendaTests
    {
        private const BindingFlags cFlags = BindingFlags.NonPublic | BindingFlags.Instance;

        [Fact]
        public void MovingTheViewBeforeTheLoadedPeriodLoadsTheEarlierEvents()
        {
            var l_VM = (VM_PageAgenda)FormatterServices.GetUninitializedObject(typeof(VM_PageAgenda));
            GC.SuppressFinalize(l_VM); // its finalizer unhooks the activities module it was never given
            typeof(ViewModelBase).GetField("_ViewModel_est_Initialise", cFlags).SetValue(l_VM, true);
            typeof(VM_PageAgenda).GetField("_viewStartDate", cFlags).SetValue(l_VM, DateTime.Today);
            typeof(VM_PageAgenda).GetField("_UTC_dt_PremierEvenement", cFlags).SetValue(l_VM, DateTime.Today.AddMonths(-6));
            DateTime l_Date_Chargee = DateTime.MinValue;
            l_VM.ListeEvenements_Actualisation += (s, e) => { l_Date_Chargee = l_VM.ViewStartDate; throw new OperationCanceledException(); };

            Record.Exception(() => l_VM.ViewStartDate = DateTime.Today.AddYears(-1));

            Assert.Equal(DateTime.Today.AddYears(-1), l_Date_Chargee);
        }
    }
}
