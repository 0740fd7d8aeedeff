/*
 * Runs the client as an unattended batch that synchronises CRM and/or CUBE data for one tenant and
 * then shuts the WPF application down. The constructor sets the UI culture and registers global
 * exception handlers. Demarrer then chains Initialiser (options, tenant database, user, licence,
 * consolidation rights, CRM lock), Synchroniser and Terminer_Batch. Every step shares the claBag
 * `bag`, whose Batch object (options and journal) is created while the command line is read. All
 * later steps log through that journal.
 */
using ReflexClient.AppLayer;
using ReflexClient.Classes;
using ReflexClient.Common;
using System;
using System.Collections;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Threading;
using CalreVo.Kernel;

namespace ReflexClient
{
  public class MainBatch
  {
    private claBag bag;
    private ClaLocalisation localisation;
    private ClaAppLayer appLayer;
    private WinForm.claWinUser winUser;
    private claRfxLN rfxLN;
    private claRfxSynchroCRM synchroCRM;
    private WinForm.ClaWin1Layer win1Layer;
    private string tenant = "";

    /// <summary>
    /// The culture comes from the stored language even when ReadLanguage fails; that failure is
    /// only traced. The handlers need Application.Current to exist, so this must run inside a
    /// started WPF application.
    /// </summary>
    public MainBatch()
    {
      this.bag = new claBag(false);
      this.localisation = this.bag.Local;
      this.bag.AddTrace("Application Start", 0);
      if (!this.localisation.ReadLanguage())
        this.bag.AddTrace("Language not ready", 0);
      Thread.CurrentThread.CurrentUICulture = new CultureInfo(this.localisation.Language);
      AppDomain.CurrentDomain.GetAssemblies();
      this.bag.AddTrace("", 1);
      AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(this.CurrentDomain_UnhandledException);
      Application.Current.DispatcherUnhandledException += new DispatcherUnhandledExceptionEventHandler(this.Current_DispatcherUnhandledException);
      TaskScheduler.UnobservedTaskException += new EventHandler<UnobservedTaskExceptionEventArgs>(this.TaskScheduler_UnobservedTaskException);
    }

    /// <summary>
    /// The application is shut down on both paths. Terminer_Batch, which releases the lock and
    /// purges temp files, runs only after a fully successful initialisation.
    /// </summary>
    public void Demarrer()
    {
      this.bag.AddTraceIn("Application start");
      if (this.Initialiser(this.bag))
      {
        this.win1Layer = new WinForm.ClaWin1Layer(this.bag.Local, this.winUser, this.appLayer);
        this.Synchroniser();
        this.Terminer_Batch();
        this.bag.AddTraceOut("Batch End");
        Application.Current.Shutdown();
      }
      else
      {
        Application.Current.Shutdown();
      }
    }

    /// <summary>
    /// The lock is removed before appLayer.Terminer because Supprimer_Lock reads the connection
    /// state and lock flags from appLayer. Purging the temp folder comes last.
    /// </summary>
    private void Terminer_Batch()
    {
      this.Supprimer_Lock();
      this.appLayer.Terminer();
      this.bag.Batch.Journal.AjouterInfo("Exit batch " + this.appLayer.Nom_BaseClient);
      this.f_Purger_Dossier_Temp();
    }

    /// <summary>
    /// The order matters. Lire_Options creates bag.Batch and sets tenant before Initialiser_CRM
    /// reads them. Initialiser_CRM creates winUser, which claRfxLN receives. The lock is taken only
    /// after the licence and consolidation checks pass. Some failing steps call appLayer.Terminer
    /// themselves, because Demarrer does no cleanup on failure.
    /// </summary>
    private bool Initialiser(claBag a)
    {
      this.bag = a;
      this.bag.AddTraceIn("Identification");
      this.bag.GlobalInfo.ModeBatch = true;
      Version version = Assembly.GetExecutingAssembly().GetName().Version;
      claGlobalInfo.Version_Produit = string.Format("Reflex Cloud {0}.{1}{2} V{3}", (object) version.Major, (object) version.Minor, (object) ReflexClient.Properties.Resources.e, (object) version.Build);
      this.bag.UserGlobalSettings.Load(this.bag.Local.Language);
      this.appLayer = new ClaAppLayer(this.bag);
      this.Lire_Options(Environment.GetCommandLineArgs());
      if (!this.Initialiser_CRM())
        return false;
      this.rfxLN = new claRfxLN(this.bag, this.appLayer, this.winUser);
      if (!this.rfxLN.Controler_Licence())
      {
        this.appLayer.Terminer();
        return false;
      }
      if (!this.Controler_Consolidation() || !this.Poser_Lock())
        return false;
      this.bag.AddTraceOut("Identification");
      return true;
    }

