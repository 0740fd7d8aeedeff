Imports CalreVo.Controls

''' <summary>The code picker finding the label of a typed code in its DataSet.</summary>
Public Class CodeLibellePickerTests

    Private Shared Function Picker() As VsCodeLibellePicker
        Dim ds As New DataSet()
        Dim t = ds.Tables.Add("pays")
        t.Columns.Add("code") : t.Columns.Add("libelle")
        t.Rows.Add("FR", "France") : t.Rows.Add("DE", "Allemagne")
        Return New VsCodeLibellePicker With {.Source = ds, .Table = "pays", .Colonne_Code = "code", .Colonne_Libelle = "libelle"}
    End Function

    <Fact>
    Public Sub KnownCodeShowsItsLabel()
        Dim p = Picker()
        p.Text = "DE"
        Assert.Equal("Allemagne", p.GetLibelle())
        Assert.Equal("DE", p.GetCode())
        Assert.Equal(Color.White, p.BoxBackColor)
    End Sub

    <Fact>
    Public Sub UnknownCodeHasNoLabelAndIsMarked()
        Dim p = Picker()
        p.Text = "DE"
        p.Text = "XX"
        Assert.Equal("", p.GetLibelle())
        Assert.Equal(Color.Salmon, p.BoxBackColor)
    End Sub

End Class
