Imports CalreVo.Kernel

Public Class ExcelToolsTests

    <Fact>
    Public Sub RangeAddressesUseSpreadsheetColumnLetters()
        ' Columns count from 1, so 26 is Z, 27 AA, 702 ZZ and 703 AAA. The address is the start
        ' cell, a colon, then the end cell.
        Assert.Equal("A1:C5", ExcelTools.GetRangeText(1, 1, 5, 3))
        Assert.Equal("Z2:AA2", ExcelTools.GetRangeText(2, 26, 2, 27))
        Assert.Equal("ZZ1:AAA9", OoCalcTools.GetRangeText(1, 702, 9, 703))
    End Sub

End Class
