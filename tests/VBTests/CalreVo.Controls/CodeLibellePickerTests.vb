Imports CalreVo.Controls

''' <summary>The code picker finding the label of a typed code in its DataSet.</summary>
Public Class CodeLibellePickerTests

    ''' <summary>
    ''' Three rows: two codes with a label, and XK whose label is DBNull, so a known code with no
    ''' label can be told apart from an unknown one.
    ''' </summary>
    Private Shared Function Picker() As VsCodeLibellePicker
        Dim ds As New DataSet()
        Dim t = ds.Tables.Add("pays")
        t.Columns.Add("code") : t.Columns.Add("libelle")
        t.Rows.Add("FR", "France") : t.Rows.Add("DE", "Allemagne") : t.Rows.Add("XK", DBNull.Value)
        Return New VsCodeLibellePicker With {.Source = ds, .Table = "pays", .Colonne_Code = "code", .Colonne_Libelle = "libelle"}
    End Function

    <Fact>
    Public Sub KnownCodeShowsItsLabel()
        Dim p = Picker()
        ' Setting Text makes the picker look up the code in the Source table: DE matches the
        ' second row, giving the label Allemagne and a white box.
        p.Text = "DE"
        Assert.Equal("Allemagne", p.GetLibelle())
        Assert.Equal("DE", p.GetCode())
        Assert.Equal(Color.White, p.BoxBackColor)
    End Sub

    <Fact>
    Public Sub KnownCodeWithoutALabelIsAcceptedWithAnEmptyLabel()
        Dim p = Picker()
        p.Text = "XK"
        ' The DBNull label comes back as an empty string, yet the code still counts as known, so
        ' the box stays white rather than salmon.
        Assert.Equal("", p.GetLibelle())
        Assert.Equal(Color.White, p.BoxBackColor)
    End Sub

    <Fact>
    Public Sub DisposingThePickerDisposesTheControl()
        Dim p = Picker()
        p.Dispose()
        Assert.True(p.IsDisposed)
    End Sub

    <Fact>
    Public Sub UnknownCodeHasNoLabelAndIsMarked()
        Dim p = Picker()
        ' DE is typed first so that a label and a white box are already set; XX must then clear
        ' the label and mark the box, not keep the earlier values.
        p.Text = "DE"
        p.Text = "XX"
        Assert.Equal("", p.GetLibelle())
        Assert.Equal(Color.Salmon, p.BoxBackColor)
    End Sub

    <Fact>
    Public Sub DecimalBoxWritesTheFractionTypedWithAComma()
        EnFrancais(Sub()
                       Dim t As New DataTable("tarifs")
                       t.Columns.Add("prix", GetType(Double))
                       t.Rows.Add(0.0)
                       Using f As New Form()
                           ' Under fr-FR the decimal box must read the comma as the decimal
                           ' separator: 12,5 typed ends up as 12.5 in the Double column.
                           Dim p As New VsCodeLibellePicker With {.BoxDataType = eTextBoxDataType.Decimal}
                           f.Controls.Add(p)
                           p.BindData(t, "prix")
                           f.Show()
                           ' The box the user types the value into.
                           Dim lSaisie = CType(GetType(VsCodeLibellePicker).GetProperty("CodeTextBox", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(p), TextBox)
                           ' Typed straight into the inner box reached by reflection; WriteValue
                           ' then pushes the text through the binding without waiting for the
                           ' focus to leave.
                           lSaisie.Text = "12,5"
                           p.DataBindings(0).WriteValue()
                           Assert.Equal(12.5, CDbl(t.Rows(0)("prix")))
                       End Using
                   End Sub)
    End Sub

End Class
