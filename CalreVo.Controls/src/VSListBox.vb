' Keeps a side table from each list item to a key, so callers can add items with keys and then
' read or set the selection by key instead of by item.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Public Class VSListBox

    Private m_keys As Hashtable = New Hashtable()

    Public Sub New()
        MyBase.new()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub ClearKey()
        Me.Items.Clear()
        If Me.m_keys Is Nothing Then Exit Sub
        m_keys.Clear()
    End Sub

    Public Function AddKey(ByVal Item As Object, ByVal Key As Object) As Object
        If Me.m_keys Is Nothing Then
            Me.m_keys = New Hashtable()
        End If
        AddKey = Me.Items.Add(Item)
        ' The pair is stored only when neither the item nor the key is already present, so a
        ' duplicate still shows in the list but keeps its first key, or no key at all.
        If Not Me.m_keys.ContainsKey(Item) And Not Me.m_keys.ContainsValue(Key) Then
            Me.m_keys.Add(Item, Key)
        End If
    End Function

    <System.ComponentModel.DefaultValue("-1")> _
    Public Property SelectedKey() As String
        Get
            ' Returns "-1" when the selected item has no key; with nothing selected, the Hashtable
            ' lookup on Nothing throws, and the catch below returns "-1" as well.
            SelectedKey = "-1"
            If Me.m_keys Is Nothing Then Exit Property
            Try
                SelectedKey = CType(Me.m_keys.Item(Me.SelectedItem), String)
            Catch
                SelectedKey = "-1"
            End Try
        End Get
        Set(ByVal Value As String)
            If Me.m_keys Is Nothing Then Exit Property
            Dim it As IDictionaryEnumerator =
            Me.m_keys.GetEnumerator()
            ' A linear search by value; because the adding rule keeps keys unique, at most one
            ' item matches, and the selection stays unchanged when none does.
            While it.MoveNext()
                If it.Value = Value Then
                    Me.SelectedItem = it.Key
                    Exit Property
                End If
            End While
        End Set
    End Property

End Class
