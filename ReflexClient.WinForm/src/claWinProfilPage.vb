' Applies a user profile's field restrictions to the controls of a Windows Forms form, and can
' undo them. The constructor loads the profile's field rows for one table into _dtChamps and
' builds two empty tables: one for restrictions and one mapping restrictions to control names.
' Creation_Restriction_Control_Generique fills the second table from the form's
' Liste_Habilitations, while nothing in this class adds restriction rows.
' AppliqueRestrictionFormulaire joins the three tables, picks each restriction's level for a
' relation type, and changes control properties through Controle_Modification_Habilitation objects
' kept in _lstModificationControle, which RestaureRestrictionFormulaire replays to put values
' back.
Imports System.Reflection

Public Class Asy

    Public Shared Property IdRes() As Integer = 2


End Class

Public MustInherit Class claWinProfilChamp

    Protected _oBag As ReflexClient.Common.claBag
    ''' <summary>
    ''' One row per restriction, keyed by a Byte id. That id is matched against num_champ in
    ''' _dtChamps.
    ''' </summary>
    Protected _dtHabilitations As DataTable
    ''' <summary>
    ''' Maps each restriction id to control names. Creation_Restriction_Control_Generique fills it,
    ''' numbering rows from 0.
    ''' </summary>
    Protected _dtHabilitationsControles As DataTable
    ''' <summary>
    ''' Holds the profile field rows for _Id_Table_Profil only, and stays unset when
    ''' Fill_Detail_Profil returns False.
    ''' </summary>
    Protected _dtChamps As DataTable
    Protected _frmParent As Form
    Private _dsProfils As Common.dsProfil1
    Private _claAppProfil As AppLayer.claAppProfil
    Private _IdProfil As Integer

    Protected _Id_Table_Profil As eProfilTable
    Protected _IndiceNumerotation As Integer
    ''' <summary>
    ''' Records every property change made by AppliqueRestrictionFormulaire, in order, so
    ''' RestaureRestrictionFormulaire can undo it.
    ''' </summary>
    Protected _lstModificationControle As List(Of Controle_Modification_Habilitation)

    Private _ErrorMsg As String

    Public MustOverride Function Initialise_Restrictions() As Boolean

    Public Sub New(ByVal p_Bag As ReflexClient.Common.claBag, ByVal p_IdProfil As Integer, ByVal p_Indice As Integer, ByVal p_id_Table_Profil As eProfilTable, ByRef p_frmParent As Form)
        MyBase.New()
        Me._oBag = p_Bag
        Me._IdProfil = p_IdProfil
        Me._Id_Table_Profil = p_id_Table_Profil
        Me._IndiceNumerotation = p_Indice
        Me._frmParent = p_frmParent
        Me._lstModificationControle = New List(Of Controle_Modification_Habilitation)
        ' Reading comes first. At this point _claAppProfil is always Nothing, so every instance
        ' creates a new claAppProfil from the bag.
        Call f_Lecture_Profil_Champ()
        Call f_Initialise_DataTables()

    End Sub


    Public Property AppProfil() As AppLayer.claAppProfil
        Get
            Return Me._claAppProfil
        End Get
        Set(value As AppLayer.claAppProfil)
            Me._claAppProfil = value
        End Set
    End Property

    Public Function GetListeRestrictions() As DataTable
        Return Me._dtHabilitations
    End Function

    ''' <summary>
    ''' Returns a copy, and -1 means no filter. For example, an argument of 3 keeps only the rows
    ''' whose id_restriction is 3.
    ''' </summary>
    Public Function GetListeRestrictionControles(Optional ByVal p_idRestriction As Integer = -1) As DataTable
        Dim v As DataView = New DataView(Me._dtHabilitationsControles)
        If p_idRestriction <> -1 Then
            v.RowFilter = "id_restriction  = " & p_idRestriction.ToString
        End If
        Return v.ToTable
    End Function

    Public Function RestaureRestrictionFormulaire(ByRef p_frmParent As Form, ByVal p_IdTypeRelation As Integer) As Boolean
        ' Each recorded change puts back its own value, and the list is then cleared so a second
        ' call does nothing.
        For Each appMod As Controle_Modification_Habilitation In Me._lstModificationControle
            appMod.Retaure_Valeur()
        Next
        Me._lstModificationControle.Clear()

        Return True
    End Function

    Public Function AppliqueRestrictionFormulaire(ByRef p_frmParent As Form, ByVal p_IdTypeRelation As Integer, Optional ByVal p_Inverse As Boolean = False) As Boolean
        Dim Habilitations_Restrictions As Integer
        Dim ctrl As Control
        Dim strCtrl As String

        ' A Nothing argument keeps the form given to the constructor, so later control searches
        ' still have a root.
        If Not p_frmParent Is Nothing Then
            Me._frmParent = p_frmParent
        End If

        ' Inverse mode only undoes earlier changes and applies nothing new.
        If p_Inverse Then
            Call RestaureRestrictionFormulaire(p_frmParent, p_IdTypeRelation)
            Return True
        End If




        For Each r_Habilitaiton As DataRow In Me._dtHabilitations.Rows
            Habilitations_Restrictions = 0


            ' Rows are sorted by id_type_relation ascending and the last match wins, so a row for
            ' the exact relation type overrides the general row with type 0. For example, rows
            ' (type 0, level 1) and (type 3, level 2) give level 2 for relation 3 and level 1 for
            ' relation 5. With no match the level stays 0 and the restriction is skipped.
            For Each rRestriction As DataRow In Me._dtChamps.Select("num_champ = " & r_Habilitaiton.Item("id"), "id_type_relation ASC")
                If p_IdTypeRelation = rRestriction.Item("id_type_relation") Or rRestriction.Item("id_type_relation") = 0 Then
                    Habilitations_Restrictions = rRestriction.Item("habilitation")
                End If
            Next


            If Habilitations_Restrictions <> 0 Then
                ' Controls whose names are not found on the form are passed over without error.
                For Each rCtrl As DataRow In Me.GetListeRestrictionControles(r_Habilitaiton.Item("id")).Rows
                    ctrl = Nothing
                    Dim ctrlDepart As Control = Nothing
                    strCtrl = rCtrl.Item("controle")
                    ' ctrlDepart is Nothing, so the search starts at the form. Because the argument is
                    ' ByRef, ctrlDepart is set to the form afterwards.
                    ctrl = Me.f_TrouveControle(strCtrl, ctrlDepart)
                    ''APPLY THE RESTRICTION TO THE CONTROL
                    If ctrl Is Nothing Then
                    Else
                        Select Case Habilitations_Restrictions
                            Case 0  'aucune restriction

                            ' Level 1 acts only on the listed text box, combo box and Button
                            ' types, matched by full type name; other control types are left as
                            ' they are.
                            Case 1 'ReadOnly
                                If (ctrl.GetType().FullName = "CalreVo.Controls.VSTextBox" Or ctrl.GetType().FullName = "CalreVo.Controls.VSPhoneTextBox" Or ctrl.GetType().FullName = "CalreVo.Controls.VSEmailTextBox") Then
                                    ' Errors are swallowed, so a change recorded before a failure
                                    ' stays in the list and is still restored.
                                    Try
                                        f_AjouteRestriction_Propriete(ctrl, "ReadOnly", True)
                                        f_AjouteRestriction_Propriete(ctrl, "LbtnEnabled", False)
                                        f_AjouteRestriction_Propriete(ctrl, "RbtnEnabled", False)

                                    Catch ex As Exception
                                    End Try
                                ElseIf (ctrl.GetType().FullName = "CalreVo.Controls.VSComboBox") Then
                                    Try
                                        f_AjouteRestriction_Propriete(ctrl, "Enabled", False)

                                    Catch ex As Exception
                                    End Try
                                ElseIf (ctrl.GetType().FullName = "System.Windows.Forms.Button") Then
                                    f_AjouteRestriction_Propriete(ctrl, "Enabled", False)
                                End If

                            ' Level 2 hides a control of any type. Levels other than 1 and 2
                            ' change nothing.
                            Case 2 'Invisible
                                f_AjouteRestriction_Propriete(ctrl, "Visible", False)


                            Case Else

                        End Select
                    End If
                Next
            End If
        Next

        Return True
    End Function

    Private Sub f_Initialise_DataTables()

        Me._dtHabilitations = New DataTable("Restrictions")
        Me._dtHabilitationsControles = New DataTable("RestrictionscControles")

        ' Byte columns hold 0 to 255, so a larger id fails when it is stored.
        Me._dtHabilitations.Columns.Add("id", System.Type.GetType("System.Byte"))
        Me._dtHabilitations.Columns.Add("libelle", System.Type.GetType("System.String"))
        Me._dtHabilitations.Columns.Add("opt_invisible", System.Type.GetType("System.Boolean"))
        ' New restriction rows default to allowing the invisible option.
        Me._dtHabilitations.Columns("opt_invisible").DefaultValue = True

        Me._dtHabilitationsControles.Columns.Add("id", System.Type.GetType("System.Byte"))
        Me._dtHabilitationsControles.Columns.Add("id_restriction", System.Type.GetType("System.Byte"))
        Me._dtHabilitationsControles.Columns.Add("controle", System.Type.GetType("System.String"))

    End Sub

    Private Sub f_Lecture_Profil_Champ()

        Me._dsProfils = New Common.dsProfil1
        If Me._claAppProfil Is Nothing Then
            Me._claAppProfil = New AppLayer.claAppProfil(Me._oBag)
            If Me._claAppProfil.Fill_Detail_Profil(Me._dsProfils, Me._IdProfil) Then
                Dim v As DataView = New DataView(Me._dsProfils.crmp_profil_champ)
                ' The enum is cast to Byte to build the filter text, so only rows for this
                ' object's table remain.
                v.RowFilter = "id_table = " & CType(Me._Id_Table_Profil, Byte)
                Me._dtChamps = v.ToTable
            End If
        End If

    End Sub

    ''' <summary>
    ''' Searches depth first by Name: each child is tested, then its descendants, before later
    ''' siblings, and the first match wins, so a duplicate name further on is never returned.
    ''' Returns Nothing when there is no parent form or no match.
    ''' </summary>
    Private Function f_TrouveControle(ByVal p_NomControle As String, Optional ByRef p_ctrl As Control = Nothing) As Control

        If Me._frmParent Is Nothing Then
            Return Nothing
        End If

        ' Because p_ctrl is ByRef, the caller's Nothing variable is set to the form here.
        If p_ctrl Is Nothing Then
            p_ctrl = Me._frmParent
        End If


        For Each ctrl As Control In p_ctrl.Controls

            If ctrl.Name = p_NomControle Then
                Return ctrl
            Else
                If ctrl.Controls.Count > 0 Then
                    Dim ctrl_cherhce As Control = f_TrouveControle(p_NomControle, ctrl)
                    If Not ctrl_cherhce Is Nothing Then
                        Return ctrl_cherhce
                    End If
                End If
            End If
        Next

        Return Nothing
    End Function

    Public Function Creation_Restriction_Control_Generique() As Boolean
        Dim idControle As Integer

        ' Without a form there are no controls to list, so this counts as success.
        If Me._frmParent Is Nothing Then
            Return True
        End If

        Try
            Dim r As DataRow
            Dim colH As List(Of Common.claElement) = Nothing
            ' DeclaredOnly means the public instance property must be declared on the form's own
            ' class; a property inherited from a base form is not found.
            Dim propListeHabilitations As Reflection.PropertyInfo = Me._frmParent.GetType().GetProperty("Liste_Habilitations", BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.InvokeMethod Or BindingFlags.GetProperty)
            If propListeHabilitations Is Nothing Then

                MsgBox("Internal Error - AppProfilChamp.Creation_Restriction_Control_Generique : Property Liste_Habilitations not found")
                Return False
            End If

            ' This is a late-bound assignment: a value of another type throws, and a Nothing list
            ' throws in the loop below, both ending in the Catch.
            colH = propListeHabilitations.GetValue(Me._frmParent, Nothing)

            For Each o As Common.claElement In colH 'list of screen's control
                r = Me._dtHabilitationsControles.NewRow
                ' Ids start at 0 and grow by one per element. An element Id or counter above 255
                ' does not fit the Byte column and throws, leaving rows already added in the
                ' table.
                r.Item("id") = idControle
                r.Item("id_restriction") = o.Id
                r.Item("controle") = o.Libelle

                Me._dtHabilitationsControles.Rows.Add(r)
                idControle = idControle + 1
            Next

        Catch ex As Exception
            ' Any failure is shown in a message box and reported as False.
            MsgBox("Internal Error - AppProfilChamp.Creation_Restriction_Control_Generique : " & ex.Message)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Lets Controle_Modification_Habilitation set the property, then records it for a later
    ''' restore. If Positionne_Propriete throws, nothing is recorded and the exception reaches the
    ''' caller.
    ''' </summary>
    Private Function f_AjouteRestriction_Propriete(ByVal p_ctrl As Control, ByVal p_strPropriete As String, ByVal p_Val As Object) As Boolean
        Dim appMod As Controle_Modification_Habilitation = New Controle_Modification_Habilitation()
        Call appMod.Positionne_Propriete(p_ctrl, p_strPropriete, p_Val)
        Me._lstModificationControle.Add(appMod)
    End Function
End Class
