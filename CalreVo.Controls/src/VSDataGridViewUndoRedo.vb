Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' One change step in a doubly linked history. StartPosition True means the grid shows this
''' step's before values, or the step is still open; False means its after values are applied.
''' </summary>
Public Class VSDataGridViewUndoRedo

#Region " **/*** Declarations ****** Champs ******************************************************* "

    ''' <summary> Modification précedente </summary>
    Private m_oPrecedent As VSDataGridViewUndoRedo = Nothing
    ''' <summary> Modification suivante </summary>
    Private m_oFollower As VSDataGridViewUndoRedo = Nothing
    ''' <summary> Liste des cellules modifiées </summary>
    Private m_oModifications As List(Of VSDataGridViewUndoRedoModification)
    ''' <summary> Cette modification est elle la position initiale </summary>
    Private m_blnStartPosition As Boolean
    ''' <summary> Contrôle de données associé </summary>
    Private m_oVSDataGridView As VSDataGridView

#End Region

#Region " **/*** Constructeur **************************************** Constructeur ***** "

    ''' <summary> Objet de modification </summary>
    Public Sub New(ByRef p_Grid As VSDataGridView)
        ' A new step starts with StartPosition True, so it behaves as not yet applied until
        ' Valider is called.
        MyBase.New()

        '// Initialiser la collection de modifications
        m_oModifications = New List(Of VSDataGridViewUndoRedoModification)()
        '// Indiquer qu'il s'agit de la postion initiale
        m_blnStartPosition = True
        '// Charger le contrôle de données
        m_oVSDataGridView = p_Grid

    End Sub

#End Region

#Region " **/*** Propriétés **************************************** Propriétés ******* "

    ''' <summary> Modification précedente </summary>
    Public Property Precedent() As VSDataGridViewUndoRedo
        Get
            Return m_oPrecedent
        End Get
        Set(ByVal value As VSDataGridViewUndoRedo)
            m_oPrecedent = value
        End Set
    End Property

    ''' <summary> Modification suivante </summary>
    Public Property Follower() As VSDataGridViewUndoRedo
        Get
            Return m_oFollower
        End Get
        Set(ByVal value As VSDataGridViewUndoRedo)
            m_oFollower = value
        End Set
    End Property

    ''' <summary> Liste des cellules modifiées </summary>
    Public ReadOnly Property Modifications() As List(Of VSDataGridViewUndoRedoModification)
        Get
            Return m_oModifications
        End Get
    End Property

    ''' <summary> Cette modification est elle la position initiale </summary>
    Public Property StartPosition() As Boolean
        Get
            Return m_blnStartPosition
        End Get
        Set(ByVal value As Boolean)
            m_blnStartPosition = value
        End Set
    End Property

#End Region

#Region " **/*** Publiques ********************************************** Publiques ******* "

    ''' <summary> Indique si une action est possible à ce stade </summary>
    Public Function UndoPossible() As Boolean

        ' At the start position this step's before values are already shown, so undo needs an
        ' earlier step. Otherwise this step itself can be undone.
        If Me.StartPosition Then
            '// La modification est à l'état initial
            If (Not Me.m_oPrecedent Is Nothing) Then
                Return (True)
            Else
                '// Il n'y a pas de modification précédente
                Return (False)
            End If
        Else
            Return (True)
        End If

    End Function

    ''' <summary> Indique si une action est possible à ce stade </summary>
    Public Function RedoPossible() As Boolean

        ' At the start position this step can be reapplied. Otherwise redo needs a later step.
        If Me.StartPosition Then
            Return (True)
        Else
            If (Not Me.Follower Is Nothing) Then
                Return (True)
            Else
                '// Il n'y a pas de modification suivante
                Return (False)
            End If
        End If

    End Function

    ''' <summary> Ajout d'une modification </summary>
    ''' <param name="p_Cell">Cellule du contrôle</param>
    Public Function AddModification(ByVal p_Cell As VsDataGridViewCell) As Boolean

        If p_Cell Is Nothing Then
            Return (False)
        End If

        ' Only the first value seen for a cell is kept. For example, if a cell goes 5 to 7 to
        ' 9 within one step, ValueBefore stays 5 and Valider later reads 9.
        If Me.SearchOldValue(p_Cell) Then
            '// L'ancienne valeur a déjà été enregistrée
            Return (False)
        End If

        ' ValueAfter stays empty here; Valider fills it from the grid.
        Me.m_oModifications.Add(New VSDataGridViewUndoRedoModification(p_Cell.ColumnIndex, p_Cell.RowIndex, p_Cell.Value))

        Return (True)

    End Function

    ''' <summary> Rafraîchir les données </summary>
    Public Function Valider() As Boolean

        '// Mise à jour des valeurs après modification
        For Each oModification As VSDataGridViewUndoRedoModification In Me.m_oModifications
            ' Reads each recorded cell as it is now, so this must run after the edits end. It
            ' then marks the step as applied, which is what lets Undo restore it.
            Dim o As Object = (CType(Me.m_oVSDataGridView(oModification.Row), VsDataGridViewRow)). _
                                Cells(oModification.Column)
            oModification.ValueAfter = CType(o, DataGridViewCell).Value
        Next

        '// La position de l'objet n'est plus à l'état initial
        Me.m_blnStartPosition = False

    End Function

#End Region

#Region " **/*** Privées ********************************************* Privées ********* "

    ''' <summary> Indique si l'ancienne valeur de la cellule a déjà été enregistrée </summary>
    Private Function SearchOldValue(ByRef c As VsDataGridViewCell) As Boolean

        For Each oModification As VSDataGridViewUndoRedoModification In Me.m_oModifications
            ' A cell is matched by both row and column, so each cell appears at most once per
            ' step.
            If oModification.Row = c.RowIndex Then
                If oModification.Column = c.ColumnIndex Then
                    '// l'ancienne valeur a déjà été enregistrée
                    Return (True)
                End If
            End If
        Next

        '// Aucune ancienne valeur n'a été enregistrée pour cette cellule
        Return (False)

    End Function

#End Region

End Class
