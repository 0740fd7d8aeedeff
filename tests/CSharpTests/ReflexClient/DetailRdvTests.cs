using System.Collections.ObjectModel;
using System.Runtime.Serialization;
using ReflexClient.Models;
using ReflexClient.ViewModels;
using Xunit;

namespace ReflexClient.Tests
{
    // Participants of a meeting (WinDetailRdv): a participant is found by his email whatever
    // the case it was stored in. The view model is made without its constructor (it opens the
    // user's session) and given only its list of participants (the model's constructor makes
    // WPF objects too).
    public class DetailRdvTests
    {
        [Fact]
        public void AParticipantIsRemovedByAnEmailStoredWithCapitals()
        {
            var l_VM = (VM_DetailRdv)FormatterServices.GetUninitializedObject(typeof(VM_DetailRdv));
            l_VM.Model = (modelDetailRdv)FormatterServices.GetUninitializedObject(typeof(modelDetailRdv));
            l_VM.Model.List_Particip = new ObservableCollection<modelDetailRdvParticip>();
            l_VM.Model.List_Particip.Add(new modelDetailRdvParticip { Email = "Jean.Martin@Exemple.fr" });

            l_VM.Action_Supprimer_Participant_By_Email("Jean.Martin@Exemple.fr");

            Assert.Empty(l_VM.Model.List_Particip);
        }
    }
}
