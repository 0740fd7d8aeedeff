using System.Threading;
using ReflexClient.Classes;
using ReflexClient.Common;
using Xunit;

namespace ReflexClient.Tests
{
    // Synchronisation timer (claRfxTimer): an immediate start asked while the worker of the
    // previous start still runs starts no second worker beside it.
    [Collection("UserSettingsFolder")]
    public class RfxTimerTests
    {
        // No window runs the timer here: the worker's end is not posted back.
        private class ContexteSansRetour : SynchronizationContext
        {
            public override void Post(SendOrPostCallback d, object state) { }
        }

        [Fact]
        public void AnImmediateStartStartsNoSecondWorkerWhileOneRuns()
        {
            SynchronizationContext l_Avant = SynchronizationContext.Current;
            SynchronizationContext.SetSynchronizationContext(new ContexteSansRetour());
            var l_Timer = new claRfxTimer(new claBag(false), null, null);
            var l_Entre = new SemaphoreSlim(0);
            var l_Libere = new ManualResetEventSlim(false);
            l_Timer.Declencheur_Synchro_Agenda += (s, e) => { l_Entre.Release(); l_Libere.Wait(); e.Completed = true; };
            try
            {
                l_Timer.Declenchement_Agenda_Eclair = true;
                l_Timer.Demarrer(true);
                Assert.True(l_Entre.Wait(5000));
                l_Timer.Declenchement_Agenda_Eclair = true;
                l_Timer.Demarrer(true);
                Assert.False(l_Entre.Wait(1000), "a second worker synchronises beside the first");
            }
            finally
            {
                l_Libere.Set();
                SynchronizationContext.SetSynchronizationContext(l_Avant);
            }
        }
    }
}
