Imports PostStream_Core_API

Public Class ValueRuleTests

    Public Sub New()
        Prepare()
    End Sub

    <Theory>
    <InlineData(0, 200)>
    <InlineData(1, 300)>
    <InlineData(2, 400)>
    <InlineData(3, 600)>
    <InlineData(-1, 600)>
    Public Sub Quality_SetsTheDpi(quality As Integer, dpi As Integer)
        ' Setting the quality also sets the DPI: 0 to 3 give 200, 300, 400 and 600, and the
        ' out-of-range -1 also gets 600 while the quality keeps -1.
        iOCRTool_PDFXEdit_Quality = quality

        Assert.Equal(dpi, iOCRTool_PDFXEdit_DPI)
        Assert.Equal(quality, iOCRTool_PDFXEdit_Quality)
    End Sub

    <Fact>
    Public Sub BooleanAndInt_OnlyOneIsTrue()
        Assert.Equal(1, BooleanToInt(True))
        Assert.Equal(0, BooleanToInt(False))
        ' Only 1 maps to True; 2 and -1 are both False.
        Assert.True(IntToBoolean(1))
        Assert.False(IntToBoolean(0))
        Assert.False(IntToBoolean(2))
        Assert.False(IntToBoolean(-1))
    End Sub

    <Fact>
    Public Sub PathForExcelListen_DefaultsBelowTheServerRoot()
        ' An empty value reads back as the Excel folder below serverRoot; any other value reads
        ' back as it was set.
        sPathForExcelListen = ""
        Assert.Equal(Path.Combine(serverRoot, "Excel"), sPathForExcelListen)

        sPathForExcelListen = "/elsewhere"
        Assert.Equal("/elsewhere", sPathForExcelListen)
    End Sub

End Class
