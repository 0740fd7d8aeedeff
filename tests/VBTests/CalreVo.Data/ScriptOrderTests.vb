Imports CalreVo.Data

Public Class ScriptOrderTests

    Private Shared Function Script(version As String, revision As Integer) As stInformationScript
        Return New stInformationScript With {.strNumVersionApplication = version, .intNumRevisionApplication = revision}
    End Function

    <Fact>
    Public Sub ScriptsRunInVersionThenRevisionOrder()
        Dim scripts As New List(Of stInformationScript) From {
            Script("4.10.0", 1), Script("4.2.0", 5), Script("4.2.0", 2), Script("3.9.9", 9)}

        ' The comparer orders by version, number by number, so 4.10.0 comes after 4.2.0, unlike a
        ' text sort. Within one version it orders by revision.
        scripts.Sort(New stInformationScriptComparer())

        Assert.Equal({"3.9.9/9", "4.2.0/2", "4.2.0/5", "4.10.0/1"},
                     scripts.Select(Function(s) s.strNumVersionApplication & "/" & s.intNumRevisionApplication).ToArray())
    End Sub

End Class
