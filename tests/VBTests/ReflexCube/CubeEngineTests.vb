Imports ReflexCube

''' <summary>Rules of the VSCube engine that its build, scores and graph labels rest on.</summary>
Public Class CubeEngineTests

    ''' <summary>
    ''' Two rows for the same month, one per region, over three columns.
    ''' </summary>
    Private Shared Function Sales() As DataTable
        Dim table As New DataTable
        table.Columns.Add("Region", GetType(String))
        table.Columns.Add("Month", GetType(String))
        table.Columns.Add("Amount", GetType(Decimal))
        table.Rows.Add("North", "2024-01", 10D)
        table.Rows.Add("South", "2024-01", 7D)
        Return table
    End Function

    <Fact>
    Public Sub BuildReportsItsStepsAndAHandlerStopsIt()
        Dim cube As New VSCube
        cube.CubeTable = Sales()
        cube.InitStepMessage = "Initialisation"
        Dim steps As New List(Of String)
        AddHandler cube.ProcessingStep,
            Sub(sender As Object, ByRef e As VSCubeProcessingStepEventArgs)
                steps.Add(e.StepPourcent & " " & e.StepText)
                e.Cancel = True
            End Sub

        Assert.False(cube.Build())
        ' Only the first report is recorded: 40 percent with the text set in InitStepMessage,
        ' after which the build stops.
        Assert.Equal({"40 Initialisation"}, steps.ToArray())
        ' Stopped before the cube table was touched: no marker column added.
        Assert.Equal(3, cube.CubeTable.Columns.Count)
    End Sub

    <Fact>
    Public Sub ScoreImageIsTheOneOfTheGreatestRangeReached()
        Dim score As New VSCubeScore
        ' The ranges are added out of order; the image is that of the greatest threshold not above
        ' the value: 49999 gets 2 from threshold 0, 50000 gets 4, 250000 gets 6, and -1, below
        ' every threshold, gets -1.
        score.AddRange(0D, 2)
        score.AddRange(100000D, 6)
        score.AddRange(50000D, 4)

        Assert.Equal(-1, score.GetImageIndex(-1D))
        Assert.Equal(2, score.GetImageIndex(0D))
        Assert.Equal(2, score.GetImageIndex(49999D))
        Assert.Equal(4, score.GetImageIndex(50000D))
        Assert.Equal(6, score.GetImageIndex(250000D))
    End Sub

    <Fact>
    Public Sub GraphLabelsKeepOnlyTheLevelsThatDiffer()
        Dim list As New VSCubeItemList
        For Each labels As String() In {New String() {"North", "Pen"}, New String() {"North", "Ink"}}
            Dim item As New VSCubeItem
            item.Labels.AddRange(labels)
            list.Items.Add(item)
        Next

        ' With 0 and 1 as arguments, the two items share "North" on the first level, so only the
        ' differing last level stays: "Pen" and "Ink".
        list.BuildText(0, 1)

        Assert.Equal({"Pen", "Ink"}, list.ToLabelArray())
    End Sub

End Class
