Public Class frmCubeMesures_NodeSorter_Select : Implements IComparer

    Private Const _cIndex_Mesure_Std As Integer = 4

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare


        Dim _node1 As ListViewItem = CType(x, ListViewItem)
        Dim _node2 As ListViewItem = CType(y, ListViewItem)


        ' Val reads each Tag as a number; equal values return 1, never 0.
        Return IIf(Val(_node1.Tag) < Val(_node2.Tag), -1, 1)

    End Function
End Class
