Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Rules of the shared helpers that the template editor rests on.
''' </summary>
Public Class RuleTests
    ''' <summary>
    ''' MillToPixel and PixelToMill take the DPI as an argument, so one shared MyFunction serves
    ''' every test.
    ''' </summary>
    Private ReadOnly mobjMF As New valtebex.MyFunction

    <Fact>
    Public Sub MillimetresAndPixelsConvertAtTheGivenDpi()
        ' 600 px at 600 dpi is one inch, which is 25.4 mm.
        Assert.Equal(25.4F, mobjMF.PixelToMill(600, 600), 3)
        Assert.Equal(600.0F, mobjMF.MillToPixel(25.4F, 600), 3)
        ' 210 mm at 96 dpi is about 793.7 px. Had it been rounded to 794, it would come back as
        ' about 210.08 and fail at three decimals.
        Assert.Equal(210.0F, mobjMF.PixelToMill(mobjMF.MillToPixel(210, 96), 96), 3)
    End Sub

    <Fact>
    Public Sub ColoursRoundTripAsRRGGBBAndWin32()
        Dim c As Color = mobjMF.HTMLColorToColorObject("FF8000")
        Assert.Equal(New Integer() {255, 128, 0}, New Integer() {c.R, c.G, c.B})
        Assert.Equal("FF8000", mobjMF.ColorObjectToHTMLColor(c))
        ' The Win32 value puts red in the low byte, so FF8000 becomes &H0080FF.
        Assert.Equal(&H80FF, mobjMF.HTMLColorToInt32("FF8000"))
    End Sub

    <Fact>
    Public Sub KeyTextMatchesTheToolbarTips()
        Assert.Equal("Ctrl+P", mobjMF.ConvKeyCodeToText(Keys.P, 2))
        ' Mask 7 turns on all three modifiers, while mask 2 alone is Ctrl.
        Assert.Equal("Ctrl+Alt+Shift+F5", mobjMF.ConvKeyCodeToText(Keys.F5, 7))
        Assert.Equal("num+", mobjMF.ConvKeyCodeToText(Keys.Add, 0))
        Assert.Equal("@", mobjMF.ConvKeyCodeToText(192, 0))
        ' The -1 and -1 stored after a key is cleared give empty text.
        Assert.Equal("", mobjMF.ConvKeyCodeToText(-1, -1))
    End Sub

    <Fact>
    Public Sub TreeNodesListedAgainIntoALongerArrayAreTheTreesOnly()
        Dim tree As New TreeView
        tree.Nodes.Add("A").Nodes.Add("B")
        tree.Nodes.Add("C")
        Dim nodes() As TreeNode = Nothing
        ' The count covers child nodes, so A, its child B and C make 3.
        Assert.Equal(3, New valtebex.clsControl().GetTreeViewAllNodes(tree, nodes))
        tree.Nodes.RemoveAt(1)
        Assert.Equal(2, New valtebex.clsControl().GetTreeViewAllNodes(tree, nodes))
        ' The second listing shrinks the array to the new count in tree order, so the stale third
        ' node does not remain.
        Assert.Equal({"A", "B"}, nodes.Select(Function(n) n.Text).ToArray())
    End Sub

    <Fact>
    Public Sub FileCheckGivesTheSizeOfAnExistingFile()
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(path, "12345")
        Dim size As Double = -1
        Assert.True(mobjMF.FileCheck(path, size))
        Assert.Equal(5.0, size)
        IO.File.Delete(path)
        size = -1
        ' For a missing file the check returns False and leaves size as it was, -1.
        Assert.False(mobjMF.FileCheck(path, size))
        Assert.Equal(-1.0, size)
    End Sub
End Class