    /// <summary>
    /// The CRM step runs when any CRM code was given. The CUBE step also requires a connected
    /// client base.
    /// </summary>
    private void Synchroniser()
    {
      this.bag.AddTraceIn("Synchro CRM");
      this.synchroCRM = new claRfxSynchroCRM(this.bag, this.winUser, this.appLayer);
      if (this.bag.Batch.Synchronisation_CRM)
      {
        this.bag.Batch.Journal.AjouterInfo(this.localisation.GetText(Asy.IdRes, "synchronisation en cours", "Synchonisation in progess", new string[0]));
        this.synchroCRM.Synchroniser_CRM_Batch();
      }
      if (this.bag.Batch.Synchronisation_CUBE && this.appLayer.Base_Client_Connectee)
      {
        this.bag.Batch.Journal.AjouterInfo(this.localisation.GetText(Asy.IdRes, "synchroniser CUBE", "synchronize CUBE", new string[0]));
        this.Synchroniser_Cube();
      }
      this.bag.AddTraceOut("Synchro CRM");
    }

    /// <summary>
    /// The server's consolidation option chooses between the consolidation form and the cube update
    /// form. Either form is configured in batch mode (true). It runs and is closed only if
    /// configuration succeeds, and it is disposed in every case.
    /// </summary>
    private void Synchroniser_Cube()
    {
      if (this.appLayer.Registry_Srv_Option_Consolidation)
      {
        WinForm.frmCubeConso frmConso = new WinForm.frmCubeConso();
        frmConso.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
        if (frmConso.Formulaire_Configurer(this.bag, true))
        {
          frmConso.Consolider_Batch();
          frmConso.Close();
        }
        frmConso.Dispose();
      }
      else
      {
        WinForm.frmCubeMaj frmMaj = new WinForm.frmCubeMaj();
        frmMaj.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
        if (frmMaj.Formulaire_Configurer(this.bag, true))
        {
          frmMaj.Synchroniser_Cube_Batch();
          frmMaj.Close();
        }
        frmMaj.Dispose();
      }
    }

    /// <summary>
    /// The checks run in this order and stop at the first failure: tenant, login, at least one
    /// function, database, then batch user. The early checks log and return without calling
    /// appLayer.Terminer. Only a failed user load terminates the app layer here.
    /// </summary>
    private bool Initialiser_CRM()
    {
      this.bag.AddTraceIn("Initialisation CRM");
      claGlobalInfo globalInfo = this.bag.GlobalInfo;
      globalInfo.ModeJournal = false;
      if (string.IsNullOrEmpty(this.tenant))
      {
        this.bag.Batch.Journal.AjouterInfo(this.bag.Local.GetText(Asy.IdRes, "Tenant name missing", "Nom du tenant manquant", new string[0]));
        return false;
      }
      if (string.IsNullOrEmpty(this.bag.Batch.Login))
      {
        this.bag.Batch.Journal.AjouterInfo(this.bag.Local.GetText(Asy.IdRes, "login introuvable", "login not found", new string[0]));
        return false;
      }
      if (!this.bag.Batch.Synchronisation_CRM && !this.bag.Batch.Synchronisation_CUBE)
      {
        this.bag.Batch.Journal.AjouterInfo(this.bag.Local.GetText(Asy.IdRes, "Function not specified", "Fonction non spécifiée", new string[0]));
        return false;
      }
      if (!this.Initialiser_Base())
        return false;
      this.winUser = new WinForm.claWinUser(this.bag, this.appLayer);
      if (!this.winUser.Charger_User_Batch())
      {
        this.bag.Batch.Journal.AjouterInfo("base not loaded" + this.appLayer.Nom_BaseClient);
        this.appLayer.Terminer();
        return false;
      }
      this.appLayer.UserBaseSettings.Load_User(this.bag.UserInfo.Profil_CRM_Acceder);
      this.bag.AddTraceOut("Initialisation CRM");
      return true;
    }

    /// <summary>
    /// Initialize's result is returned unchanged. On failure, the journal entry differs according
    /// to whether the client base got connected, and appLayer.ErrorMsg is logged after it.
    /// </summary>
    private bool Initialiser_Base()
    {
      this.bag.AddTrace("Database initialisation", 0);
      this.appLayer.Liste_Cube_Licence = ReflexCube.claAppCubeProvider.Liste_Cube_Licence;
      bool flag = this.appLayer.Initialize(this.tenant);
      if (flag)
        this.bag.Batch.Journal.AjouterInfo("Base" + this.tenant + " tenant ok => Version Id_Base = " + this.appLayer.Registry_Id_base.ToString());
      else if (this.appLayer.Base_Client_Connectee)
      {
        this.bag.Batch.Journal.AjouterWarning("Base" + this.tenant + " error ?");
        this.bag.Batch.Journal.AjouterWarning(this.appLayer.ErrorMsg);
      }
      else
      {
        this.bag.Batch.Journal.AjouterWarning("tenant" + this.tenant);
        this.bag.Batch.Journal.AjouterWarning(this.appLayer.ErrorMsg);
      }
      return flag;
    }

