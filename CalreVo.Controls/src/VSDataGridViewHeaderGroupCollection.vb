' Keeps a grid's header groups in an integer-keyed dictionary and exposes them through
' IDictionary, passing most members on to that inner dictionary. Add gives each group a
' back-reference to this collection. The extra methods act across the groups: they redraw them
' all, clear the highlight of one group, and step from a group to the one stored under the next
' lower key. Keys act as positions, so getPrevious only works as expected when groups are added
' under consecutive integers.
Imports System.Collections.Generic
Public Class VSDatagridViewHeaderGroupCollection
    Implements IDictionary(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)
    Private _VsDatagridView As CalreVo.Controls.VSDataGridView

    Private _Collection As Dictionary(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)

    Private _Scrolling As Boolean
    Public Property Scrolling() As Boolean
        Get
            Return Me._Scrolling
        End Get
        Set(ByVal value As Boolean)
            Me._Scrolling = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the owning grid and starts with an empty dictionary; groups arrive later through Add.
    ''' </summary>
    Sub New(ByRef p_VSDatagridView As VSDataGridView)
        Me._VsDatagridView = p_VSDatagridView
        Me._Collection = New Dictionary(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)
    End Sub
    ''' <summary>
    ''' Asks every stored group to invalidate itself, in the dictionary's enumeration order; an
    ''' empty collection does nothing.
    ''' </summary>
    Public Sub Invalidate()

        For Each HDGroup As VSDatagridViewHeaderGroup In Me._Collection.Values
            HDGroup.Invalidate()
        Next


    End Sub
    ''' <summary>
    ''' Matches the given group by reference and switches its highlight off if it is on. Other
    ''' groups are left unchanged, and a group that is not in the collection, or Nothing, matches
    ''' nothing.
    ''' </summary>
    Public Sub ChangeHighLightGroup(ByVal p_group As CalreVo.Controls.VSDatagridViewHeaderGroup)
        For Each HDGroup As VSDatagridViewHeaderGroup In Me._Collection.Values
            If HDGroup Is p_group Then
                If True = HDGroup.HighLight Then
                    HDGroup.HighLight = False
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds the key under which p_Value is stored, comparing by reference, and returns the group
    ''' stored under that key minus one. With groups at keys 0, 1 and 2, passing the key-2 group
    ''' returns the key-1 group. Passing the key-0 group looks for key -1, finds none and returns
    ''' p_Value itself.
    ''' </summary>
    Public Function getPrevious(ByRef p_Value As VSDatagridViewHeaderGroup) As VSDatagridViewHeaderGroup
        Dim i As Integer
        For Each HDGroup As Integer In Me.Keys
            If Me.Item(HDGroup) Is p_Value Then
                i = HDGroup
                Exit For
            End If
        Next
        ' If p_Value was not found, i is still 0 here, so key -1 is looked up.
        i = i - 1

        If False = Me.ContainsKey(i) Then
            Return p_Value
        Else
            Return Me.Item(i)
        End If

    End Function
#Region "Implémentations de membres d'interfaces"
    Public Sub Add(ByVal item As System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)) Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)).Add

    End Sub

    ''' <summary>
    ''' Empties the inner dictionary; the groups keep their back-references to this collection.
    ''' </summary>
    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)).Clear
        Me._Collection.Clear()
    End Sub

    Public Function Contains(ByVal item As System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)) As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)).Contains

    End Function

    Public Sub CopyTo(ByVal array() As System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup), ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)).CopyTo

    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)).Count
        Get
            Return Me._Collection.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)).IsReadOnly
        Get

        End Get
    End Property

    Public Function Remove(ByVal item As System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)) As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)).Remove

    End Function

    ''' <summary>
    ''' Sets the group's back-reference to this collection before inserting; the inner
    ''' Dictionary.Add throws ArgumentException when the key already exists.
    ''' </summary>
    Public Sub Add(ByVal key As Integer, ByVal value As CalreVo.Controls.VSDatagridViewHeaderGroup) Implements System.Collections.Generic.IDictionary(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup).Add
        value.VsGroupeCollection = Me
        Me._Collection.Add(key, value)
    End Sub

    Public Function ContainsKey(ByVal key As Integer) As Boolean Implements System.Collections.Generic.IDictionary(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup).ContainsKey
        Return Me._Collection.ContainsKey(key)
    End Function

    ''' <summary>
    ''' The getter throws KeyNotFoundException for an absent key. The setter adds or replaces the
    ''' entry but, unlike Add, does not set the group's back-reference.
    ''' </summary>
    Public Property Item(ByVal key As Integer) As CalreVo.Controls.VSDatagridViewHeaderGroup Implements System.Collections.Generic.IDictionary(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup).Item
        Get
            Return Me._Collection.Item(key)
        End Get
        Set(ByVal Value As CalreVo.Controls.VSDatagridViewHeaderGroup)
            Me._Collection.Item(key) = value
        End Set
    End Property

    ''' <summary>
    ''' Keys, Values and the enumerators are live views of the inner dictionary, so adding or
    ''' removing groups while enumerating them throws InvalidOperationException.
    ''' </summary>
    Public ReadOnly Property Keys() As System.Collections.Generic.ICollection(Of Integer) Implements System.Collections.Generic.IDictionary(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup).Keys
        Get
            Return Me._Collection.Keys
        End Get
    End Property

    ''' <summary>
    ''' Returns False instead of throwing when the key is absent; the removed group keeps its
    ''' back-reference.
    ''' </summary>
    Public Function Remove(ByVal key As Integer) As Boolean Implements System.Collections.Generic.IDictionary(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup).Remove
        Return Me._Collection.Remove(key)
    End Function

    Public Function TryGetValue(ByVal key As Integer, ByRef value As CalreVo.Controls.VSDatagridViewHeaderGroup) As Boolean Implements System.Collections.Generic.IDictionary(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup).TryGetValue
        Return Me._Collection.TryGetValue(key, value)
    End Function

    Public ReadOnly Property Values() As System.Collections.Generic.ICollection(Of CalreVo.Controls.VSDatagridViewHeaderGroup) Implements System.Collections.Generic.IDictionary(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup).Values
        Get
            Return Me._Collection.Values
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)) Implements System.Collections.Generic.IEnumerable(Of System.Collections.Generic.KeyValuePair(Of Integer, CalreVo.Controls.VSDatagridViewHeaderGroup)).GetEnumerator
        Return Me._Collection.GetEnumerator
    End Function

    ''' <summary>
    ''' Non-generic enumerator for IEnumerable; it yields the same KeyValuePair items as
    ''' GetEnumerator.
    ''' </summary>
    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me._Collection.GetEnumerator
    End Function
#End Region

End Class
