/*
 * A dialog that asks for an email address, checks it and connects a Google Contacts
 * synchronisation source for that account. Charger resets the dialog and prefills the address. The
 * OK click runs Valider, then Connecter_Compte_Google, and on success stores the address in
 * AdrEmail and closes with DialogResult true. The mIsCxOk flag links the click handler to
 * f_Closing, which revokes the account access when a connected dialog closes without a true
 * result.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;
using CalreVo.Kernel;
using CalreVo.Sync;
using ReflexClient.Common;
using ReflexClient.AppLayer;

namespace ReflexClient.Fenetres
{
	/// <summary>
  /// Interaction logic for WinConfigSynchroContactsGoogle.xaml
  /// </summary>
public partial class WinConfigSynchroContactsGoogle : WindowBase
	{
		/// <summary>
		/// Kept after a successful initialisation so that f_Closing can revoke access on the same
		/// source.
		/// </summary>
		private ISourceSyncContact _source_google;
		private string _sAdrEmail;
		private string _sErrorMsg = "";

	/// <summary>
	/// Set only once a connection succeeds. It blocks a second OK click and tells f_Closing there
	/// is access to revoke.
	/// </summary>
	private bool mIsCxOk = false;

	public WinConfigSynchroContactsGoogle( claBag p_oBag, ClaAppLayer p_oBaseCliente ) : base( p_oBag, p_oBaseCliente )
	{
		InitializeComponent();
		Charger_Textes_Ecran();
	}

	public string ErrorMsg
	{
		get { return _sErrorMsg; }
		set { _sErrorMsg = value; }
	}

	public string AdrEmail
	{
		get { return _sAdrEmail; }
	}

	private void Charger_Textes_Ecran()
	{
		Title = _oLocal.GetText( Asy.IdRes, "UITitres", "WinConfigSynchroContactGoogle" );
		lbl_desc.Text = _oLocal.GetText( Asy.IdRes, "UIAffichages", "WinConfigSynchroContactGoogle" );
		lbl_adrMail.Content = _oLocal.GetText( Asy.IdRes, "UILibelles", "Mail" ) + " :";
		bar_boutons.btn_OK.Content = _oLocal.GetText( Asy.IdRes, "UIActions", "ParamExport" );
		bar_boutons.btn_Cancel.Content = _oLocal.GetText( Asy.IdRes, "UIActions", "actFermer" );
	}

	/// <summary>
	/// Resets the connection flag and hides the status label before reuse. It always returns true.
	/// </summary>
	public bool Charger( string p_email )
	{
		mIsCxOk = false;		
		lbl_statut_cnx.Visibility = Visibility.Hidden;
		txt_adr_mail.Text = p_email;

		return true;
	}

	/// <summary>
	/// A malformed address is rejected outright. A well-formed non-Gmail address passes only if the
	/// user answers Yes to the warning.
	/// </summary>
	private bool Valider()
	{
		string sMsg, sTitre, sMsgErr;
		bool bRet = false;
		string sAdrEmail = txt_adr_mail.Text;
		if ( ! StringTools.Est_Adresse_Email( sAdrEmail ) )
		{
			sMsg = _oLocal.GetText( Asy.IdRes, "UIAffichages", "ValeurInvalide" );
			ShowMyMessageBoxError( sMsg );

			return bRet;
		}

		if ( ! sAdrEmail.EndsWith("@gmail.com") )
		{
			sTitre = _oLocal.GetText( Asy.IdRes, "UITitres", "EmailInvalide" );
			sMsgErr = _oLocal.GetText( Asy.IdRes, "UIErreurs", "EmailInvalide" );
			if ( _oDialogService.MessageBox_Show( sMsgErr, sTitre, MessageBoxImage.Exclamation, MessageBoxButton.YesNo ) != MessageBoxResult.Yes )
			{
				return bRet;
			}
		}

			bRet = true;
		
		return bRet;
	}

	/// <summary>
	/// Failures show a message and return false: a failed initialisation shows its sErrMsg, a
	/// failed connection shows the source's MsgLog, and an exception shows its Message.
	/// </summary>
	private bool Connecter_Compte_Google( string p_email_compte )
	{
		bool bRet = false;

		try
		{
			claAppConfigSynchroContacts config = new claAppConfigSynchroContacts(_oBaseCliente);
			config.Email = p_email_compte;
			ISourceSyncContact source_google = null;
			string sErrMsg = "";

			if ( ! claAppSynchroContact.Initialiser_Source_Syncronisation_Contact( eContactSource.GoogleContacts, config, ref source_google, ref sErrMsg ) )
			{
				string sMsg1 = _oLocal.GetText( Asy.IdRes, "UIErreurs", "ConnexionContactsGoogle" );
				string sMsg2 = sMsg1 + " : " + sErrMsg;
				ShowMyMessageBoxError( sMsg2 );
				return false;
			}

			// Assigned before SeConnecter, so the field is set even when the connection then
			// fails.
			_source_google = source_google;
			bRet = _source_google.SeConnecter( true );

			if ( ! bRet )
			{
				string sMsg = _oLocal.GetText( Asy.IdRes, "UIErreurs", "ConnexionContactsGoogle" );
				sMsg = sMsg + " : " + _source_google.MsgLog;
				ShowMyMessageBoxError( sMsg );
			}

		}
		catch(Exception exc)
		{
			bRet = false;
			string sMsg1 = _oLocal.GetText( Asy.IdRes, "UIAffichages", "ConnexionContactsGoogle" );
			string sMsg2 = sMsg1 + " : " + exc.Message;
			ShowMyMessageBoxError( sMsg2 );
		}
		return bRet;
	}

		private void btn_OK_Click( object sender, RoutedEventArgs e )
		{
			if ( mIsCxOk )
			{
				return;
			}

			if ( ! Valider() )
			{
				return;
			}

			string sAdrEmail =  txt_adr_mail.Text;
			// Locked while connecting and unlocked again only on failure, so the connected address
			// cannot change.
			txt_adr_mail.IsEnabled = false;
			lbl_statut_cnx.Text = _oLocal.GetText( Asy.IdRes, "UIAffichages", "CxGoogle", new string[] { "NextBtn" } );
			lbl_statut_cnx.Visibility = Visibility.Visible;
			
			if ( Connecter_Compte_Google(sAdrEmail) )
			{
				mIsCxOk = true;
			}
			else
			{
				lbl_statut_cnx.Visibility = Visibility.Hidden;
				txt_adr_mail.IsEnabled = true;
				return;
			}
				
			lbl_statut_cnx.Visibility = Visibility.Hidden;
			// AdrEmail is filled only on this successful path, so callers see null otherwise.
			_sAdrEmail = txt_adr_mail.Text;
			DialogResult = true;

			this.Close();
		}

		private void btn_Cancel_Click( object sender, RoutedEventArgs e )
		{
			this.Close();
		}

	private void f_Closing( object sender, CancelEventArgs e )
	{
		// A successful close keeps the granted access.
		if ( DialogResult == true )
		{
			return;
		}

		if ( mIsCxOk )
		{
			_source_google.RevoquerAccesCompte();
		}
	}

	}
}
