Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' Tracks the current step and walks the Precedent and Follower links from it. With steps A
''' then B, both validated: Undo restores B's before values, a second Undo moves to A, Redo
''' reapplies A, and a second Redo moves to B.
''' </summary>
Public Class vsDataGridViewUndoRedoCollection

#Region " **/*** Declarations ****** Champs ******************************************************* "

    ''' <summary> Collection des modifications </summary>
    Private m_oUndoRedos As List(Of VSDataGridViewUndoRedo)

    ''' <summary> Post-position actuelle </summary>
    Private m_oCurrentModification As VSDataGridViewUndoRedo
    ''' <summary> Contrôle associé </summary>
    Private m_oVSDataGridView As VSDataGridView

#End Region

#Region " **/*** Constructeur **************************************** Constructeur ***** "

    ''' <summary> constructeur </summary>
    Public Sub New(ByRef p_vsDataGridView As VSDataGridView)
        MyBase.New()

        Me.m_oVSDataGridView = p_vsDataGridView
        Me.m_oCurrentModification = Nothing

    End Sub

#End Region

#Region " **/*** Propriétés **************************************** Propriétés ******* "

    ''' <summary> Post-position actuelle </summary>
    Public ReadOnly Property CurrentModification() As VSDataGridViewUndoRedo
        Get
            Return Me.m_oCurrentModification
        End Get
    End Property

#End Region

#Region " **/*** Publiques ********************************************** Publiques ******* "

    ''' <summary> Ajout d'une modification </summary>
    Public Function Add() As VSDataGridViewUndoRedo

        Dim oModification As New VSDataGridViewUndoRedo(Me.m_oVSDataGridView)

        ' The first step has no Precedent, so undo stops there. Setting Follower replaces any
        ' step reached by redo from the current one, so those steps drop out of the history.
        If Not (Me.m_oCurrentModification Is Nothing) Then
            '// Gestion du lien de la modification actuelle avec la post-modification;
            oModification.Precedent = Me.m_oCurrentModification
            '//Gestion du lien de la post-modification avec la modification actuelle
            Me.m_oCurrentModification.Follower = oModification
        End If

        Me.m_oCurrentModification = oModification

        Return (Me.m_oCurrentModification)

    End Function

    ''' <summary> Effectuer une action d'annulation </summary>
    Public Function Undo() As Boolean

        If Me.m_oCurrentModification Is Nothing Then
            Return (False)
        End If

        If Not Me.m_oCurrentModification.UndoPossible Then
            Return (False)
        End If

        ' The before values of the current step are already shown, so move back one step.
        ' UndoPossible has checked that Precedent is not Nothing.
        If Me.m_oCurrentModification.StartPosition Then
            '// On redescend d'un cran dans la collection
            Me.m_oCurrentModification = Me.m_oCurrentModification.Precedent

            Me.m_oCurrentModification.StartPosition = False
        End If

        For Each oModification As VSDataGridViewUndoRedoModification In Me.m_oCurrentModification.Modifications
            '// Récupérer la cellule
            Dim c As VsDataGridViewCell = Me.m_oVSDataGridView.[Cells](oModification.Row, oModification.Column)
            '// Modifier la valeur
            c.Value = oModification.ValueBefore
        Next

        ' Marks the step as undone, so the next Undo moves back and the next Redo reapplies
        ' this step.
        Me.m_oCurrentModification.StartPosition = True

        Return True

    End Function

    ''' <summary> Effectuer une action de rétablissement </summary>
    Public Function Redo() As Boolean

        If Me.m_oCurrentModification Is Nothing Then
            Return (False)
        End If

        If Not Me.m_oCurrentModification.RedoPossible Then
            Return (False)
        End If

        ' The after values of the current step are already shown, so move forward one step.
        ' RedoPossible has checked that Follower is not Nothing.
        If Not Me.m_oCurrentModification.StartPosition Then
            '// On remonte d'un cran dans la collection
            Me.m_oCurrentModification = Me.m_oCurrentModification.Follower
            Me.m_oCurrentModification.StartPosition = True

        End If

        For Each oModification As VSDataGridViewUndoRedoModification In Me.m_oCurrentModification.Modifications
            '// Récupérer la cellule
            Dim c As VsDataGridViewCell = Me.m_oVSDataGridView.[Cells](oModification.Row, oModification.Column)
            '// Modifier la valeur
            c.Value = oModification.ValueAfter
        Next

        ' Marks the step as applied, so the next Undo restores this step and the next Redo
        ' moves forward.
        Me.m_oCurrentModification.StartPosition = False

        Return True

    End Function

    ''' <summary> Indique si une action est possible à ce stade </summary>
    Public Function UndoPossible() As Boolean

        ' With no step added, the function ends without a Return and gives False.
        If Not Me.m_oCurrentModification Is Nothing Then
            Return (Me.m_oCurrentModification.UndoPossible)
        End If

    End Function

    ''' <summary> Indique si une action est possible à ce stade </summary>
    Public Function RedoPossible() As Boolean

        ' With no step added, the function ends without a Return and gives False.
        If Not Me.m_oCurrentModification Is Nothing Then
            Return (Me.m_oCurrentModification.RedoPossible)
        End If

    End Function

#End Region

End Class
