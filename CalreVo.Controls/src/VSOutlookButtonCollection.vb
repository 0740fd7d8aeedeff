''' <summary>
''' Contains a collection of <see cref="VSOutlookButton" /> objects.
''' </summary>
Public Class VSOutlookButtonCollection : Inherits CollectionBase
    'Members
    Private mCategory As VSOutlookCategory
    ''' <summary>
    ''' Stays Nothing until the owning category is placed on a bar; Insert hands it to each new
    ''' button.
    ''' </summary>
    Private mOutlookBar As VSOutlookBar

    'Constructors
    Friend Sub New(ByVal Category As VSOutlookCategory)
        MyBase.New()
        mCategory = Category
    End Sub

    'Indexer
    Default Public ReadOnly Property Item(ByVal Index As Integer) As VSOutlookButton
        Get
            Return DirectCast(List(Index), VSOutlookButton)
        End Get
    End Property

    Friend Property OwnerBar() As VSOutlookBar
        Get
            Return mOutlookBar
        End Get
        Set(ByVal Value As VSOutlookBar)
            mOutlookBar = Value

            ' Every button already held is re-pointed at the new bar, so all buttons follow their
            ' category onto or off a bar.
            Dim mButton As VSOutlookButton
            For Each mButton In List
                mButton.ParentBar = Value
            Next
        End Set
    End Property

    'Methods
    Public Shadows Sub Clear()

        ' Clear is Shadows, so a call made through a CollectionBase reference skips the layout
        ' refresh below.
        MyBase.Clear()

        If mCategory.ParentBar Is Nothing Then Exit Sub
        If mCategory.ParentBar.SelectedCategory Is mCategory Then
            mCategory.ParentBar.RefreshLayout()
        End If
    End Sub

    Public Function Add(ByVal Button As VSOutlookButton) As Integer
        ' Appending through Insert keeps parenting and refresh in one place; with three buttons,
        ' the new one goes in at 3 and 3 is returned.
        Insert(List.Count, Button)
        Return List.Count - 1
    End Function

    Public Sub Insert(ByVal Index As Integer, ByVal Button As VSOutlookButton)
        List.Insert(Index, Button)
        Button.ParentCategory = mCategory
        Button.ParentBar = mOutlookBar
        ' Insert reads mOutlookBar while Remove and Clear read mCategory.ParentBar; the category's
        ' ParentBar setter keeps the two equal.
        If mOutlookBar IsNot Nothing AndAlso mOutlookBar.SelectedCategory Is mCategory Then
            mOutlookBar.RefreshLayout()
        End If
    End Sub

    Public Sub Remove(ByVal Button As VSOutlookButton)

        ' Both back-links are cleared after removal, so the detached button no longer refers to
        ' this category or its bar.
        List.Remove(Button)
        Button.ParentCategory = Nothing
        Button.ParentBar = Nothing

        If mCategory.ParentBar Is Nothing Then Exit Sub
        If mCategory.ParentBar.SelectedCategory Is mCategory Then
            mCategory.ParentBar.RefreshLayout()
        End If
    End Sub

    Public Function Contains(ByVal Button As VSOutlookButton) As Boolean
        Return List.Contains(Button)
    End Function

    Public Function IndexOf(ByVal Button As VSOutlookButton) As Integer
        Return List.IndexOf(Button)
    End Function

End Class
