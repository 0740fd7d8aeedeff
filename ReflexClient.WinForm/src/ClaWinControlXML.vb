''' <summary>
''' Saves the state of Windows Forms and CalreVo controls as text entries in one section of a
''' settings store reached through a claXmlIniManager, and restores that state later. Each Sauver
''' overload turns a control's current value into a string and writes it under the control's Name,
''' or under an explicit name. The string goes into the section held in Section. The matching
''' Restaurer overload reads the same key back and applies it, with a default when nothing usable is
''' stored. Section must be assigned before use, since every store access except Lire_Section goes
''' through it; the remaining members pass keys, triplets and dictionaries straight to the manager.
''' </summary>
Public Class claWinControlXML

    ' Ce script ne peut accéder fichier.ini que via la classe claXmlIniManager



    Private _oXmlManager As CalreVo.Kernel.claXmlIniManager
    ''' <summary>
    ''' Section name used by every store access; until the Section property is assigned, reads and
    ''' writes land under this literal name.
    ''' </summary>
    Private _Section As String = "???"

    ''' <summary>
    ''' Keeps the manager passed in; there is no null check, so Nothing here only fails at the first
    ''' save or restore.
    ''' </summary>
    Public Sub New(ByVal p_oXmlManager As CalreVo.Kernel.claXmlIniManager)
        _oXmlManager = p_oXmlManager
    End Sub


    ' propriétés
    ' ==========

    Public Property Section() As String
        Get
            Return _Section
        End Get
        Set(ByVal Value As String)
            _Section = Value
        End Set
    End Property

    ' méthodes sauvegarder
    ' ====================


    ' vsCheckBox
    Public Sub Sauver(ByRef p_chk As CalreVo.Controls.VSCheckBox)
        ' Booleans are stored as Boolean.ToString text, True or False, which CBool in the matching
        ' Restaurer overload parses back.
        _oXmlManager.SetValue(_Section, p_chk.Name, p_chk.Checked.ToString)
    End Sub

    ' CheckBox
    Public Sub Sauver(ByRef p_chk As System.Windows.Forms.CheckBox)
        _oXmlManager.SetValue(_Section, p_chk.Name, p_chk.Checked.ToString)
    End Sub

    ''' <summary>
    ''' The key need not match the control's Name; the Restaurer overload taking p_Name reads it
    ''' back.
    ''' </summary>
    Public Sub Sauver(ByRef p_chk As System.Windows.Forms.CheckBox, p_Name As String)
        _oXmlManager.SetValue(_Section, p_Name, p_chk.Checked.ToString)
    End Sub



    ' vsDateTimeBox
    Public Sub Sauver(ByRef p_dateBox As CalreVo.Controls.VSDateTimeBox)
        ' The text written by DateTimeToISO is read back with CDate in Restaurer, so it must be a
        ' form CDate parses.
        _oXmlManager.SetValue(_Section, p_dateBox.Name, CalreVo.Kernel.DateTimeTools.DateTimeToISO(p_dateBox.BoxDate))
    End Sub

    ' vsComboBox valueMember (par défaut)
    Public Sub Sauver(ByRef p_cbo As CalreVo.Controls.VSComboBox)
        ' With no selection an empty string is stored, which the combo Restaurer overloads turn
        ' into selecting the first item.
        If p_cbo.SelectedItem Is Nothing Then
            _oXmlManager.SetValue(_Section, p_cbo.Name, "")
        Else
            _oXmlManager.SetValue(_Section, p_cbo.Name, CStr(p_cbo.SelectedValueMember))
        End If
    End Sub

    ' vsComboBox key
    Public Sub Sauver_Combobox_Key(ByRef p_cbo As CalreVo.Controls.VSComboBox)
        If p_cbo.SelectedItem Is Nothing Then
            _oXmlManager.SetValue(_Section, p_cbo.Name, "")
        Else
            ' On restore, Restaurer calls SelectKey whenever the combo has any Keys, so key text
            ' saved here pairs with that path.
            _oXmlManager.SetValue(_Section, p_cbo.Name, CStr(p_cbo.SelectedKey))
        End If
    End Sub

    ' vsComboBox value
    Public Sub Sauver_Combobox_Value(ByRef p_cbo As CalreVo.Controls.VSComboBox)
        Sauver_Combobox_Value(p_cbo, p_cbo.Name)
    End Sub

    Public Sub Sauver_Combobox_Value(ByRef p_cbo As CalreVo.Controls.VSComboBox, p_Name As String)
        If p_cbo.SelectedItem Is Nothing Then
            _oXmlManager.SetValue(_Section, p_Name, "")
        Else
            ' Value text pairs with the SelectValue path of Restaurer, taken when the combo has no
            ' Keys.
            _oXmlManager.SetValue(_Section, p_Name, p_cbo.SelectedValue.ToString)
        End If
    End Sub

    ' vsComboBox index
    Public Sub Sauver_Combobox_Index(ByRef p_cbo As CalreVo.Controls.VSComboBox)
        Sauver_Combobox_Index(p_cbo, p_cbo.Name)
    End Sub

    Public Sub Sauver_Combobox_Index(ByRef p_cbo As CalreVo.Controls.VSComboBox, p_Name As String)
        If p_cbo.SelectedItem Is Nothing Then
            _oXmlManager.SetValue(_Section, p_Name, "")
        Else
            ' Stores the position, not the content, so Restaurer_Combobox_Index gives back the
            ' same item only if the list keeps the same order.
            _oXmlManager.SetValue(_Section, p_Name, p_cbo.SelectedIndex.ToString)
        End If
    End Sub

    ' ctlpanelsselection
    Public Sub Sauver(ByRef p_panel As CtlPanelCategorieCube)
        _oXmlManager.SetValue(_Section, p_panel.Name, p_panel.FieldName)
    End Sub


    ' vsTextBox
    Public Sub Sauver(ByRef p_textbox As CalreVo.Controls.VSTextBox)
        _oXmlManager.SetValue(_Section, p_textbox.Name, p_textbox.BoxText)
    End Sub

    ' numericUpDown
    Public Sub Sauver(ByRef p_upd As System.Windows.Forms.NumericUpDown)
        _oXmlManager.SetValue(_Section, p_upd.Name, p_upd.Value.ToString)
    End Sub

    ' treeview
    Public Sub Sauver(p_tvw As System.Windows.Forms.TreeView)
        If p_tvw.SelectedNode Is Nothing Then
            _oXmlManager.SetValue(_Section, p_tvw.Name, "")
        Else
            ' The node's Tag, converted with CStr, is its stored identity; Restaurer finds the
            ' node again by comparing Tag with this text, so the first match in depth-first order
            ' wins when tags repeat.
            _oXmlManager.SetValue(_Section, p_tvw.Name, CStr(p_tvw.SelectedNode.Tag))
        End If
    End Sub


    ' trackbar
    Public Sub Sauver(ByRef p_trk As System.Windows.Forms.TrackBar)
        _oXmlManager.SetValue(_Section, p_trk.Name, p_trk.Value.ToString)
    End Sub

    ' radiobutton
    Public Sub Sauver(ByRef p_rad As System.Windows.Forms.RadioButton)
        _oXmlManager.SetValue(_Section, p_rad.Name, p_rad.Checked.ToString)
    End Sub


    ' ' ++++++++++++++++++++++++++'
    '               Restaurer
    ' ' ++++++++++++++++++++++++++'

    ' vsCheckBox
    Public Sub Restaurer(ByRef p_chk As CalreVo.Controls.VSCheckBox, Optional p_ValeurDefaut As Boolean = False)
        Dim strValeur As String
        ' A missing key and an empty value both read as empty and give the default; other text
        ' must be something CBool accepts, such as True, False or a number, or it throws.
        strValeur = _oXmlManager.GetValue(_Section, p_chk.Name, "")
        If strValeur.Length = 0 Then
            p_chk.Checked = p_ValeurDefaut
        Else
            p_chk.Checked = CBool(strValeur)
        End If
    End Sub

    ' CheckBox
    Public Sub Restaurer(ByRef p_chk As System.Windows.Forms.CheckBox, Optional p_ValeurDefaut As Boolean = False)
        Restaurer(p_chk, p_chk.Name, p_ValeurDefaut)
    End Sub

    Public Sub Restaurer(ByRef p_chk As System.Windows.Forms.CheckBox, p_Name As String, Optional p_ValeurDefaut As Boolean = False)
        Dim strValeur As String
        strValeur = _oXmlManager.GetValue(_Section, p_Name, "")
        If strValeur.Length = 0 Then
            p_chk.Checked = p_ValeurDefaut
        Else
            p_chk.Checked = CBool(strValeur)
        End If
    End Sub



    ' vsDateTime
    Public Sub Restaurer(ByRef p_dateBox As CalreVo.Controls.VSDateTimeBox)
        Dim strValeur As String
        strValeur = _oXmlManager.GetValue(_Section, p_dateBox.Name, "")
        If strValeur.Length = 0 Then
            p_dateBox.SetNullDate()
        Else
            ' CDate parses with the current culture's rules.
            p_dateBox.BoxDate = CDate(strValeur)
        End If
    End Sub

    ' vsComboBox value
    Public Sub Restaurer(ByRef p_cbo As CalreVo.Controls.VSComboBox, p_ValeurDefaut As String)
        Restaurer(p_cbo, p_cbo.Name, p_ValeurDefaut)
    End Sub

    Public Sub Restaurer(ByRef p_cbo As CalreVo.Controls.VSComboBox, p_Name As String, p_ValeurDefaut As String)
        Dim strValeur As String
        ' Unlike the other overloads, the default is passed to GetValue, so the first item is
        ' selected only when the stored text and the default are both empty. Any Keys decide
        ' between SelectKey and SelectValue: stored FR with Keys present calls SelectKey("FR").
        strValeur = _oXmlManager.GetValue(_Section, p_Name, p_ValeurDefaut)
        If strValeur.Length = 0 Then
            p_cbo.SelectFirstItem()
        ElseIf p_cbo.Keys.Count > 0 Then
            p_cbo.SelectKey(strValeur)
        Else
            p_cbo.SelectValue(strValeur)
        End If
    End Sub

    ' vsComboBox valeur entière
    Public Sub Restaurer(ByRef p_cbo As CalreVo.Controls.VSComboBox, p_ValeurDefaut As Int32)
        Restaurer(p_cbo, p_cbo.Name, p_ValeurDefaut)
    End Sub

    Public Sub Restaurer(ByRef p_cbo As CalreVo.Controls.VSComboBox, p_Name As String, p_ValeurDefaut As Int32)
        Dim strValeur As String
        strValeur = _oXmlManager.GetValue(_Section, p_Name, p_ValeurDefaut.ToString())
        If strValeur.Length = 0 Then
            p_cbo.SelectFirstItem()
        ElseIf p_cbo.Keys.Count > 0 Then
            ' Val reads the leading number and CInt rounds it: "12" gives 12, "3.6" gives 4, and
            ' text with no leading digits gives 0.
            Dim intValeur As Integer = CInt(Val(strValeur))
            p_cbo.SelectKey(intValeur)
        Else
            Dim intValeur As Integer = CInt(Val(strValeur))
            p_cbo.SelectValue(intValeur)
        End If
    End Sub

    ' vsComboBox index
    Public Sub Restaurer_Combobox_Index(ByRef p_cbo As CalreVo.Controls.VSComboBox, p_IndexDefaut As Int32)
        Restaurer_Combobox_Index(p_cbo, p_cbo.Name, p_IndexDefaut)
    End Sub

    Public Sub Restaurer_Combobox_Index(ByRef p_cbo As CalreVo.Controls.VSComboBox, p_Name As String, p_IndexDefaut As Int32)
        Dim strValeur As String
        ' The default index goes to GetValue as text, so with p_IndexDefaut = 2 and no stored
        ' entry, Val("2") selects index 2.
        strValeur = _oXmlManager.GetValue(_Section, p_Name, p_IndexDefaut.ToString())
        If strValeur.Length = 0 Then
            p_cbo.SelectFirstItem()
        Else
            ' If setting the index throws, the first item is selected instead of letting the error
            ' escape.
            Try
                p_cbo.SelectedIndex = CInt(Val(strValeur))
            Catch
                p_cbo.SelectFirstItem()
            End Try
        End If
    End Sub


    ' ctlpanelsselection
    Public Sub Restaurer(ByRef p_panel As CtlPanelCategorieCube, Optional p_ValeurDefaut As String = "")
        ' No empty check: whatever GetValue returns, including an empty string, goes straight into
        ' FieldName.
        p_panel.FieldName = _oXmlManager.GetValue(_Section, p_panel.Name, p_ValeurDefaut)
    End Sub


    ' vsTextBox
    Public Sub Restaurer(ByRef p_textbox As CalreVo.Controls.VSTextBox, Optional p_ValeurDefaut As String = "")
        ' An empty stored value clears the box, since the text is assigned as read.
        p_textbox.BoxText = _oXmlManager.GetValue(_Section, p_textbox.Name, p_ValeurDefaut)
    End Sub


    ' numericUpDown
    Public Sub Restaurer(ByRef p_upd As System.Windows.Forms.NumericUpDown)
        Dim strValeur As String = _oXmlManager.GetValue(_Section, p_upd.Name, "")
        If strValeur.Length = 0 Then
            ' With nothing stored the control drops to its Minimum; a stored number is not
            ' clamped, so one outside Minimum..Maximum makes the Value setter throw.
            p_upd.Value = p_upd.Minimum
        Else
            p_upd.Value = CDec(Val(strValeur))
        End If
    End Sub


    ' treeview
    Public Sub Restaurer(ByRef p_tvw As System.Windows.Forms.TreeView)
        Dim strValeur As String
        strValeur = _oXmlManager.GetValue(_Section, p_tvw.Name, "")
        If strValeur.Length = 0 Then
            p_tvw.SelectedNode = Nothing
        Else
            ' When no node has a matching Tag the search returns Nothing, which clears the
            ' selection exactly like an empty entry.
            p_tvw.SelectedNode = f_treeview_Find_Node(p_tvw.Nodes, strValeur)
        End If
    End Sub


    ' trackbar
    Public Sub Restaurer(ByRef p_trk As System.Windows.Forms.TrackBar)
        Dim strValeur As String
        strValeur = _oXmlManager.GetValue(_Section, p_trk.Name, "")
        If strValeur.Length = 0 Then
            ' A missing value gives 0, brought within Minimum..Maximum. TrackBar.Value throws if
            ' the stored number lies outside Minimum..Maximum.
            p_trk.Value = Math.Max(p_trk.Minimum, Math.Min(p_trk.Maximum, 0))
        Else
            ' Val then CInt, so "7" gives 7 and unparsable text gives 0.
            p_trk.Value = CInt(Val(strValeur))
        End If
    End Sub


    ' radiobutton
    Public Sub Restaurer(ByRef p_rad As System.Windows.Forms.RadioButton, Optional p_ValeurDefaut As Boolean = False)
        Dim strValeur As String
        strValeur = _oXmlManager.GetValue(_Section, p_rad.Name, "")
        If strValeur.Length = 0 Then
            p_rad.Checked = p_ValeurDefaut
        Else
            p_rad.Checked = CBool(strValeur)
        End If
    End Sub

    ' ' ' ' '  Gestion des listes  ' ' ' ' '

    Public Function Lire_Valeur(ByRef p_Cle As String, Optional p_ValeurDefaut As String = "") As String

        ' Free key access in the current section, for values not tied to a control.
        Lire_Valeur = _oXmlManager.GetValue(_Section, p_Cle, p_ValeurDefaut)

    End Function

    Public Function Lire_Triplet(ByRef p_Cle As String) As String()

        ' Reads back a key written by Sauver_Triplet; the array comes unchanged from GetTriplet.
        Lire_Triplet = _oXmlManager.GetTriplet(_Section, p_Cle)

    End Function
    Public Sub Sauver_Valeur(ByVal p_Cle As String, ByVal p_Valeur As String)

        _oXmlManager.SetValue(_Section, p_Cle, p_Valeur)

    End Sub

    Public Sub Sauver_Triplet(ByVal p_Cle As String, ByVal p_Nom As String, ByVal p_Valeur As String)

        _oXmlManager.SetTriplet(_Section, p_Cle, p_Nom, p_Valeur)

    End Sub


    Public Function Lire_Cles() As ArrayList

        ' Returns the key list of the current section as the manager builds it.
        Lire_Cles = _oXmlManager.GetKeysInSection(_Section)

    End Function

    Public Function Lire_Section(ByVal p_NomSection As String) As Dictionary(Of String, String)

        ' The only store access that ignores Section: it reads the section named by the argument.
        Lire_Section = _oXmlManager.GetDictionaryOfItemsInSection(p_NomSection)

    End Function


    ' ' ' ' '  Gestion des dictionnaires  ' ' ' ' '

    Public Function Lire_Dictionnaire(p_NomControle As String) As Dictionary(Of String, String)

        ' Data is grouped under p_NomControle inside the current section; Sauver_Dictionnaire
        ' writes the same shape.
        Lire_Dictionnaire = _oXmlManager.GetData(_Section, p_NomControle)

    End Function

    Public Sub Sauver_Dictionnaire(p_NomControle As String, p_dic_Data As Dictionary(Of String, String))

        _oXmlManager.SetData(_Section, p_NomControle, p_dic_Data)

    End Sub

    Public Function Lire_Liste_de_Dictionnaire() As ArrayList

        ' Returns all dictionary data of the current section; Sauver_Liste_Dictionnaires hands
        ' such a list back to SetDataInSection.
        Lire_Liste_de_Dictionnaire = _oXmlManager.GetDataInSection(_Section)

    End Function
    Public Sub Sauver_Liste_Dictionnaires(p_List As ArrayList)

        _oXmlManager.SetDataInSection(_Section, p_List)

    End Sub

    ' treeview

    Private Function f_treeview_Find_Node(p_Nodes As TreeNodeCollection, p_Value As String) As TreeNode

        Dim Node As TreeNode
        Dim foundNode As TreeNode = Nothing

        ' Depth-first, pre-order: each node is compared before its children, and its whole subtree
        ' before later siblings.
        For Each Node In p_Nodes
            ' Tag is Object, so this is a late-bound comparison with the text saved by the
            ' TreeView Sauver overload.
            If Node.Tag = p_Value Then
                foundNode = Node
                Exit For
            End If
            ' foundNode is overwritten for each sibling, so it ends as Nothing unless a match
            ' broke the loop; an empty collection returns Nothing at once.
            foundNode = f_treeview_Find_Node(Node.Nodes, p_Value)
            ' A match found deep in the tree stops every level of the recursion through this Exit
            ' For.
            If Not foundNode Is Nothing Then Exit For
        Next

        Return foundNode

    End Function


End Class
