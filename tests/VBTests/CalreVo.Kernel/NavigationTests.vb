Imports CalreVo.Kernel

Public Class NavigationTests

    <Fact>
    Public Sub RecordButtonsAndLogbookFollowTheShownRecords()
        Dim oNav As New claNavigation()
        oNav.Reset(3)
        oNav.Index = 1
        For Each iId In {10, 20, 30}
            oNav.Add(iId)
        Next

        ' Opened on the second record of the list, then moved to the next one.
        Assert.Equal(20, oNav.GetCurrentKey(False))
        oNav.LivreBord_Write()
        Assert.True(oNav.CanGoBackward() And oNav.CanGoForward())
        oNav.Next()
        Assert.Equal(30, oNav.GetCurrentKey(False))
        oNav.LivreBord_Write()
        Assert.False(oNav.CanGoForward())

        ' Back in the logbook shows the previous record again, which is still a list record.
        Assert.True(oNav.LivreBord_CanGoBackward())
        oNav.LivreBord_Previous()
        Assert.Equal(20, oNav.GetCurrentKey(True))
        Assert.True(oNav.IsNavigationKey())
        Assert.True(oNav.LivreBord_CanGoForward())

        ' Deleting the shown record moves to the next one; the last deletion leaves nothing.
        Assert.True(oNav.RemoveCurrentKey())
        Assert.Equal(30, oNav.GetCurrentKey(False))
        oNav.RemoveKey(10)
        Assert.False(oNav.RemoveCurrentKey())

        ' A form opened on a single record: reset, one key, no position set.
        oNav.Reset(0)
        oNav.Add(40)
        Assert.Equal(40, oNav.GetCurrentKey(False))
    End Sub

End Class
