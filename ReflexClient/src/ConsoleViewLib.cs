/*
 * Opens the client's log files in a text viewer window. Each public entry point builds a path from
 * the client base name held by the application layer, under either the per-user application-data
 * folder or a LOG export folder. It then passes that path and a title to m_OpenLogFile, which
 * creates, sizes and shows the window. The bag supplies the localisation used for the search-hint
 * title.
 */
using System;
using System.IO;

using CalreVo.Kernel;
using CalreVo.Wpf;

using ReflexClient.AppLayer;
using ReflexClient.Common;

/// <summary>
/// Ouverture des fichiers de log du client dans la visionneuse de texte
/// </summary>
internal partial class ConsoleViewLib
{
  private claBag m_oBag;
  private ClaAppLayer m_oAppLayer;

  public ConsoleViewLib(claBag p_Bag, ClaAppLayer p_AppLayer)
  {
    this.m_oBag = p_Bag;
    this.m_oAppLayer = p_AppLayer;
  }

  public void m_OpenErrorLogFile(ReflexClient.WindowBase p_Owner = null)
  {
    try
    {
      string l_FullFileName = claXmlIniManager.Get_UserAppData_Path();

      // Replace removes every ".exe" in the base name, so "ReflexABC.exe" gives
      // "ReflexABC_ClientErrorLog.txt". The file opens non-modally, scrolled to its end, and any
      // exception from building the path or opening it is swallowed.
      l_FullFileName = Path.Combine(l_FullFileName, this.m_oAppLayer.Nom_BaseClient.Replace(".exe", "") + "_ClientErrorLog.txt");

      string l_Titre = this.m_oBag.Local.GetText(ReflexClient.Asy.IdRes, "Cliquez CTRL + F pour lancer une recherche", "Cliquez CTRL + F pour lancer une recherche", new string[] {});

      this.m_OpenLogFile(l_FullFileName, l_Titre, false, false, true, p_Owner);
    }
    catch{}
  }

  public void m_OpenOldDataCacheFile(ReflexClient.WindowBase p_Owner = null)
  {
    try
    {
      string l_FullFileName = claXmlIniManager.Get_UserAppData_Path();

      // The first "Reflex".Length characters are cut from the whole base name, so "ReflexABC.exe"
      // gives "OldABC.exeFile65001_ClientLog.rtx". A name shorter than six characters throws, and
      // the catch below ends the call silently.
      l_FullFileName = Path.Combine(l_FullFileName, $"Old{this.m_oAppLayer.Nom_BaseClient.Substring("Reflex".Length)}File65001_ClientLog.rtx");

      string l_Titre = this.m_oBag.Local.GetText(ReflexClient.Asy.IdRes, "Cliquez CTRL + F pour lancer une recherche", "Cliquez CTRL + F pour lancer une recherche", new string[] {});

      this.m_OpenLogFile(l_FullFileName, l_Titre, false, false, true, p_Owner);
    }
    catch{}
  }

  /// <summary>
  /// Opens modally with no owner, so the viewer is maximized and blocks until it is closed.
  /// </summary>
  public void m_OpenCurrentLog()
  {
    this.m_OpenCurrentLogFile(true, null);
  }

  /// <summary>
  /// Journal de l'application, là où ClaAppLayer.Ouvrir_Fichier_Journal l'écrit (dossier LOG, nom de
  /// la base sans son préfixe, "_Appli.log").
  /// </summary>
  internal void m_OpenCurrentLogFile(bool p_IsModal, ReflexClient.WindowBase p_Owner)
  {
    string l_Nom = this.m_oAppLayer.Nom_BaseClient ?? "";
    // A null base name counts as empty. A name that does not start with ct.ReflexBaseName opens
    // nothing.
    if (!l_Nom.StartsWith(ct.ReflexBaseName)) return;

    string l_FullFileName = Path.Combine(dicTypeExportFichier.claTypeExportFichier.ObtenirCheminDossierExportVS2015("LOG"), l_Nom.Substring(ct.ReflexBaseName.Length) + "_Appli.log");
    this.m_OpenLogFile(l_FullFileName, Path.GetFileName(l_FullFileName), false, p_IsModal, true, p_Owner);
  }

  internal void m_OpenLogFile(string p_File, string p_Titre, bool p_IsMarkdown, bool p_IsModal = true, bool p_ScrollToEndAtOpening = false, ReflexClient.WindowBase p_Owner = null)
  {
    try
    {
      vswFileTextViewer l_LogViewerWin = new vswFileTextViewer();

      l_LogViewerWin.Titre = p_Titre;
      l_LogViewerWin.FilePath = p_File;
      l_LogViewerWin.IsMarkdown = p_IsMarkdown;
      l_LogViewerWin.ScrollToEndAtOpening = p_ScrollToEndAtOpening;
      l_LogViewerWin.Width = 1400d;

      // Without an owner the window is maximized, which overrides the 1400 width set above.
      if(p_Owner != null)
        l_LogViewerWin.Owner = p_Owner;

      else
        l_LogViewerWin.WindowState = System.Windows.WindowState.Maximized;

      // A modal display blocks the caller until the window closes. Otherwise the call returns at
      // once after showing and focusing the window.
      if(p_IsModal)
        l_LogViewerWin.ShowDialog();

      else
      {
        l_LogViewerWin.Show();
        l_LogViewerWin.Focus();
      }
    }
    catch{}
  }
}
