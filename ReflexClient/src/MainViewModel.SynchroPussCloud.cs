/*
 * Runs synchronisation operations on a background thread and hands each Task<bool> result to a
 * matching lowercase handler through ContinueWith. When the caller supplies a callback, it is
 * invoked with null on the captured synchronization context, after that handler has finished. The
 * first five methods differ only in which operation and argument they start. The last one takes an
 * input lock, checks the CRM and contact locks, releases the input lock if either check fails, and
 * otherwise runs the synchronisation.
 */
using System;
using System.Threading.Tasks;
using ReflexClient.ViewModels;

namespace ReflexClient {

    public partial class MainViewModel : ReflexClient.ViewModels.ViewModelBase {
        private async void OnSynchroniserPussCloud_CallBack(Action<object> callBack)
        {
            // The handler continuation runs on a thread-pool thread, not the caller's context, so
            // it executes even when the operation faulted and must inspect r itself.
            Task tache = Task.Run(() => OnSynchroniserPussCloud(true)).ContinueWith(delegate(Task<bool> r)
            {
                onSynchroniserPussCloud_CallBack(r);
            });
            if (callBack != null)
            {
                // FromCurrentSynchronizationContext throws if the calling thread has no
                // synchronization context, so the callback branch needs a UI-style caller.
                await tache.ContinueWith(t => callBack(null), TaskScheduler.FromCurrentSynchronizationContext());
            }
        }

        private async void OnSynchroniserRepertoire_CallBack(Action<object> callBack)
        {
            Task tache = Task.Run(() => OnSynchroniserRepertoire(false)).ContinueWith(delegate(Task<bool> r)
            {
                onSynchroniserRepertoire_CallBack(r);
            });
            if (callBack != null)
            {
                await tache.ContinueWith(t => callBack(null), TaskScheduler.FromCurrentSynchronizationContext());
            }
        }

        private async void OnSynchroniserPussCloudApiCEGID_CallBack_Commentaire(Action<object> callBack)
        {
            // Same operation as the method below, except it passes true instead of false.
            Task tache = Task.Run(() => OnSynchroniserPussCloud_CEGID(true)).ContinueWith(delegate(Task<bool> r)
            {
                onSynchroniserPussCloud_CEGID_CallBack(r);
            });
            if (callBack != null)
            {
                await tache.ContinueWith(t => callBack(null), TaskScheduler.FromCurrentSynchronizationContext());
            }
        }

        private async void OnSynchroniserPussCloudApiCEGID_CallBack(Action<object> callBack)
        {
            Task tache = Task.Run(() => OnSynchroniserPussCloud_CEGID(false)).ContinueWith(delegate(Task<bool> r)
            {
                onSynchroniserPussCloud_CEGID_CallBack(r);
            });
            if (callBack != null)
            {
                await tache.ContinueWith(t => callBack(null), TaskScheduler.FromCurrentSynchronizationContext());
            }
        }

        private async void OnSynchroniserPussCloud_CallBack_ConfigInit(Action<object> callBack)
        {
            // The configuration-initialisation operation is started with a null argument.
            Task tache = Task.Run(() => OnSynchroniserPussCloud_ConfigInit(null)).ContinueWith(delegate(Task<bool> r)
            {
                onSynchroniserPussCloud_ConfigInit_CallBack(r);
            });
            if (callBack != null)
            {
                await tache.ContinueWith(t => callBack(null), TaskScheduler.FromCurrentSynchronizationContext());
            }
        }

        private async void OnSynchroniserPussCloud_AvecVerrou()
        {
            // Nothing happens unless the input lock is acquired.
            if (this.Application_Verrouiller_Saisie("", true))
            {
                if (!Synchronisation_Controler_Verrou_CRM(false))
                {
                    // The input lock is released on each failed check; the success branch does not
                    // release it in this method.
                    Application_Deverrouiller_Saisie();
                }
                else if (!Synchronisation_Controler_Verrou_Contact(false))
                {
                    Application_Deverrouiller_Saisie();
                }
                else
                {
                    // Uses the parameterless overload, unlike the callback variant above, which
                    // passes true.
                    await Task.Run(() => OnSynchroniserPussCloud()).ContinueWith(delegate(Task<bool> r)
                    {
                        onSynchroniserPussCloud_CallBack(r);
                    });
                }
            }
        }
    }
}
