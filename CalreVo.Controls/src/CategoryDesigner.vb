' Adds design-time verbs to a category component that append a new button component to its Buttons
' collection or insert one around the selected button, and reports those buttons as components
' associated with the category. Initialize must run first, because it caches the category that
' every verb and AssociatedComponents use. Each verb gets the designer host and the component
' change service, opens a designer transaction, raises changing, creates the button through the
' host, adds it, raises changed, then commits. This makes each addition one undoable step. Insert
' Up and Insert Down share one routine that takes its position from the current primary selection.
Imports System.ComponentModel
Imports System.ComponentModel.Design

''' <summary>
''' Provides an enriched experience in the .NET application designer for the <see cref="VSOutlookCategory" /> control.
''' </summary>
Partial Friend Class CategoryDesigner : Inherits ComponentDesigner
    'Members
    Private mCategory As VSOutlookCategory

    'Methods
    Public Overloads Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
        MyBase.Initialize(component)
        ' CType throws here if the designed component is not a VSOutlookCategory, so the verbs can
        ' rely on mCategory being set.
        mCategory = CType(component, VSOutlookCategory)
    End Sub

    Public Overrides ReadOnly Property Verbs() As DesignerVerbCollection
        Get
            ' A new collection is built on each read; the ampersand in each caption marks that
            ' verb's access-key letter in the designer menu.
            Return New DesignerVerbCollection() From {New DesignerVerb("Add &Button", AddressOf AddButton), New DesignerVerb("Insert &Up", AddressOf InsertUp), New DesignerVerb("Insert &Down", AddressOf InsertDown)}
        End Get
    End Property

    ''' <summary>
    ''' Insert Up places the new button before the selection, so it passes False for "after"; Insert
    ''' Down passes True.
    ''' </summary>
    Private Sub InsertUp(ByVal sender As Object, ByVal e As System.EventArgs)
        AddButtonAt(False)
    End Sub
    Private Sub InsertDown(ByVal sender As Object, ByVal e As System.EventArgs)
        AddButtonAt(True)
    End Sub

    Private Sub AddButton(ByVal Sender As Object, ByVal e As EventArgs)
        Const ChangeTransactionName As String = "Adding VSCategoryButton"
        Dim mDesignerHost As IDesignerHost = DirectCast(GetService(GetType(IDesignerHost)), IDesignerHost)
        Dim mChangeTransaction As DesignerTransaction
        Dim mChangeService As IComponentChangeService = DirectCast(GetService(GetType(IComponentChangeService)), IComponentChangeService)
        With mDesignerHost
            mChangeTransaction = .CreateTransaction(ChangeTransactionName)
            ' Raising changing before the edit and changed after it lets the designer record the
            ' change for undo and serialization.
            mChangeService.OnComponentChanging(mCategory, Nothing)
            ' CreateComponent sites the button in the host's container, so it gets a name and
            ' takes part in serialization like any other component.
            Dim mButton As VSOutlookButton = DirectCast(.CreateComponent(GetType(VSOutlookButton)), VSOutlookButton)
            mCategory.Buttons.Add(mButton)
            mChangeService.OnComponentChanged(mCategory, Nothing, Nothing, Nothing)
            mChangeTransaction.Commit()
        End With
    End Sub

    ''' <summary>
    ''' Inserts a new button before (p_After False) or after (True) the button selected in the
    ''' designer; with no button of this category selected, at the top or at the bottom.
    ''' </summary>
    Private Sub AddButtonAt(ByVal p_After As Boolean)
        Dim mDesignerHost As IDesignerHost = DirectCast(GetService(GetType(IDesignerHost)), IDesignerHost)
        Dim mSelection As ISelectionService = DirectCast(GetService(GetType(ISelectionService)), ISelectionService)
        Dim mChangeService As IComponentChangeService = DirectCast(GetService(GetType(IComponentChangeService)), IComponentChangeService)
        Dim mSelected As VSOutlookButton = TryCast(mSelection?.PrimarySelection, VSOutlookButton)
        ' With no usable selection, "after" appends at the end and "before" inserts at index 0.
        Dim mIndex As Integer = If(p_After, mCategory.Buttons.Count, 0)
        ' Example: with buttons A, B and C and B selected at index 1, Insert Up inserts at 1,
        ' before B, and Insert Down inserts at 2, after B. The Contains check keeps a selected
        ' button from another category from supplying an index.
        If mSelected IsNot Nothing AndAlso mCategory.Buttons.Contains(mSelected) Then
            mIndex = mCategory.Buttons.IndexOf(mSelected) + If(p_After, 1, 0)
        End If
        Dim mChangeTransaction As DesignerTransaction = mDesignerHost.CreateTransaction("Inserting VSCategoryButton")
        mChangeService.OnComponentChanging(mCategory, Nothing)
        mCategory.Buttons.Insert(mIndex, DirectCast(mDesignerHost.CreateComponent(GetType(VSOutlookButton)), VSOutlookButton))
        mChangeService.OnComponentChanged(mCategory, Nothing, Nothing, Nothing)
        mChangeTransaction.Commit()
    End Sub

    ''' <summary>
    ''' Returning the buttons makes design-time operations on the category, such as copy and delete,
    ''' carry its buttons along.
    ''' </summary>
    Public Overrides ReadOnly Property AssociatedComponents() As System.Collections.ICollection
        Get
            Return mCategory.Buttons
        End Get
    End Property

End Class