    /// <summary>
    /// Access passes when the server has no consolidation option. With the option set, a licence
    /// without consolidation is refused. Access also passes when Id_Env is 1 or less, the user is a
    /// super user, or the base type is not PRODUCTION; every other case is refused. Each refusal
    /// logs and terminates the app layer.
    /// </summary>
    private bool Controler_Consolidation()
    {
      if (!this.appLayer.Registry_Srv_Option_Consolidation)
        return true;
      if (!this.bag.UserLicence.Option_Consolidation)
      {
        string text = this.bag.Local.GetText(Asy.IdRes, "Consolidation non autorisée", "Consolidation not authorized", new string[0]);
        this.bag.Batch.Journal.AjouterInfo(text);
        this.bag.Batch.Journal.AjouterInfo("Purge CUBE done for NOT PRODUCTION ENV " + this.appLayer.Nom_BaseClient);
        this.appLayer.Terminer();
        return false;
      }
      if (this.bag.UserInfo.Id_Env <= 1 || this.bag.UserInfo.SuperUser || this.appLayer.Type_Base_Consolidation != eTypeBaseConsolidation.PRODUCTION)
        return true;
      string text1 = this.bag.Local.GetText(Asy.IdRes, "Superviseur connect", "Administrateur connecté", new string[0]);
      this.bag.Batch.Journal.AjouterInfo(text1);
      this.bag.Batch.Journal.AjouterInfo("Purge CUBE done for NOT PRODUCTION ENV " + this.appLayer.Nom_BaseClient);
      this.appLayer.Terminer();
      return false;
    }

    /// <summary>
    /// Every argument is lowercased first, so tenant, login and function codes are all lowercase.
    /// GetCommandLineArgs also returns the program path as its first element, and that element goes
    /// through the same tests.
    /// </summary>
    private void Lire_Options(string[] commandLineArgs)
    {
      string login = "";
      this.bag.AddTraceIn("Initialisation des options");
      ArrayList arrayList = new ArrayList();
      int index = 0;
      while (index < commandLineArgs.Length)
      {
        string lower = commandLineArgs[index].ToLower();
        // The first three characters are skipped. For example, "-t:demo" gives tenant
        // "tenantdemo".
        if (lower.StartsWith("-t"))
          this.tenant = "tenant" + lower.Substring(3);
        else if (lower.StartsWith("-l") && lower.Length > 3)
          login = lower.Substring(3);
        else if (lower.StartsWith("-cltr") && lower.Length > 6)
        {
          // The first six characters are skipped. For example, "-cltr:appli0,-cube1" yields the
          // codes "appli0" and "-cube1".
          string fonctions = lower.Substring(6);
          if (fonctions.IndexOf(',') == -1)
          {
            arrayList.Add(fonctions);
          }
          else
          {
            string[] strArray = fonctions.Split(',');
            for (int i = 0; i <= strArray.Length - 1; ++i)
              arrayList.Add(strArray[i]);
          }
        }
        ++index;
      }
      // A fresh claBatch replaces any earlier one. The CRM level starts at -1 and stays there
      // unless cubec1 to cubec3 is given.
      this.bag.Batch = new claBatch();
      this.bag.Batch.Login = login;
      this.bag.Batch.Synchronisation_CRM_Level = (short) -1;
      IEnumerator enumerator = arrayList.GetEnumerator();
      try
      {
        while (enumerator.MoveNext())
        {
          string fonction = (string) enumerator.Current;
          // Codes accumulate, and unknown codes are ignored. Later level codes overwrite earlier
          // ones: "cubec1,cubec3" ends with level 2. -cube0 sets both consolidation phases, and
          // -cube1 and -cube2 set one phase each.
          switch (fonction)
          {
            case "appli0":
              this.bag.Batch.Synchronisation_CRM = true;
              continue;
            case "cubec1":
              this.bag.Batch.Synchronisation_CRM = true;
              this.bag.Batch.Synchronisation_CRM_Level = (short) 0;
              continue;
            case "cubec2":
              this.bag.Batch.Synchronisation_CRM = true;
              this.bag.Batch.Synchronisation_CRM_Level = (short) 1;
              continue;
            case "cubec3":
              this.bag.Batch.Synchronisation_CRM = true;
              this.bag.Batch.Synchronisation_CRM_Level = (short) 2;
              continue;
            case "cubec4":
              this.bag.Batch.Synchronisation_CRM = true;
              this.bag.Batch.Synchronisation_CRM_ERP = true;
              continue;
            case "-cube0":
              this.bag.Batch.Synchronisation_CUBE = true;
              this.bag.Batch.Consolidation_Phase_1 = true;
              this.bag.Batch.Consolidation_Phase_2 = true;
              continue;
            case "-cube1":
              this.bag.Batch.Synchronisation_CUBE = true;
              this.bag.Batch.Consolidation_Phase_1 = true;
              continue;
            case "-cube2":
              this.bag.Batch.Synchronisation_CUBE = true;
              this.bag.Batch.Consolidation_Phase_2 = true;
              continue;
            case "-cuberaz":
              this.bag.Batch.RAZ_Synchro_CUBE = true;
              continue;
            default:
              continue;
          }
        }
      }
      finally
      {
        if (enumerator is IDisposable disposable)
          disposable.Dispose();
      }
      this.bag.AddTraceOut("Initialisation des options");
    }

