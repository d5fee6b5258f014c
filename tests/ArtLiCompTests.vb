''' <summary>
''' Exercises setpoints and drawline through one ArtLiComp and three output arrays kept as fields,
''' so each stroke call replaces shortlines, colours and widths, and the assertions read them
''' afterwards. The strokes are short straight lines whose chain has one point per x step, which
''' makes the expected colours and widths easy to compute for each mode. Colours are OLE integers,
''' so red is 255 and blue &amp;HFF0000. setcolors and the global palette carry state beyond a
''' single stroke call.
''' </summary>
Public Class ArtLiCompTests
    Private ReadOnly comp As New ArtLiComp
    Private shortlines() As Point
    Private colours() As Integer
    Private widths() As Integer

    ''' <summary>
    ''' The fields go in by reference; when setpoints leaves colours and widths alone they keep
    ''' whatever the test put there.
    ''' </summary>
    Private Sub stroke(ByVal mode As Integer, ByVal widthstart As Integer, ByVal widthend As Integer, _
                       ByVal colorstart As Color, ByVal colorend As Color, ByVal colorshift As Integer, _
                       ByVal ParamArray mousepoints() As Point)
        comp.setpoints(mousepoints, shortlines, colours, widths, mode, widthstart, widthend, colorstart, colorend, colorshift)
    End Sub

    <Fact>
    Sub GradientModeGivesOneColourAndWidthPerChainPoint()
        ' From (0,0) to (255,0) the chain has 256 points, and black to red in mode 0 steps the red
        ' byte 0 to 255, one value per point, while the width stays at widthstart.
        stroke(0, 5, 1, Color.Black, Color.Red, 100, New Point(0, 0), New Point(255, 0))
        Assert.Equal(256, shortlines.Length)
        Assert.Equal(New Point(255, 0), shortlines(255))
        Assert.Equal(Enumerable.Range(0, 256).ToArray(), colours)
        Assert.All(widths, Sub(w) Assert.Equal(5, w))
    End Sub

    <Fact>
    Sub MModeStretchesTheColoursGivenToSetcolors()
        Dim given() As Integer = {RGB(255, 0, 0), RGB(0, 0, 255)}
        comp.setcolors(given)
        ' Zeroing the caller's array after setcolors must not reach the stroke: the expectation
        ' below is still red.
        given(0) = 0
        stroke(10, 3, 3, Color.Black, Color.Black, 100, New Point(0, 0), New Point(9, 0))
        ' Ten chain points over two given colours give five of each.
        Assert.Equal({255, 255, 255, 255, 255, &HFF0000, &HFF0000, &HFF0000, &HFF0000, &HFF0000}, colours)
    End Sub

    <Fact>
    Sub ColorsSequenceHandsBackThePalette()
        ' redimcolor16 sets a fixed 16-entry palette, which ColorsSequence copies out.
        colorsetting(redimcolor16)
        Dim out() As Integer = Nothing
        comp.ColorsSequence(out)
        Assert.Equal(16, out.Length)
        Assert.Equal(RGB(255, 0, 128), out(15))
    End Sub

    <Fact>
    Sub ChainFillsGapsAlongTheLongerAxisAndSkipsRepeats()
        stroke(0, 1, 1, Color.Black, Color.Black, 100, New Point(0, 0), New Point(0, 0), New Point(4, 2), New Point(5, 3))
        ' The repeated (0,0) adds nothing; from (0,0) to (4,2), x changes more, so there is one
        ' point per x step, and the y values 0.5, 1 and 1.5 become 0, 1 and 2, rounded half to
        ' even; (5,3) is already adjacent.
        Assert.Equal({New Point(0, 0), New Point(1, 0), New Point(2, 1), New Point(3, 2), New Point(4, 2), New Point(5, 3)}, shortlines)
    End Sub

    <Fact>
    Sub FewerThanFourChainPointsLeaveTheArraysAsPassed()
        Dim passedcolours() As Integer = {7}, passedwidths() As Integer = {9}
        colours = passedcolours
        widths = passedwidths
        ' Three points make a three-point chain, under four, so shortlines is set but colours and
        ' widths stay the same objects.
        stroke(0, 1, 1, Color.Black, Color.Black, 100, New Point(0, 0), New Point(1, 1), New Point(2, 2))
        Assert.Equal(3, shortlines.Length)
        Assert.Same(passedcolours, colours)
        Assert.Same(passedwidths, widths)
    End Sub

    <Fact>
    Sub LeafColoursAreMirroredAndClampedAtAnOddMiddle()
        ' Eleven points: the ends are red, index 5 is blue, and index i matches index 10 - i.
        stroke(4, 1, 1, Color.Red, Color.Blue, 100, New Point(0, 0), New Point(10, 0))
        Assert.Equal(255, colours(0))
        Assert.Equal(&HFF0000, colours(5))
        Assert.Equal(colours(2), colours(8))
        Assert.Equal(255, colours(10))
        ' With ten points the middle falls between indices 4 and 5, so both take the end colour
        ' and i pairs with 9 - i.
        stroke(7, 1, 1, Color.Red, Color.Blue, 100, New Point(0, 0), New Point(9, 0))
        Assert.Equal(&HFF0000, colours(4))
        Assert.Equal(&HFF0000, colours(5))
        Assert.Equal(colours(1), colours(8))
    End Sub

    <Fact>
    Sub ColourShiftRepeatsASqueezedCycle()
        stroke(0, 1, 1, Color.Black, Color.Red, 50, New Point(0, 0), New Point(7, 0))
        ' Shift 50 squeezes the black-to-red run into four entries (steps of 73) that repeat;
        ' shift 150 still spans 0 to 255 once, in steps of about 36.4.
        Assert.Equal({18, 91, 164, 237, 18, 91, 164, 237}, colours)
        stroke(0, 1, 1, Color.Black, Color.Red, 150, New Point(0, 0), New Point(7, 0))
        Assert.Equal({0, 36, 73, 109, 146, 182, 219, 255}, colours)
        ' a shift that rounds to no entries repeats the first colour
        stroke(0, 1, 1, Color.Red, Color.Black, 0, New Point(0, 0), New Point(7, 0))
        Assert.Equal(Enumerable.Repeat(255, 8), colours)
    End Sub

    <Fact>
    Sub WidthShapes()
        Dim p0 As New Point(0, 0), p10 As New Point(10, 0)
        stroke(0, 8, 2, Color.Black, Color.Black, 100, p0, p10)
        Assert.All(widths, Sub(w) Assert.Equal(8, w))
        stroke(-2, 2, 8, Color.Blue, Color.Blue, 100, p0, p10)
        Assert.All(widths, Sub(w) Assert.Equal(2, w))
        stroke(1, 8, 2, Color.Black, Color.Black, 100, p0, p10)
        ' Mode 1 goes from widthstart to widthend, but the expected 4 at index 5 shows the drop is
        ' not a straight line, which would give 5.
        Assert.Equal({8, 4, 2}, {widths(0), widths(5), widths(10)})
        ' modes 2 and 12 are stored mirrored
        stroke(2, 8, 2, Color.Black, Color.Black, 100, p0, p10)
        Assert.Equal({2, 8}, {widths(0), widths(10)})
        stroke(12, 8, 2, Color.Black, Color.Black, 100, p0, p10)
        Assert.Equal({2, 8}, {widths(0), widths(10)})
        stroke(4, 8, 2, Color.Black, Color.Black, 100, p0, p10)
        ' Mode 4 puts widthend at both ends and widthstart in the middle.
        Assert.Equal({2, 8, 2}, {widths(0), widths(5), widths(10)})
        ' with widthstart below widthend, widthend is added on top of widthstart
        stroke(4, 2, 10, Color.Black, Color.Black, 100, p0, p10)
        Assert.Equal({2, 12, 2}, {widths(0), widths(5), widths(10)})
    End Sub

    <Fact>
    Sub DrawlinePaintsTheLineInItsColours()
        ' The chain runs from (10,50) through (100,60) to (190,50), blue in the middle and red at
        ' the ends, 20 wide tapering to 4.
        stroke(4, 20, 4, Color.Red, Color.Blue, 100, New Point(10, 50), New Point(100, 60), New Point(190, 50))
        Dim bm As New Bitmap(200, 100)
        comp.drawline(bm, shortlines, colours, widths, -1)
        Dim middle As Color = bm.GetPixel(100, 60)
        Assert.True(middle.B > 200 AndAlso middle.R < 60 AndAlso middle.G = 0, middle.ToString())
        Assert.True(bm.GetPixel(14, 50).R > 200, bm.GetPixel(14, 50).ToString())
        ' (100,90) lies well below the line, so it keeps a new Bitmap's transparent black, 0.
        Assert.Equal(0, bm.GetPixel(100, 90).ToArgb())
    End Sub

    <Fact>
    Sub DrawlineLeavesTheTransparentStretchBlank()
        comp.setcolors({RGB(255, 0, 0), RGB(0, 255, 0), RGB(0, 0, 255)})
        ' Three colours over 90 points give 30 each; drawline's last argument, green, leaves the
        ' middle third undrawn, while x = 15 and x = 75 fall in the red and blue thirds.
        stroke(10, 6, 6, Color.Black, Color.Black, 100, New Point(0, 10), New Point(89, 10))
        Dim bm As New Bitmap(90, 20)
        comp.drawline(bm, shortlines, colours, widths, RGB(0, 255, 0))
        Assert.Equal(Color.Red.ToArgb(), bm.GetPixel(15, 10).ToArgb())
        Assert.Equal(0, bm.GetPixel(45, 10).ToArgb())
        Assert.Equal(Color.Blue.ToArgb(), bm.GetPixel(75, 10).ToArgb())
    End Sub
End Class
