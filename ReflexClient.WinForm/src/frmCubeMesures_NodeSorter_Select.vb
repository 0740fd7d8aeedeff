Public Class frmCubeMesures_NodeSorter_Select : Implements IComparer

    Private Const _cIndex_Mesure_Std As Integer = 4

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare


        Dim _node1 As ListViewItem = CType(x, ListViewItem)
        Dim _node2 As ListViewItem = CType(y, ListViewItem)


        ' Val reads each Tag as a number; equal values return 0.
        Return Val(_node1.Tag).CompareTo(Val(_node2.Tag))

    End Function
End Class
