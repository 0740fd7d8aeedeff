Imports ReflexClient.DataLayer
Imports VSSync
Imports VSSync.claClasseGlobalSync
Imports VSSync.claDossierSauvegardeGlobal
Imports VSSync.claProgression


Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

    ''' <summary>
    ''' Checks a fixed list of schema tables one by one, and checks that the local client base and
    ''' the server base hold the same registry value. mbooControleVersion first builds the server
    ''' folder path from mstrDossierSauvegarde and the server database name. It then alternates
    ''' calls to mbooControleSchemaTable, whose numeric first argument rises from 50 to 78, with
    ''' per-table checks by mboolVerifTableContact, and stops at the first table that fails.
    ''' mbooControleAccesClientBase compares the two registry reads and, when they differ but the
    ''' shared-folder structure check passes, copies the client value to the server.
    ''' mstrDossierSauvegarde has to be set before mbooControleVersion runs, since the server folder
    ''' path is built from it.
    ''' </summary>
    Private mstrDossierSauvegarde As String
    Private mstrDossierSauvegardeServeur As String
    ''' <summary>
    ''' When False, most step calls pass an empty text instead of the built message; the steps
    ''' numbered 69 to 76 and 78 pass the message whatever this flag holds.
    ''' </summary>
    Private mbooVerifEnable As Boolean

    Private Function mbooControleVersion() As Boolean

        ' A localized prefix followed by two line breaks, shared by every step message built
        ' below.
        Dim strMessage As String = Loc.GetText(Asy.IdRes, "", "", New String() {}) & vbCrLf & vbCrLf

        ' Joins the folder and the database name with a backslash: a folder X and a database Y
        ' give X\Y.
        mstrDossierSauvegardeServeur = mstrDossierSauvegarde & "\" & m_oReflexDbServeur.Srv_DataBaseName

        ' The Boolean returned by mbooControleSchemaTable is ignored at every step, so only the
        ' table checks decide the result.
        mbooControleSchemaTable(50, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))


        '------------ BALAYAGE CONTROLE INTEGRITE BASE DE DONNEES --------------------
        If mboolVerifTableContact(eSchemaTable.tabRdv) = False Then
            Return False
        End If
        mbooControleSchemaTable(53, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))

        If mboolVerifTableContact(eSchemaTable.tabContact) = False Then
            Return False
        End If
        mbooControleSchemaTable(54, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))

        If mboolVerifTableContact(eSchemaTable.tabPers) = False Then
            Return False
        End If
        mbooControleSchemaTable(56, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))

        If mboolVerifTableContact(eSchemaTable.tabActivite) = False Then
            Return False
        End If
        mbooControleSchemaTable(58, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))

        If mboolVerifTableContact(eSchemaTable.tabCanal) = False Then
            Return False
        End If
        mbooControleSchemaTable(59, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))

        If mboolVerifTableContact(eSchemaTable.tabCatRspt) = False Then
            Return False
        End If
        mbooControleSchemaTable(60, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))

        If mboolVerifTableContact(eSchemaTable.tabContrat) = False Then
            Return False
        End If
        mbooControleSchemaTable(62, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))

        If mboolVerifTableContact(eSchemaTable.tabDevis) = False Then
            Return False
        End If
        mbooControleSchemaTable(64, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))

        If mboolVerifTableContact(eSchemaTable.tabEvent) = False Then
            Return False
        End If
        mbooControleSchemaTable(66, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))

        If mboolVerifTableContact(eSchemaTable.tabEnvt) = False Then
            Return False
        End If
        mbooControleSchemaTable(68, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))

        If mboolVerifTableContact(eSchemaTable.tabContactEnvt) = False Then
            Return False
        End If
        mbooControleSchemaTable(69, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}).ToLower)

        If mboolVerifTableContact(eSchemaTable.tabFact) = False Then
            Return False
        End If
        mbooControleSchemaTable(70, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}))

        If mboolVerifTableContact(eSchemaTable.tabFactDetail) = False Then
            Return False
        End If
        mbooControleSchemaTable(71, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}))

        If mboolVerifTableContact(eSchemaTable.tabMailing) = False Then
            Return False
        End If
        mbooControleSchemaTable(72, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}))

        If mboolVerifTableContact(eSchemaTable.tabMailingContact) = False Then
            Return False
        End If
        mbooControleSchemaTable(73, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}))

        If mboolVerifTableContact(eSchemaTable.Tabmark) = False Then
            Return False
        End If
        mbooControleSchemaTable(74, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}))

        If mboolVerifTableContact(eSchemaTable.tabParrain) = False Then
            Return False
        End If
        mbooControleSchemaTable(75, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}))

        If mboolVerifTableContact(eSchemaTable.tabParrainage) = False Then
            Return False
        End If
        mbooControleSchemaTable(76, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}))

        If mboolVerifTableContact(eSchemaTable.tabTwinnix) = False Then
            Return False
        End If
        mbooControleSchemaTable(77, IIf(mbooVerifEnable, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}), ""))

        If mboolVerifTableContact(eSchemaTable.tabEnvtRFTW) = False Then
            Return False
        End If
        mbooControleSchemaTable(78, strMessage & Loc.GetText(Asy.IdRes, "", "", New String() {}))

        ' The last table decides the result: True only when every earlier check passed and this
        ' one passes as well.
        If mboolVerifTableContact(eSchemaTable.TabWEBCRTCture) Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Returns True when both bases already agree, or when they differ but the folder check
    ''' succeeds after the server value has been aligned.
    ''' </summary>
    Private Function mbooControleAccesClientBase() As Boolean

        Dim booResultat As Boolean
        Dim strChemin As String = m_oReflexDbClientLocale.Registre.ReadKey("", "")
        Dim strCheminAccord As String = m_oReflexDbServeur.Registre.ReadKey("", "")

        ' Equal values are accepted without writing anything.
        If strChemin = strCheminAccord Then
            booResultat = True
        ElseIf mbooVerifStrucureDossierPartageVS6("") Then
            m_oReflexDbServeur.Registre.WriteKey("", strChemin)
            booResultat = True
        Else
            ' Neither registry is changed on this path.
            booResultat = False
        End If

        Return booResultat

    End Function

End Class
