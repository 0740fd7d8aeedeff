''' <summary>
''' Contains a collection of <see cref="VSOutlookCategory" /> objects.
''' </summary>
Partial Public Class VSOutlookCategoryCollection : Inherits CollectionBase
    'Members
    Private mOutlookBar As VSOutlookBar

    'Constructor contruit l'objet VSOutlookCategoryCollection
    ''' <summary>
    ''' Initializes a new instance of the <see cref="VSOutlookCategoryCollection" /> class with the specified <see cref="VSOutlookBar" />.
    ''' </summary>
    ''' <param name="OutlookBar"></param>
    Friend Sub New(ByVal OutlookBar As VSOutlookBar)
        MyBase.New()
        ' The owning bar is fixed here; the constructor is Friend, so only this assembly can
        ' create the collection.
        mOutlookBar = OutlookBar
    End Sub

    ''' <summary>
    ''' Gets the <see cref="VSOutlookCategory" /> located at the given index.
    ''' </summary>
    ''' <param name="Index">The index of the desired category.</param>
    ''' <value>A <see cref="VSOutlookCategory" /> object.</value>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As VSOutlookCategory
        Get
            ' A negative or too-large index throws ArgumentOutOfRangeException; an item that
            ' is not a category would fail the DirectCast.
            Return DirectCast(List(Index), VSOutlookCategory)
        End Get
    End Property

    ''' <summary>
    ''' Gets the number of visible categories.
    ''' </summary>
    Public ReadOnly Property VisibleCount() As Integer
        Get
            Dim mCategory As VSOutlookCategory
            Dim mCount As Integer = 0

            ' Hidden categories are skipped, so VisibleCount can be lower than Count. IIf
            ' returns Object, which is converted to Integer implicitly because this file does
            ' not turn Option Strict on.
            For Each mCategory In List
                mCount += IIf(mCategory.Visible, 1, 0)
            Next

            Return mCount
        End Get
    End Property

    'ajoute ou insère une catégorie dans l'objet VSOutlookCategoryCollection
    ''' <summary>
    ''' Adds or inserts an object of type <see cref="VSOutlookCategory" /> in the collection.
    ''' </summary>
    ''' <param name="Category">The object to add to the collection.</param>
    ''' <returns>The position into which the new category was inserted.</returns>
    Public Function Add(ByVal Category As VSOutlookCategory) As Integer
        ' Appending is an insert at the current count, so appended categories go through the
        ' same path as inserted ones.
        Insert(List.Count, Category)
        ' The index of the new last item, e.g. with 3 categories already held the new one sits
        ' at 2.
        Return (List.Count - 1)
    End Function

    ''' <summary>
    ''' Gets a value indicating whether the specified <see cref="VSOutlookCategory" /> can be found in the collection.
    ''' </summary>
    ''' <param name="Category">The object to locate in the collection.</param>
    ''' <returns>True if the category is contained in the collection; otherwise, false.</returns>
    Public Sub Insert(ByVal Index As Integer, ByVal Category As VSOutlookCategory)
        List.Insert(Index, Category)
        Category.ParentBar = mOutlookBar
        If mOutlookBar IsNot Nothing Then mOutlookBar.RefreshLayout()
    End Sub

    Public Sub Remove(ByVal Category As VSOutlookCategory)
        List.Remove(Category)
        Category.ParentBar = Nothing
        If mOutlookBar IsNot Nothing Then mOutlookBar.RefreshLayout()
    End Sub

    Public Function Contains(ByVal Category As VSOutlookCategory) As Boolean
        Return List.Contains(Category)
    End Function

    ''' <summary>
    ''' Searches for the specified <see cref="VSOutlookCategory" /> and
    ''' returns the zero-based index of the first occurrence in the collection.
    ''' </summary>
    ''' <param name="Category">The object to locate in the collection.</param>
    ''' <returns>The zero-based index of the first occurrence of Category within the entire collection, if found; otherwise, -1.</returns>
    Public Function IndexOf(ByVal Category As VSOutlookCategory) As Integer
        Return List.IndexOf(Category)
    End Function

End Class