    /// <summary>
    /// A lock is needed only for CRM synchronisation, so a CUBE-only run always passes. On failure
    /// the lock error is logged and the app layer is terminated.
    /// </summary>
    private bool Poser_Lock()
    {
      this.bag.AddTraceIn("Lock user");
      if (this.bag.Batch.Synchronisation_CRM && !this.appLayer.Lock.Poser_Lock_Acces_CRM_Local())
      {
        this.bag.Batch.Journal.AjouterWarning(this.appLayer.Lock.ErrorMsg);
        this.bag.Batch.Journal.AjouterInfo("Exit and free RFX" + this.appLayer.Nom_BaseClient);
        this.appLayer.Terminer();
        return false;
      }
      this.bag.AddTraceOut("Lock user");
      return true;
    }

    /// <summary>
    /// The null check lets the exception handlers call this before Initialiser has created
    /// appLayer. The lock is removed only when this instance's local CRM lock is recorded as set.
    /// </summary>
    private void Supprimer_Lock()
    {
      if (this.appLayer == null || !this.appLayer.Base_Client_Connectee)
        return;
      if (this.appLayer.Lock.Lock_Local_Acces_CRM_Pose)
        this.appLayer.Lock.Supprimer_Lock_Acces_CRM_Local();
    }

    /// <summary>
    /// Files are deleted recursively under the temp path's ReflexClient folder. The directories
    /// themselves are left in place, and a missing folder is simply skipped.
    /// </summary>
    public void f_Purger_Dossier_Temp()
    {
      string path = string.Empty;
      path = Path.GetTempPath() + "ReflexClient";
      if (!Directory.Exists(path))
        return;
      string[] files = Directory.GetFiles(path, "*.*", SearchOption.AllDirectories);
      for (int index = 0; index < files.Length; ++index)
        FileTools.Delete_Permanently(files[index]);
    }

    /// <summary>
    /// Each part sits in its own empty catch. A failure to log or to release the lock therefore
    /// cannot stop the shutdown that follows.
    /// </summary>
    public void OnApplicationError(Exception ex, string source)
    {
      string text = string.Empty;
      try
      {
        text = "On Application Error " + source + " err: " + ex.ToString();
        this.bag.AddTrace(text, 0);
        this.bag.Batch.Journal.AjouterWarning(text);
      }
      catch
      {
      }
      try
      {
        this.Supprimer_Lock();
      }
      catch
      {
      }
      Application.Current.Shutdown();
    }

    /// <summary>
    /// One level of InnerException is unwrapped, because UnobservedTaskExceptionEventArgs carries
    /// an AggregateException. Unlike OnApplicationError, this only logs: it does not release the
    /// lock or shut down.
    /// </summary>
    public void OnTaskError(Exception ex)
    {
      if (ex.InnerException != null)
        ex = ex.InnerException;
      try
      {
        string text = "On Task Error : " + ex.ToString();
        this.bag.AddTrace(text, 0);
        this.bag.Batch.Journal.AjouterWarning(text);
      }
      catch
      {
      }
    }

    private void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
    {
      this.OnApplicationError((Exception) e.ExceptionObject, "AppDomain.CurrentDomain.UnhandledException");
    }

    private void Current_DispatcherUnhandledException(object sender, DispatcherUnhandledExceptionEventArgs e)
    {
      this.OnApplicationError(e.Exception, "Current_DispatcherUnhandledException");
    }

    private void TaskScheduler_UnobservedTaskException(object sender, UnobservedTaskExceptionEventArgs e)
    {
      this.OnTaskError(e.Exception);
    }
  }
}
