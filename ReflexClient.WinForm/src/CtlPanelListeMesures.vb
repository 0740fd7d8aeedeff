' A WinForms panel with two measure trees: the left tree lists first-level groups, and selecting
' one reloads the right tree with that group's measures. It then expands the groups that hold
' measures already present in the selection table. Callers assign the three data tables, call
' Initialiser to build and wire the trees, then call Configurer to pick generic or typed mode and
' do the first load. The generic flag decides both the loader arguments and which field of the
' selection table is read. A private routine walks every group and writes each leaf measure, with
' its group path, to a CSV file.
Imports CalreVo

Public Class CtlPanelListeMesures

    Private _dt_Groupe As Common.dsCubeSchema.dtCubeGroupeDataTable
    Private _dt_MesureRef As Common.dsCubeConfig.dtCubeMesureDataTable
    ''' <summary>
    ''' Rows already selected; they are read in Position order only to decide which groups in the
    ''' right tree to expand.
    ''' </summary>
    Private _dt_MesureSelect As Common.dsCubeConfig.dtCubeMesureSelectDataTable
    ''' <summary>
    ''' Set by Configurer. It picks the loader flags and whether FieldName_Gen or FieldName_Typ
    ''' drives expansion.
    ''' </summary>
    Private _Generic As Boolean = False
    ''' <summary>
    ''' While this is false, the radio and left-tree handlers do nothing. So the Checked change and
    ''' selection made inside Configurer trigger no extra reloads unless the caller has already set
    ''' Actif.
    ''' </summary>
    Private _Actif As Boolean = False

    Public tvw1 As CtlTreeviewMesures
    Public tvw2 As CtlTreeviewMesures


    Public Property dt_Groupe As Common.dsCubeSchema.dtCubeGroupeDataTable
        Get
            Return _dt_Groupe
        End Get
        Set(ByVal value As Common.dsCubeSchema.dtCubeGroupeDataTable)
            _dt_Groupe = value
        End Set
    End Property

    Public Property dt_MesureRef As Common.dsCubeConfig.dtCubeMesureDataTable
        Get
            Return _dt_MesureRef
        End Get
        Set(ByVal value As Common.dsCubeConfig.dtCubeMesureDataTable)
            _dt_MesureRef = value
        End Set
    End Property

    Public Property dt_MesureSelect As Common.dsCubeConfig.dtCubeMesureSelectDataTable
        Get
            Return _dt_MesureSelect
        End Get
        Set(ByVal value As Common.dsCubeConfig.dtCubeMesureSelectDataTable)
            _dt_MesureSelect = value
        End Set
    End Property

    Public Property Actif As Boolean
        Get
            Return _Actif
        End Get
        Set(value As Boolean)
            _Actif = value
        End Set
    End Property


    ''' <summary>
    ''' Must run before Configurer, which dereferences tvw1 and tvw2 without a check.
    ''' </summary>
    Public Sub Initialiser()
        tvw1 = New CtlTreeviewMesures
        tvw2 = New CtlTreeviewMesures

        tvw1.Name = "tvw1"
        tvw2.Name = "tvw2"

        Me.pan1.Controls.Add(Me.tvw1)
        Me.pan2.Controls.Add(Me.tvw2)

        ' Docking handles controls at the back of the z-order first, so the title strips keep
        ' their place and each tree fills only the remaining space.
        pan_Titre1.SendToBack()
        pan_Titre2.SendToBack()

        tvw1.Dock = DockStyle.Fill
        tvw2.Dock = DockStyle.Fill

        ' The radio buttons are wired through Handles. Only these three tree events are attached
        ' here.
        AddHandler tvw1.AfterSelect, AddressOf tvw1_AfterSelect
        AddHandler tvw2.DragEnter, AddressOf tvw2_DragEnter
        AddHandler tvw2.DragOver, AddressOf tvw2_DragOver

    End Sub


    ''' <summary>
    ''' The data tables must already be set, because they are copied into both trees here rather
    ''' than read later.
    ''' </summary>
    Public Sub Configurer(ByVal p_Generic As Boolean, ByVal p_flag_Exercice As Boolean)

        _Generic = p_Generic
        tvw1.dt_Groupe = _dt_Groupe
        tvw1.dt_MesureRef = _dt_MesureRef
        tvw2.dt_Groupe = _dt_Groupe
        tvw2.dt_MesureRef = _dt_MesureRef
        tvw1.EnableMultiSelection = True
        tvw2.EnableMultiSelection = True

        If p_Generic = True Then
            rad_Annees.Visible = True
            rad_Exercices.Visible = True

            lbl_ts_Icone.Image = tvw2.iml_Treeview.Images(CtlTreeviewMesures.ctIndex_Mesure_Gen_Std)

            ima_Ajouter_1.Image = tvw2.iml_Treeview.Images(CtlTreeviewMesures.ctIndex_Mesure_Typ_Std)
            ima_Ajouter_3.Image = tvw2.iml_Treeview.Images(CtlTreeviewMesures.ctIndex_Mesure_Gen_Std)
        Else
            rad_Annees.Visible = False
            rad_Exercices.Visible = False

            lbl_ts_Icone.Image = tvw2.iml_Treeview.Images(CtlTreeviewMesures.ctIndex_Mesure_Typ_Std)

            ima_Ajouter_1.Visible = False
            ima_Ajouter_2.Visible = False
            ima_Ajouter_3.Image = tvw2.iml_Treeview.Images(CtlTreeviewMesures.ctIndex_Mesure_Typ_Std)
        End If

        ' Setting Checked raises CheckedChanged, which reloads only if Actif is already true. The
        ' explicit load below covers the other case.
        If p_flag_Exercice = True Then
            rad_Exercices.Checked = True
        Else
            rad_Annees.Checked = True
        End If

        Me.f_Charger_Groupe_1er_Niveau()

        ' If the group load leaves no node selected, the right tree is not loaded here.
        If Me.tvw1.SelectedNode IsNot Nothing Then
            Me.f_Charger_Mesures(tvw1.SelectedNode.Name)
        End If


        f_Localiser()


    End Sub

    ''' <summary>
    ''' Relies on the group lookup leaving tvw1.SelectedNode set, because its Name is read right
    ''' away.
    ''' </summary>
    Public Sub Selectionner_Mesure(ByVal p_FieldName As String, ByVal p_Selectionner_Mesure As Boolean)

        tvw1.Mesure_Selectionner_Groupe_1er_Niveau(p_FieldName)
        f_Charger_Mesures(tvw1.SelectedNode.Name)

        ' Lets pending layout and window messages run, so the freshly loaded right tree is settled
        ' before one of its nodes is selected.
        tvw2.ResumeLayout()
        Application.DoEvents()

        If p_Selectionner_Mesure Then tvw2.Selectionner_Mesure(p_FieldName)

        f_Deployer_Groupes_Mesures()

    End Sub

    Private Sub f_Localiser()

        lbl_Titre1.Text = [Global].g_Local.GetText(Asy.IdRes, "_#1587", "Domaines", New String() {})
        lbl_Titre2.Text = [Global].g_Local.GetText(Asy.IdRes, "_#1588", "Mesures du domaine", New String() {})

        rad_Annees.Text = [Global].g_Local.GetText(Asy.IdRes, "_#0575", "Années", New String() {})
        rad_Exercices.Text = [Global].g_Local.GetText(Asy.IdRes, "_#1059", "Exercices", New String() {})

    End Sub

    ''' <summary>
    ''' The argument pairs are (False, False) for generic with years, (False, True) for generic with
    ''' exercices, and (True, False) for typed mode.
    ''' </summary>
    Private Sub f_Charger_Groupe_1er_Niveau()
        If _Generic Then
            If rad_Annees.Checked = True Then
                tvw1.Charger_Groupes_1er_niveau(False, False)
            Else
                tvw1.Charger_Groupes_1er_niveau(False, True)
            End If
        Else
            tvw1.Charger_Groupes_1er_niveau(True, False)
        End If
    End Sub

    ''' <summary>
    ''' Generic mode passes (False, True) and typed mode passes (True, False), mirroring the group
    ''' loader.
    ''' </summary>
    Private Sub f_Charger_Mesures(ByVal p_GroupName As String)


        If _Generic Then
            tvw2.Charger_Mesures_Groupe(p_GroupName, False, True)
        Else
            tvw2.Charger_Mesures_Groupe(p_GroupName, True, False)
        End If

        f_Deployer_Groupes_Mesures()

    End Sub

    Private Sub f_Deployer_Groupes_Mesures()

        Dim l_dr As Common.dsCubeConfig.dtCubeMesureSelectRow
        Dim i As Integer

        ' An empty filter returns every row; the second argument sorts them by the Position
        ' column.
        Dim l_drs() As DataRow = _dt_MesureSelect.Select("", _dt_MesureSelect.PositionColumn.ColumnName)

        For i = 0 To l_drs.Length - 1
            l_dr = CType(l_drs(i), Common.dsCubeConfig.dtCubeMesureSelectRow)
            ' In generic mode, rows whose generic field name is empty are skipped. In typed mode,
            ' every row's typed field name is passed.
            If _Generic Then
                If l_dr.FieldName_Gen.Length > 0 Then
                    tvw2.Deployer_Groupe_Mesure(l_dr.FieldName_Gen)
                End If
            Else
                tvw2.Deployer_Groupe_Mesure(l_dr.FieldName_Typ)
            End If

        Next
    End Sub


    ''' <summary>
    ''' Both radios share this handler. Switching the choice raises it for the button being
    ''' unchecked and again for the one being checked, so the groups are loaded twice.
    ''' </summary>
    Private Sub rad_Annees_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad_Annees.CheckedChanged, rad_Exercices.CheckedChanged
        If _Actif Then f_Charger_Groupe_1er_Niveau()
    End Sub

    Private Sub tvw1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        If _Actif Then f_Charger_Mesures(e.Node.Name)
    End Sub

    Private Sub tvw2_DragEnter(sender As Object, e As DragEventArgs)

        ' Only tree-node or list-item payloads get the Move effect on entry.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) = True _
                OrElse e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub tvw2_DragOver(sender As Object, e As DragEventArgs)
        ' Move is reported on every drag-over, whatever the data.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub pan_Droit_Click(sender As Object, e As EventArgs) Handles pan_Droit.Click

    End Sub

    ''' <summary>
    ''' Reloads the right tree for each top-level group in turn and exports it. Afterwards the right
    ''' tree is left showing the last group.
    ''' </summary>
    Private Sub f_Creer_Liste_Nodes()

        Dim sw As Kernel.claCsvStreamWriter
        Dim sfd As SaveFileDialog = New SaveFileDialog
        sfd.Title = "Exporter dans un fichier"
        sfd.FileName = "Mesures cube "
        sfd.DefaultExt = ".csv"
        sfd.RestoreDirectory = False

        If sfd.ShowDialog() = DialogResult.OK Then

            ' The writer separates fields with semicolons, the same character the path code below
            ' uses to join group names.
            sw = New Kernel.claCsvStreamWriter(sfd.FileName, ";", False)

            For Each nd_Top As TreeNode In tvw1.Nodes
                f_Charger_Mesures(nd_Top.Name)
                tvw2.ResumeLayout()
                Application.DoEvents()
                f_parcourir_nodes(tvw2.Nodes, sw, nd_Top.Text)
            Next

            sfd = Nothing

            sw.Close()

        End If
    End Sub

    ''' <summary>
    ''' Builds the group path by joining node texts with ";" while descending, then at each leaf
    ''' splits it back into one column per level. For example, Ventes &gt; CA &gt; leaf CA HT gives
    ''' the row Ventes;CA;CA HT. A node text that itself contains ";" therefore yields extra
    ''' columns.
    ''' </summary>
    Private Sub f_parcourir_nodes(ByVal p_nodes As TreeNodeCollection, sw As Kernel.claCsvStreamWriter, p_groupe As String)

        Dim l_groupe_Text As String
        Dim l_groupes() As String

        For Each nd_item As TreeNode In p_nodes

            If nd_item.Nodes.Count > 0 Then
                If p_groupe.Length > 0 Then
                    l_groupe_Text = p_groupe & ";" & nd_item.Text
                Else
                    l_groupe_Text = nd_item.Text
                End If
                f_parcourir_nodes(nd_item.Nodes, sw, l_groupe_Text)
            Else
                ' Only leaves (nodes with no children) become rows. Groups add a path level but
                ' are never written on their own.
                l_groupes = p_groupe.Split(";"c)
                For i As Integer = 0 To l_groupes.GetUpperBound(0)
                    sw.AddValue(l_groupes(i))
                Next
                sw.AddValue(nd_item.Text)
                sw.NewLine()
            End If
        Next


    End Sub

End Class
