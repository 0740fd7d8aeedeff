Imports CalreVo.Controls

''' <summary>VSDiagram1 laying out a central box, the boxes above and below it, a stack and the links.</summary>
Public Class DiagramTests

    <Fact>
    Public Sub CentralBoxSitsBetweenItsRowsAndStackedBoxesGoUnderTheirFirst()
        Dim d As New VSDiagram1()
        d.SetMaxRelation(3)
        d.AddCentralBox(1).Text(0) = "Centre"
        d.AddTopBox(2) : d.AddTopLink(10, 2, 0)
        d.AddBottomBox(3) : d.AddBottomLink(11, 3, 0)
        d.AddBottomBox(4) : d.AddBottomLink(12, 4, 0)
        d.AddBottomStackBox(5, 2) : d.AddBottomStackLink(13, 5, 2)
        d.AddBottomStackBox(6, 2) : d.AddBottomStackLink(14, 6, 2)
        Using bmp As New Bitmap(1000, 800), g = Graphics.FromImage(bmp)
            d.Print(g)
        End Using

        Dim centre = d.GetBox("1-0-1").Rect, haut = d.GetBox("0-0-2").Rect
        Dim bas3 = d.GetBox("2-0-3").Rect, bas4 = d.GetBox("2-0-4").Rect
        Dim pile5 = d.GetBox("2-2-5").Rect, pile6 = d.GetBox("2-2-6").Rect
        Assert.True(haut.Bottom < centre.Top AndAlso centre.Bottom < bas3.Top)
        Assert.Equal(bas3.Top, bas4.Top)
        Assert.True(bas3.Right < bas4.Left OrElse bas4.Right < bas3.Left)
        Assert.Equal(pile5.Left, pile6.Left)
        Assert.True(pile5.Bottom <= pile6.Top)
        Assert.True(d.StackExists)

        ' A link runs from the bottom of the upper box to the top of the lower one.
        Dim lien = d.GetLink("2-0-3")
        Assert.Equal(centre.Bottom, lien.Anchor1.Y)
        Assert.Equal(bas3.Top, lien.Anchor2.Y)
    End Sub

End Class
