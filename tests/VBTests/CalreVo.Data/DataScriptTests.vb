Imports System.IO
Imports System.Reflection
Imports CalreVo.Data

''' <summary>
''' The constructor gives each test its own temporary folder and Dispose removes it, so patch files
''' never clash between tests.
''' </summary>
Public Class DataScriptTests
    Implements IDisposable

    Private Class Script
        Inherits claDataScript
    End Class

    ''' <summary>
    ''' The GUID suffix keeps separate runs in separate folders.
    ''' </summary>
    Private ReadOnly _dossier As String = Path.Combine(Path.GetTempPath(), "013_scripts_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dossier)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dossier, True)
    End Sub

    ''' <summary>
    ''' Fichier puts the XML declaration before the given markup, writes the file into the test
    ''' folder and returns its full path.
    ''' </summary>
    Private Function Fichier(nom As String, xml As String) As String
        Dim chemin = Path.Combine(_dossier, nom)
        File.WriteAllText(chemin, "<?xml version=""1.0""?>" & xml)
        Return chemin
    End Function

    <Fact>
    Public Sub PatchHeaderGivesTheVersionsItAppliesToAndResultsIn()
        Dim script As New Script()
        Dim chemin = Fichier("p.xml", "<update Description=""ajout des contacts"" Version-Programme=""5.1"" Code-Programme=""RFX"" " &
                             "Fichier-Dependance=""4.2.0"" Revision-Fichier-Dependance=""3"" Version-Fichier=""4.3.0"" Revision-Fichier=""1"" MultiPasse=""True"" />")

        ' Informations_Fichier reads the attributes of the update element. Fichier-Dependance and
        ' its revision are the version the patch applies to; Version-Fichier and its revision are
        ' the version it results in. The same values also fill Version_Fichier_Dependance and
        ' Numero_Version_Fichier.
        Dim infos = script.Informations_Fichier(chemin)

        Assert.Equal({"4.2.0", "3", "4.3.0", "1", "True", "RFX", chemin},
                     {infos.strNumVersionApplication, CStr(infos.intNumRevisionApplication), infos.strNumVersionResultat,
                      CStr(infos.intNumRevisionResultat), CStr(infos.blnMultiPasse), infos.strCodeProgramme, infos.strChemin})
        Assert.Equal("4.2.0", script.Version_Fichier_Dependance)
        Assert.Equal("4.3.0", script.Numero_Version_Fichier)
    End Sub

    <Fact>
    Public Sub ScriptsBetweenTwoVersionsAreListedInOrder()
        ' Recherche_ListeScripts reads the "system" folder of the application folder.
        Dim systeme = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "system")
        ' The folder must not exist beforehand, because the Finally block deletes it with all its
        ' content.
        Assert.False(Directory.Exists(systeme))
        Directory.CreateDirectory(systeme)
        Try
            ' Each tuple holds a description, the dependency version and revision, and the
            ' resulting version and revision.
            For Each p In {("a", "4.3.0", 1, "4.3.0", 2), ("b", "4.2.0", 0, "4.3.0", 1), ("c", "4.5.0", 0, "4.6.0", 0),
                           ("d", "4.1.0", 0, "4.2.0", 0), ("e", "4.2.0", 2, "4.2.0", 3), ("f", "4.2.0", 4, "4.2.0", 6)}
                File.WriteAllText(Path.Combine(systeme, p.Item1 & ".xml"),
                                  String.Format("<?xml version=""1.0""?><update Description=""{0}"" Fichier-Dependance=""{1}"" Revision-Fichier-Dependance=""{2}"" Version-Fichier=""{3}"" Revision-Fichier=""{4}"" />",
                                                p.Item1, p.Item2, p.Item3, p.Item4, p.Item5))
            Next
            ' g.xml has a Masters root rather than update, so it must not appear in the list.
            File.WriteAllText(Path.Combine(systeme, "g.xml"), "<?xml version=""1.0""?><Masters />")
            Dim script As New Script()

            ' Worked example: between 4.2.0 and 4.4.0 the list keeps b (4.2.0/0), e (4.2.0/2), f
            ' (4.2.0/4) and a (4.3.0/1), in dependency version then revision order. c at 4.5.0 and
            ' d at 4.1.0 fall outside.
            Assert.Equal(4, script.Recherche_ListeScripts(New Version(4, 2, 0), New Version(4, 4, 0), 0, 0))
            Assert.Equal({"b", "e", "f", "a"}, script.ListScript.Select(Function(i) i.strDescription).ToArray())
            ' Same version at both ends: only the scripts inside the revision range.
            Assert.Equal(1, script.Recherche_ListeScripts(New Version(4, 2, 0), New Version(4, 2, 0), 1, 4))
            ' With 4.2.0 at both ends and revisions 1 to 4, only e (revision 2) is kept. b at
            ' revision 0 is below the range, and f, starting at 4, is not kept either.
            Assert.Equal("e", script.ListScript(0).strDescription)
        Finally
            Directory.Delete(systeme, True)
        End Try
    End Sub

    <Fact>
    Public Sub FilesThatAreNotPatchesAreRejected()
        Dim script As New Script()

        ' Informations_Fichier returns Nothing on failure and leaves the reason in LastError. The
        ' three failures tested are a missing file, a root other than update, and an update
        ' without its version attributes.
        Assert.Null(script.Informations_Fichier(Path.Combine(_dossier, "absent.xml")))
        Assert.Equal("Le fichier spécifié n'existe pas.", script.LastError)
        Assert.Null(script.Informations_Fichier(Fichier("autre.xml", "<Masters Version-Fichier=""4.3.0"" />")))
        Assert.Equal("Le fichier n'est pas une patch valide.", script.LastError)
        Assert.Null(script.Informations_Fichier(Fichier("sans_version.xml", "<update Description=""x"" />")))
        Assert.NotEqual("", script.LastError)
    End Sub

    <Fact>
    Public Sub UpdateChecksThePatchStructureBeforeAnyCommand()
        ' Each case pairs a malformed patch with the message Mise_A_Jour must leave. The cases are
        ' a wrong root, a package with no structure_node, structure_node placed before package,
        ' and an unknown node after package.
        Dim cas = {
            ("<Masters />", "Bad structure script."),
            ("<update><package /></update>", "Not unique control."),
            ("<update><structure_node /><package /></update>", "Not package."),
            ("<update><package /><elements /></update>", "Bad structure node.")}
        Dim script As New Script()

        ' Mise_A_Jour reports a missing file with its own message, which differs from the one
        ' Informations_Fichier gives.
        Assert.False(script.Mise_A_Jour(Path.Combine(_dossier, "absent.xml")))
        Assert.Equal("File not found.", script.LastError)
        For Each c In cas
            Assert.False(script.Mise_A_Jour(Fichier("patch.xml", c.Item1)))
            Assert.Equal(c.Item2, script.LastError)
        Next
    End Sub

    <Fact>
    Public Sub AnEmptyPatchRunsToTheEndOfTheProgression()
        Dim script As New Script()
        Dim etapes As New List(Of Integer)
        ' The handler records each progression value. An empty patch, with package then
        ' structure_node, must pass the checks and report 100 last.
        AddHandler script.Progression, Sub(ByRef e As DataScriptEventArg) etapes.Add(CInt(e.Valeur))

        Assert.True(script.Mise_A_Jour(Fichier("vide.xml", "<update><package /><structure_node /></update>")))

        Assert.Equal(100, etapes.Last())
    End Sub

    <Fact>
    Public Sub ParseScriptReportsAMissingOrEmptySource()
        ' Parse must fail and fill Message_Erreur in three cases: no source set, a source that
        ' does not exist, and an empty source.
        Dim parse As New claParseScript With {.Fichier_Destination = Path.Combine(_dossier, "sortie.xml")}

        Assert.False(parse.Parse())
        Assert.Equal("Vous avez que spécifier le nom du fichier source", parse.Message_Erreur)
        parse.Fichier_Source = Path.Combine(_dossier, "absent.txt")
        Assert.False(parse.Parse())
        Assert.StartsWith("Erreur, le fichier script", parse.Message_Erreur)
        ' Fichier writes the XML declaration, so the file is then rewritten empty to reach the
        ' empty-source case.
        parse.Fichier_Source = Fichier("vide.txt", "")
        File.WriteAllText(parse.Fichier_Source, "")
        Assert.False(parse.Parse())
        Assert.Equal("Erreur, le fichier est vide", parse.Message_Erreur)
    End Sub

    <Fact>
    Public Sub TheScriptMasterLoginIsReadFromTheSettings()
        ' With no user name set, the login of the part's settings is taken.
        Dim chaine As String = Nothing
        ' BuildConnectionString is non-public, so it is called by reflection. AvecReglages sets
        ' ScriptUserId and ScriptPassword in the claDataScript assembly's settings only while the
        ' call runs.
        AvecReglages(GetType(claDataScript), Sub() chaine = CStr(GetType(claDataScript).GetMethod("BuildConnectionString", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New Script(), {"serveur", "instance"})),
                     "ScriptUserId", "script_essai", "ScriptPassword", "secret_script")

        Assert.Contains("user id=script_essai; password=secret_script;", chaine)
    End Sub

    <Fact>
    Public Sub TheBaseListLoginIsReadFromTheSettings()
        ' No server answers there: the list stays empty, and its connection keeps the login of the settings.
        Dim liste As claCollectionBasesSQLSERVER = Nothing
        ' The constructor tries to list bases on a port where nothing listens. The list stays
        ' empty, while the connection string built from DatabaseListUserId and
        ' DatabaseListPassword stays in the non-public Strconnexion property.
        AvecReglages(GetType(claDataScript), Sub() liste = New claCollectionBasesSQLSERVER(New claInstanceSQLSERVER With {.NomServeur = "127.0.0.1,1"}, "ReflexClient_"),
                     "DatabaseListUserId", "liste_essai", "DatabaseListPassword", "secret_liste")

        Assert.Empty(liste.ListeBases)
        Assert.Contains("User ID=liste_essai;Password=secret_liste;", CStr(GetType(claCollectionBasesSQLSERVER).GetProperty("Strconnexion", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(liste)))
    End Sub

End Class
