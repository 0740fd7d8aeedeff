''' <summary>
''' Visualisation de tables de données (diagnostic) : un onglet par table.
''' Ajouter les tables puis appeler Formulaire_Configurer avant Show.
''' </summary>
Public Class frmTableViewer
    Inherits Form

    Private ReadOnly tab_Tables As New TabControl With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "Tables"
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(900, 600)
        Controls.Add(tab_Tables)
    End Sub

    ''' <summary>Ajoute un onglet pour la table, nommé p_Nom.</summary>
    Public Sub Ajouter_Datatable(ByVal p_Table As DataTable, ByVal p_Nom As String)
        If p_Table Is Nothing Then Return
        Dim oPage As New TabPage(p_Nom & " (" & p_Table.Rows.Count & ")")
        oPage.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .DataSource = p_Table, .ReadOnly = True,
                                                  .AllowUserToAddRows = False, .AllowUserToDeleteRows = False})
        tab_Tables.TabPages.Add(oPage)
    End Sub

    ''' <summary>Ajoute un onglet par table du dataset, nommé "p_Nom.table".</summary>
    Public Sub Ajouter_Dataset(ByVal p_Dataset As DataSet, ByVal p_Nom As String)
        If p_Dataset Is Nothing Then Return
        For Each oTable As DataTable In p_Dataset.Tables
            Ajouter_Datatable(oTable, p_Nom & "." & oTable.TableName)
        Next
    End Sub

    ''' <summary>Ajoute p_Table s'il est fourni, puis titre la fenêtre.</summary>
    Public Sub Formulaire_Configurer(Optional ByVal p_Table As DataTable = Nothing)
        If p_Table IsNot Nothing Then Ajouter_Datatable(p_Table, p_Table.TableName)
        Text = "Tables (" & tab_Tables.TabPages.Count & ")"
    End Sub

End Class
