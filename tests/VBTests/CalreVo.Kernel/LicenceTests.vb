Imports System.IO
Imports System.Security.Cryptography
Imports CalreVo.Kernel

Public Class LicenceTests

    ' Set up as the programs do at start-up; the product name is unique so no installed licence is found.
    Private Shared Function NouveauManager() As claLicenceManager
        ' Each manager gets a product name with a fresh GUID, so no licence already on the machine
        ' can match it.
        Return New claLicenceManager With {.LIC_IL = 1, .LIC_VL = 1, .LIC_CLV = "<LICENCE_VERIFICATION_KEY>",
            .LIC_NbParties = 1, .LIC_CEV = "<LICENCE_EVAL_CODE>", .Nom_Produit = "KernelTest" & Guid.NewGuid().ToString("N"),
            .SLN_Actif = True, .SLN_DAC = 6}
    End Function

    <Fact>
    Public Sub WithNoLicenceTheCheckRefusesAndGrantsNothing()
        Dim oLm = NouveauManager()

        ' With no licence installed, VL refuses, evaluation is off, options read False, tokens
        ' read 0, and the named user is invalid with no token.
        Assert.False(oLm.VL("0000"))
        Assert.False(oLm.Eval.Activee)
        Assert.False(oLm.SLN_Client)
        Assert.False(oLm.Options.GetOptionBool(1, 1))
        Assert.Equal(0, oLm.Options.GetOptionJeton(3))
        Dim oUser = oLm.Charger_User_Licence_Nommee()
        Assert.False(oUser.Valide)
        Assert.False(oUser.Possede_Jeton(3))
    End Sub

    <Fact>
    Public Sub ALicenceSignedWithAnotherKeyIsNotInstalled()
        Dim oLm = NouveauManager()
        ' The lines are joined with line feeds and signed with HMAC-SHA256 under a key other than
        ' the manager's, then written with a Signature line at the end.
        Dim tLignes = {"Produit=" & oLm.Nom_Produit, "IL=1", "VL=1", "NbParties=1", "Type=Monoposte", "Titulaire=X", "Options=1.1,1.2", "Jetons=3:1"}
        Dim sSignature As String
        Using oHmac As New HMACSHA256(Text.Encoding.UTF8.GetBytes("une autre clé"))
            sSignature = Convert.ToBase64String(oHmac.ComputeHash(Text.Encoding.UTF8.GetBytes(String.Join(vbLf, tLignes))))
        End Using
        Dim sFichier = Path.GetTempFileName()
        File.WriteAllLines(sFichier, tLignes.Concat({"Signature=" & sSignature}))

        ' The bad signature must stop installation: Installer_Licence returns False,
        ' LicenceModifiee stays False, no file appears at Chemin_Fichier_CA, and VL still refuses.
        Assert.False(oLm.Installer_Licence(sFichier))
        Assert.False(oLm.LicenceModifiee)
        Assert.False(File.Exists(oLm.Chemin_Fichier_CA))
        Assert.False(oLm.VL("0000"))
        File.Delete(sFichier)
    End Sub

End Class
