Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' Contrôle de la licence d'un logiciel.
'''
''' La licence est un fichier texte de lignes "Clé=Valeur" (le fichier CA, installé dans le dossier
''' commun des données d'application) :
'''   Produit, IL, VL, NbParties   identité du logiciel, qui doit être celle fixée par l'appelant ;
'''   Type                         Monoposte, Nommee ou Evaluation ;
'''   Titulaire, Options, Jetons   (voir claChaineOptions), Fin (date aaaa-mm-jj, facultative
'''                                sauf pour une évaluation), Utilisateurs (licence nommée) ;
'''   Signature                    HMAC-SHA256, en Base64, des autres lignes jointes par un saut
'''                                de ligne, calculé avec la clé de vérification : LIC_CEV pour une
'''                                évaluation, LIC_CLV sinon.
''' La ligne SLN_Path (dossier de la licence nommée, réglé sur le poste) n'est pas signée.
''' Une licence absente, altérée, d'un autre logiciel ou expirée est refusée.
''' </summary>
Public Class claLicenceManager

    ''' <summary>État de la licence d'évaluation.</summary>
    Public Class claEvaluation
        Public Property Activee As Boolean
        Public Property Date_Fin As Date
    End Class

    Private Const c_Signature As String = "Signature"
    Private Const c_SLN_Path As String = "SLN_Path"

    Private _Licence As Dictionary(Of String, String)

#Region "Réglages fournis par l'appelant"
    ''' <summary>Identifiant du logiciel.</summary>
    Public Property LIC_IL As Integer
    ''' <summary>Version de licence.</summary>
    Public Property LIC_VL As Integer
    ''' <summary>Clé de vérification des licences.</summary>
    Public Property LIC_CLV As String = ""
    ''' <summary>Clé de vérification des licences d'évaluation.</summary>
    Public Property LIC_CEV As String = ""
    ''' <summary>Nombre de parties du logiciel couvertes par la licence.</summary>
    Public Property LIC_NbParties As Integer
    ''' <summary>Réglage de l'appelant, conservé tel quel.</summary>
    Public Property LIC_AvecCRCE As Boolean
    Public Property Nom_Produit As String = ""
    Public Property Nom_Version As String = ""
    Public Property Texte_Application As String = ""
    Public Property Version_Application As String = ""
    Public Property Icon As Icon
    ''' <summary>Le logiciel accepte les licences nommées.</summary>
    Public Property SLN_Actif As Boolean
    ''' <summary>Délai accordé (en jours) après la date de fin d'une licence nommée.</summary>
    Public Property SLN_DAC As Integer
#End Region

#Region "État"
    Public ReadOnly Property Eval As New claEvaluation
    Public ReadOnly Property Options As New claChaineOptions
    ''' <summary>Une licence a été installée depuis la fenêtre A propos.</summary>
    Public Property LicenceModifiee As Boolean
    Public ReadOnly Property Ecriture_Fichier_CA_possible As Boolean
    ''' <summary>Pourquoi la dernière vérification a échoué.</summary>
    Public ReadOnly Property ErrorMsg As String = ""
    Public ReadOnly Property Titulaire As String = ""

    ''' <summary>La dernière vérification (VL) a accepté la licence.</summary>
    Public ReadOnly Property Licence_Valide As Boolean
        Get
            Return _Licence IsNot Nothing
        End Get
    End Property

    ''' <summary>La licence vérifiée est une licence nommée (et le logiciel les accepte).</summary>
    Public ReadOnly Property SLN_Client As Boolean
        Get
            Return SLN_Actif AndAlso _Licence IsNot Nothing AndAlso f_Champ(_Licence, "Type") = "Nommee"
        End Get
    End Property

    ''' <summary>Dossier qui contient la licence nommée (Nom_Produit.sln).</summary>
    Public ReadOnly Property SLN_Path As String
        Get
            If _Licence Is Nothing Then Return ""
            Return f_Champ(_Licence, c_SLN_Path)
        End Get
    End Property

    Public ReadOnly Property Chemin_Fichier_CA As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CalreVo", Nom_Produit & ".lic")
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Vérifie la licence installée. p_Code est le code d'appel de l'application ; il n'entre pas
    ''' dans la vérification. Renvoie True si la licence est valide (Eval.Activee dit alors si c'est
    ''' une évaluation).
    ''' </summary>
    Public Function VL(ByVal p_Code As String) As Boolean
        _Licence = Nothing
        _Options = New claChaineOptions()
        _Eval = New claEvaluation()
        _Titulaire = ""
        Dim oLicence As Dictionary(Of String, String) = Nothing
        If Not f_Verifier_Fichier(Chemin_Fichier_CA, "", oLicence) Then Return False
        Dim sType As String = f_Champ(oLicence, "Type")
        If sType = "Evaluation" Then
            _Eval.Activee = True
            _Eval.Date_Fin = f_Date(f_Champ(oLicence, "Fin"))
        End If
        _Licence = oLicence
        _Titulaire = f_Champ(oLicence, "Titulaire")
        _Options = New claChaineOptions(f_Champ(oLicence, "Options"), f_Champ(oLicence, "Jetons"))
        _ErrorMsg = ""
        Return True
    End Function

    ''' <summary>Fixe Ecriture_Fichier_CA_possible selon les droits d'écriture dans le dossier du fichier CA.</summary>
    Public Sub Verifier_Droits_Ecriture_Fichier_CA()
        Try
            Dim sDossier As String = Path.GetDirectoryName(Chemin_Fichier_CA)
            Directory.CreateDirectory(sDossier)
            Dim sTest As String = Path.Combine(sDossier, Guid.NewGuid().ToString("N") & ".tmp")
            File.WriteAllText(sTest, "")
            File.Delete(sTest)
            _Ecriture_Fichier_CA_possible = True
        Catch ex As Exception
            _ErrorMsg = ex.Message
            _Ecriture_Fichier_CA_possible = False
        End Try
    End Sub

    ''' <summary>
    ''' Installe le fichier de licence p_Fichier comme fichier CA s'il est valide pour ce logiciel.
    ''' </summary>
    Public Function Installer_Licence(ByVal p_Fichier As String) As Boolean
        Dim oLicence As Dictionary(Of String, String) = Nothing
        If Not f_Verifier_Fichier(p_Fichier, "", oLicence) Then Return False
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(Chemin_Fichier_CA))
            File.Copy(p_Fichier, Chemin_Fichier_CA, True)
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
        LicenceModifiee = True
        Return VL("")
    End Function

    ''' <summary>Enregistre dans le fichier CA le dossier de la licence nommée.</summary>
    Public Function Enregistrer_SLN_Path(ByVal p_Dossier As String) As Boolean
        Try
            Dim tLignes As New List(Of String)
            For Each sLigne As String In File.ReadAllLines(Chemin_Fichier_CA)
                If Not sLigne.StartsWith(c_SLN_Path & "=", StringComparison.OrdinalIgnoreCase) Then tLignes.Add(sLigne)
            Next
            tLignes.Add(c_SLN_Path & "=" & p_Dossier)
            File.WriteAllLines(Chemin_Fichier_CA, tLignes)
            If _Licence IsNot Nothing Then _Licence(c_SLN_Path) = p_Dossier
            Return True
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lit la licence nommée (Nom_Produit.sln dans SLN_Path) pour l'utilisateur de la session.
    ''' </summary>
    Public Function Charger_User_Licence_Nommee() As claUserLN
        Dim oLicence As Dictionary(Of String, String) = Nothing
        Dim sFichier As String = Path.Combine(SLN_Path, Nom_Produit & ".sln")
        If String.IsNullOrWhiteSpace(SLN_Path) OrElse Not f_Verifier_Fichier(sFichier, "Nommee", oLicence, SLN_DAC) Then
            Return New claUserLN(False, Nothing, _ErrorMsg, False)
        End If
        Dim bNomme As Boolean = f_Champ(oLicence, "Utilisateurs").Split(","c).Any(
            Function(s) String.Equals(s.Trim(), Environment.UserName, StringComparison.OrdinalIgnoreCase))
        If Not bNomme Then
            Return New claUserLN(False, Nothing, "L'utilisateur '" & Environment.UserName & "' n'est pas nommé dans la licence.", False)
        End If
        Dim oOptions As New claChaineOptions(f_Champ(oLicence, "Options"), f_Champ(oLicence, "Jetons"))
        Dim sFin As String = f_Champ(oLicence, "Fin")
        If sFin <> "" AndAlso Date.Today > f_Date(sFin) Then
            Return New claUserLN(True, oOptions, "La licence nommée a pris fin le " & f_Date(sFin).ToShortDateString() &
                                 " ; elle reste utilisable jusqu'au " & f_Date(sFin).AddDays(SLN_DAC).ToShortDateString() & ".", True)
        End If
        Return New claUserLN(True, oOptions, "", False)
    End Function

    ''' <summary>Texte de l'état de la licence, pour la fenêtre A propos.</summary>
    Public Function Texte_Etat_Licence() As String
        If Not Licence_Valide Then Return If(_ErrorMsg = "", "Aucune licence valide.", _ErrorMsg)
        If Eval.Activee Then Return "Version d'évaluation, jusqu'au " & Eval.Date_Fin.ToShortDateString() & "."
        If SLN_Client Then Return "Licence nommée accordée à " & Titulaire & "."
        Return "Licence accordée à " & Titulaire & "."
    End Function

#Region "Vérification d'un fichier de licence"

    Private Shared Function f_Champ(ByVal p_Licence As Dictionary(Of String, String), ByVal p_Cle As String) As String
        Dim s As String = Nothing
        If p_Licence.TryGetValue(p_Cle, s) Then Return s
        Return ""
    End Function

    Private Shared Function f_Date(ByVal p_Texte As String) As Date
        Return Date.ParseExact(p_Texte, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Lit et vérifie un fichier de licence ; p_Type impose son type ("" : tout type), p_Delai
    ''' est le nombre de jours acceptés après la date de fin. En cas d'échec, ErrorMsg dit pourquoi.
    ''' </summary>
    Private Function f_Verifier_Fichier(ByVal p_Fichier As String, ByVal p_Type As String, ByRef p_Licence As Dictionary(Of String, String), Optional ByVal p_Delai As Integer = 0) As Boolean
        p_Licence = Nothing
        If Not File.Exists(p_Fichier) Then
            _ErrorMsg = "Aucune licence n'est installée (" & p_Fichier & ")."
            Return False
        End If
        Dim oLicence As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim tSignees As New List(Of String)
        Try
            For Each sLigne As String In File.ReadAllLines(p_Fichier, Text.Encoding.UTF8)
                Dim i As Integer = sLigne.IndexOf("="c)
                If i <= 0 Then Continue For
                Dim sCle As String = sLigne.Substring(0, i).Trim()
                oLicence(sCle) = sLigne.Substring(i + 1).Trim()
                If Not sCle.Equals(c_Signature, StringComparison.OrdinalIgnoreCase) AndAlso
                   Not sCle.Equals(c_SLN_Path, StringComparison.OrdinalIgnoreCase) Then tSignees.Add(sLigne.Trim())
            Next
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try

        Dim sType As String = f_Champ(oLicence, "Type")
        Dim sCleVerification As String = If(sType = "Evaluation", LIC_CEV, LIC_CLV)
        If String.IsNullOrEmpty(sCleVerification) Then
            _ErrorMsg = "Aucune clé de vérification de licence n'est définie."
            Return False
        End If
        Dim sSignature As String
        Using oHmac As New HMACSHA256(Text.Encoding.UTF8.GetBytes(sCleVerification))
            sSignature = Convert.ToBase64String(oHmac.ComputeHash(Text.Encoding.UTF8.GetBytes(String.Join(vbLf, tSignees))))
        End Using
        If sSignature <> f_Champ(oLicence, c_Signature) Then
            _ErrorMsg = "La licence n'est pas authentique."
            Return False
        End If

        If Not String.Equals(f_Champ(oLicence, "Produit"), Nom_Produit, StringComparison.OrdinalIgnoreCase) OrElse
           f_Champ(oLicence, "IL") <> LIC_IL.ToString() OrElse f_Champ(oLicence, "VL") <> LIC_VL.ToString() OrElse
           f_Champ(oLicence, "NbParties") <> LIC_NbParties.ToString() OrElse
           (sType <> "Monoposte" AndAlso sType <> "Nommee" AndAlso sType <> "Evaluation") OrElse
           (p_Type <> "" AndAlso sType <> p_Type) Then
            _ErrorMsg = "La licence ne correspond pas à ce logiciel."
            Return False
        End If

        Dim sFin As String = f_Champ(oLicence, "Fin")
        Dim dFin As Date
        If sFin = "" Then
            If sType = "Evaluation" Then
                _ErrorMsg = "La licence d'évaluation n'a pas de date de fin."
                Return False
            End If
        ElseIf Not Date.TryParseExact(sFin, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dFin) Then
            _ErrorMsg = "La date de fin de la licence est illisible."
            Return False
        ElseIf Date.Today > dFin.AddDays(p_Delai) Then
            _ErrorMsg = "La licence a expiré le " & dFin.ToShortDateString() & "."
            Return False
        End If

        p_Licence = oLicence
        Return True
    End Function

#End Region

End Class
