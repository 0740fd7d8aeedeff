Imports ReflexClient.DataLayer.BaseStatic
Imports ReflexClient.DataLayer.BaseObject
Imports ReflexClient.AppLayer.BaseStatic
Imports ReflexClient.AppLayer.BaseObject
Imports ReflexClient.ComponentLayer
Imports ReflexClient.ComponentModels.Commun
Imports ReflexClient.ComponentLayer.BaseObjects
Imports ReflexClient.ComponentLayer.BaseServices
Imports ReflexClient.ComponentModels.BaseModels
Imports ReflexClient.ComponentLayer.Models
Imports ReflexClient.ComponentLayer.Services
Imports ReflexClient.ComponentLayer.ViewModels


Partial Public Class claAppSynchroCRM
	Inherits claAppRoot

	''' <summary>
	''' Each routine copies one or more named tables from the ocrm base to the server base with
	''' MettrePIMSmodifBASE_MERE2SCHEMA; bae instead can send the client tables and then runs
	''' ExecuteTraitementBC_RJ. f_Fermer_session closes the session on every path. At the first
	''' failure, the session report gets a localized heading plus _ErrorMsg, m_Message_Erreur is set
	''' and Nb_Erreurs grows by one. The routine then stops, so later names in its list are not
	''' processed. On success only m_Message_Erreur is set before closing.
	''' </summary>
	Private Sub bad()

		Dim x(3) As String

		x(0) = t.bdy("ExportExchange", 61782)

		x(1) = t.bdy("Sender", 60761)

		x(2) = t.bdy("Recipient", 61292)

		x(3) = t.bdy("Data", 60981)

		For i As Integer = 0 To x.GetUpperBound(0)

			If MettrePIMSmodifBASE_MERE2SCHEMA(x(i)) <> True Then

				m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("WelcomeName", 62995), t.bdy("ObjectNotFound", 60888))

				m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg

				m_Message_Erreur = t.bdy("NoData", 59287)

				Nb_Erreurs += 1

				f_Fermer_session()
				Exit Sub

			End If

		Next i

		m_Message_Erreur = t.bdy("0012426", 61627)

		f_Fermer_session()

	End Sub

	''' <summary>
	''' When x is False the send step is skipped and only ExecuteTraitementBC_RJ runs; a failed send
	''' ends the routine before that processing starts.
	''' </summary>
	Private Sub bae(x As Boolean)

		If x = True Then

			If Envoyer_Tables_Client_Vers_Serveur() <> True Then

				m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("WelcomeName", 58182), t.bdy("NoConnectionDatabase", 62669))

				m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg

				m_Message_Erreur = t.bdy("NoData", 57541)

				Nb_Erreurs += 1

				f_Fermer_session()
				Exit Sub

			End If

		End If

		If ExecuteTraitementBC_RJ() = True Then

			m_Message_Erreur = t.bdy("0012426", 58582)

		Else

			m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("WelcomeName", 60117), t.bdy("ObjectNotFound", 58773))

			m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg

			m_Message_Erreur = t.bdy("NoData", 58832)

			Nb_Erreurs += 1

			f_Fermer_session()
			Exit Sub

		End If

		f_Fermer_session()

	End Sub

	''' <summary>
	''' Same flow as bad, over three names processed in array order.
	''' </summary>
	Private Sub baf()

		Dim x(2) As String

		x(0) = t.bdy("EventExchange", 60392)

		x(1) = t.bdy("ExportExchange", 60827)

		x(2) = t.bdy("Data", 62188)

		For i As Integer = 0 To x.GetUpperBound(0)

			If MettrePIMSmodifBASE_MERE2SCHEMA(x(i)) <> True Then

				m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("WelcomeName", 62796), t.bdy("ObjectNotFound", 62806))

				m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg

				m_Message_Erreur = t.bdy("NoData", 59955)

				Nb_Erreurs += 1

				f_Fermer_session()
				Exit Sub

			End If

		Next i

		m_Message_Erreur = t.bdy("0012426", 60120)

		f_Fermer_session()

	End Sub

	''' <summary>
	''' Single-table variant: one copy attempt, then the session is closed either way.
	''' </summary>
	Private Sub bag()

		If MettrePIMSmodifBASE_MERE2SCHEMA(t.bdy("Data", 61788)) = True Then

			m_Message_Erreur = t.bdy("0012426", 61979)

		Else

			m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("WelcomeName", 61144), t.bdy("ObjectNotFound", 59404))

			m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg

			m_Message_Erreur = t.bdy("NoData", 60985)

			Nb_Erreurs += 1

			f_Fermer_session()
			Exit Sub

		End If

		f_Fermer_session()

	End Sub

	''' <summary>
	''' Same single-table flow as bag, for a different table name.
	''' </summary>
	Private Sub bah()

		If MettrePIMSmodifBASE_MERE2SCHEMA(t.bdy("UsersGroup", 61465)) = True Then

			m_Message_Erreur = t.bdy("0012426", 63650)

		Else

			m_CompteRendu_Session = Loc.GetText(Asy.IdRes, t.bdy("WelcomeName", 61671), t.bdy("ObjectNotFound", 60738))

			m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg

			m_Message_Erreur = t.bdy("NoData", 59538)

			Nb_Erreurs += 1

			f_Fermer_session()
			Exit Sub

		End If

		f_Fermer_session()

	End Sub

End Class
