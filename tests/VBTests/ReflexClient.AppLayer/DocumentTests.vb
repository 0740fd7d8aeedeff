Imports System.IO
Imports CalreVo.Doc

' The attachment steps of claAppPJ (Add_PJ, Extract_PJ) run on claDocument: zip the file, check the
' MD5 of the unzipped data against the original's, and refuse a file above the base's size limit.
Public Class DocumentTests

    <Fact>
    Public Sub AttachmentIsZippedAndUnzippedWithTheSameMd5()
        Dim l_Chemin As String = Path.Combine(Path.GetTempPath(), "p004_pj_" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllText(l_Chemin, String.Concat(Enumerable.Repeat("Compte rendu de visite; ", 400)))
        Try
            Dim l_Doc As New claDocument(Path.GetFileName(l_Chemin), 1)
            l_Doc.ChargerDonnees(l_Chemin, False)
            Dim l_Md5_Ori As String = l_Doc.GetChaineMD5()
            Dim l_Taille_Ori As Integer = l_Doc.Donnees.Length

            Assert.True(l_Doc.CompresserZIP())
            Dim l_Zip As Byte() = l_Doc.Donnees
            Assert.True(l_Zip.Length < l_Taille_Ori)
            Assert.NotEqual(l_Md5_Ori, l_Doc.GetChaineMD5())

            ' As Extract_PJ does with the stored body: load the zip, unzip, compare with the original MD5.
            Dim l_Lu As New claDocument(Path.GetFileName(l_Chemin), 1)
            l_Lu.ChargerDonnees(l_Zip, True)
            Assert.True(l_Lu.DecompresserZIP())
            Assert.Equal(l_Md5_Ori, l_Lu.GetChaineMD5())
            Assert.Equal(File.ReadAllBytes(l_Chemin), l_Lu.Donnees)
        Finally
            File.Delete(l_Chemin)
        End Try
    End Sub

    <Fact>
    Public Sub DamagedArchiveOrOversizedFileIsRefused()
        Dim l_Doc As New claDocument("note.txt", 1)
        l_Doc.ChargerDonnees(New Byte() {1, 2, 3, 4, 5}, True)
        Assert.False(l_Doc.DecompresserZIP())
        Assert.NotEqual("", l_Doc.Message_Erreur)

        Assert.Throws(Of ArgumentException)(Sub() l_Doc.ChargerDonnees(New Byte(1024 * 1024) {}, False))
    End Sub

End Class
