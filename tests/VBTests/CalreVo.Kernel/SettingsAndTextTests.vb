Imports System.IO
Imports CalreVo.Kernel

''' <summary>Settings file, localisation, encryption, versions and period starts of the kernel.</summary>
Public Class SettingsAndTextTests

    <Fact>
    Public Sub SettingsWrittenToAFileReadBack()
        ' The file goes in a new GUID folder that does not exist yet, so writing must create it.
        ' The test removes the folder at the end.
        Dim fichier As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "settings.xml")
        Dim ecrit As New claXmlIniManager()
        ecrit.Init_ThisPath(fichier)
        ecrit.SetValue("Preferences", "pref_nb_jours_recent", "15")
        ecrit.SetTriplet("Configuration", "0", "ville", "Paris")
        ecrit.SetDataInSection("Sources", New ArrayList From {New Dictionary(Of String, String) From {{"nom", "erp"}}})
        ecrit.Save()

        Dim lu As New claXmlIniManager()
        ' The second manager is filled from the file's text through Deserialiser, not from the
        ' path. GetValue returns the given default when the key is absent.
        lu.Deserialiser(File.ReadAllText(fichier))
        Assert.Equal("15", lu.GetValue("Preferences", "pref_nb_jours_recent", "30"))
        Assert.Equal("30", lu.GetValue("Preferences", "absente", "30"))
        ' SetTriplet stores a name and a value under a section and an index, and GetTriplet
        ' returns them as a two-element array.
        Assert.Equal({"ville", "Paris"}, lu.GetTriplet("Configuration", "0"))
        Assert.Equal("erp", CType(lu.GetDataInSection("Sources")(0), Dictionary(Of String, String))("nom"))
        Assert.True(lu.KeyExists("Preferences", "pref_nb_jours_recent"))
        Directory.Delete(Path.GetDirectoryName(fichier), True)
    End Sub

    <Fact>
    Public Sub TextOfTheLanguageWithItsParameters()
        ' GetText returns the text of the current language. In English, an empty English text
        ' falls back to the French one given.
        Dim loc As New ClaLocalisation With {.Language = "en"}
        Assert.Equal("Edit mode", loc.GetText(0, "Mode modification", "Edit mode"))
        Assert.Equal("version", loc.GetText(0, "version", ""))
        loc.Language = "fr"
        Assert.Equal("Mode modification", loc.GetText(0, "Mode modification", "Edit mode"))
        ' %1, %2 and %3 take the extra arguments in order, and a placeholder may repeat: %3
        ' appears twice, so € does too.
        Assert.Equal("Total : 3 € (2 €)", loc.GetText(0, "_#0331", "Total : %1 %3 (%2 %3)", "3", "2", "€"))
        ' The numeric-id overload fills {0} from the array, and %/ becomes a line break.
        Assert.Equal("Sync Google" & Environment.NewLine & "ok", loc.GetText(0, 57777, "Sync {0}%/ok", New String() {"Google"}))
        ' When only a key is given, that key comes back as the text.
        Assert.Equal("WIN_WPF_GOLBAL_OK", loc.GetText(0, "WIN_WPF_GOLBAL_OK"))
    End Sub

    <Fact>
    Public Sub EncryptedTextDecryptsOnlyWithItsKeys()
        ' The two constructor strings form the keys. A new instance with the same pair decrypts
        ' the text, and one with a different first string fails.
        Dim crypto As New ClaCryptographie("Vis_Envir_Tion", "cyphre1234")
        Assert.True(crypto.EncrypteChaine("valeur du registre"))
        Assert.NotEqual("valeur du registre", crypto.ChaineEncryptee)
        Assert.True(New ClaCryptographie("Vis_Envir_Tion", "cyphre1234").DecrypteChaine(crypto.ChaineEncryptee))

        Dim lecteur As New ClaCryptographie("Vis_Envir_Tion", "cyphre1234")
        lecteur.DecrypteChaine(crypto.ChaineEncryptee)
        Assert.Equal("valeur du registre", lecteur.ChaineDecryptee)
        Assert.False(New ClaCryptographie("autre", "cyphre1234").DecrypteChaine(crypto.ChaineEncryptee))
    End Sub

    <Fact>
    Public Sub EncryptedXmlElementsComeBackWithTheSameKeys()
        Dim doc As New Xml.XmlDocument()
        doc.LoadXml("<Magasin><Entete v=""3""/><Donnees><Ligne a=""1"">Lyon</Ligne></Donnees><Donnees>Paris</Donnees></Magasin>")
        Dim clair As String = doc.OuterXml

        Dim crypto As New ClaCryptographie("Vis_Envir_Tion", "cyphre1234")
        ' Only the Donnees elements are encrypted, so Entete stays readable. A new instance with
        ' the same keys restores the document exactly.
        crypto.EncrypteXMLElement(doc, "Donnees")
        Assert.DoesNotContain("Lyon", doc.OuterXml)
        Assert.Contains("<Entete v=""3"" />", doc.OuterXml)

        Call New ClaCryptographie("Vis_Envir_Tion", "cyphre1234").DecrypteXMLElement(doc)
        Assert.Equal(clair, doc.OuterXml)
    End Sub

    <Fact>
    Public Sub VersionsCompareNumberByNumber()
        Assert.Equal(CSByte(1), StringTools.Comparer_Versions("4.1.131.1", "4.1.56.1", 0))
        Assert.Equal(CSByte(-1), StringTools.Comparer_Versions("4.1", "4.1.0.1", 0))
        Assert.Equal(CSByte(0), StringTools.Comparer_Versions("4.2.0", "4.2.0.0", 0))
        Assert.Equal(CSByte(0), StringTools.Comparer_Versions("4.2.7", "4.2.0", 2))
    End Sub

    <Fact>
    Public Sub PeriodsStartAtMidnightOfTheirFirstDay()
        ' Each period start drops the time to midnight. The week starts on Monday by default, and
        ' on the Sunday before when Sunday is passed.
        Dim d As New DateTime(2024, 8, 15, 17, 42, 5) ' a Thursday
        Assert.Equal(New DateTime(2024, 8, 12), DateTimeTools.GetFirstDayOfWeek(d))
        Assert.Equal(New DateTime(2024, 8, 11), DateTimeTools.GetFirstDayOfWeek(d, DayOfWeek.Sunday))
        Assert.Equal(New DateTime(2024, 8, 1), DateTimeTools.GetFirstDayOfMonth(d))
        Assert.Equal(New DateTime(2024, 7, 1), DateTimeTools.GetFirstDayOfQuarter(d))
        Assert.Equal(New DateTime(2024, 1, 1), DateTimeTools.GetFirstDayOfYear(d))
        ' A day in the last days of December can count as week 1, as the expected value shows.
        Assert.Equal(1, DateTimeTools.GetWeekOfYear(New DateTime(2024, 12, 30)))
    End Sub

End Class
