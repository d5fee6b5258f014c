''' <summary>
''' Checks the colorsetting commands on small palettes built with setpalette and read back with
''' current from the shared palette. A to D are distinct values, so any reordering shows in the
''' arrays, and W is white. Each test sets its own palette first, because every command acts on
''' whatever the previous one left.
''' </summary>
Public Class ColorclTests
    Const A As Integer = &H10, B As Integer = &H20, C As Integer = &H30, D As Integer = &H40
    Const W As Integer = &HFFFFFF

    <Fact>
    Sub ResizeRepeatsOrBlendsAndAveragesWhenShrinking()
        setpalette(0, W)
        ' redimcolors with 3 makes four entries: mode 0 repeats each of the two, and mode 1 blends
        ' into the gap, with &H808080 halfway.
        colorsetting(redimcolors, 3, 0)
        Assert.Equal({0, 0, W, W}, current())
        setpalette(0, W)
        colorsetting(redimcolors, 3, 1)
        Assert.Equal({0, &H808080, W, W}, current())
        ' Shrinking four entries to two averages each pair: 0 with &H808080 gives &H404040, and W
        ' with W stays W.
        colorsetting(redimcolors, 1, 0)
        Assert.Equal({&H404040, W}, current())
        setpalette(0, &H808080, W, W)
        colorsetting(redimcolors, 1, 1)
        Assert.Equal({&H404040, W}, current())
        ' Growing two entries to three repeats the first.
        colorsetting(coloramountn, 3)
        Assert.Equal({&H404040, &H404040, W}, current())
    End Sub

    <Fact>
    Sub InsertShiftsTheRestUpAndDeleteShiftsItDown()
        setpalette(A, B, C)
        ' D inserted at 0-based position 1 pushes B and C up; the delete at 0 passes a colour of
        ' 0, which is ignored.
        colorsetting(adddelcolors, D, 1, 1)
        Assert.Equal({A, D, B, C}, current())
        colorsetting(adddelcolors, 0, 0, 0)
        Assert.Equal({D, B, C}, current())
    End Sub

    <Fact>
    Sub GradientFlagsShapeTheRunBetweenFromAndTo()
        Dim black As Integer = 0, brown As Integer = RGB(200, 100, 0)
        Dim half As Integer = RGB(100, 50, 0)
        ' 0: sine, back to the first colour at the end
        setpalette(A, A, A, A, A)
        colorsetting(colorgrad, black, brown, 0, 1, 5)
        ' The run starts at position 1, so positions count from 1; 141 and 71 are 200 and 100
        ' times sin 45°, a quarter of the way through the sine.
        Assert.Equal({0, RGB(141, 71, 0), brown, RGB(141, 71, 0), 0}, current())
        ' 1: straight to the middle and back
        colorsetting(colorgrad, black, brown, 1, 1, 5)
        Assert.Equal({0, half, brown, half, 0}, current())
        ' 2: logarithmic to the middle and back; halfway from 0 to 255 is 87
        colorsetting(colorgrad, black, W, 2, 1, 5)
        Assert.Equal({0, RGB(87, 87, 87), W, RGB(87, 87, 87), 0}, current())
        ' 3: hue from red to blue through yellow, green and cyan
        colorsetting(colorgrad, RGB(255, 0, 0), RGB(0, 0, 255), 3, 1, 5)
        Assert.Equal({RGB(255, 0, 0), RGB(255, 255, 0), RGB(0, 255, 0), RGB(0, 255, 255), RGB(0, 0, 255)}, current())
        ' 5: logarithmic over the whole run
        colorsetting(colorgrad, black, W, 5, 1, 5)
        Assert.Equal(RGB(87, 87, 87), colorsequence(2))
        Assert.Equal(W, colorsequence(4))
        ' 4: straight; From and To may come in either order, and a To past the end grows the palette
        setpalette(A, A, A)
        colorsetting(colorgrad, black, brown, 4, 5, 2)
        ' From 5 and To 2 fill positions 2 to 5 from black to brown, so red steps 0, 67, 133, 200,
        ' and the three-entry palette grows to five.
        Assert.Equal({A, 0, RGB(67, 33, 0), RGB(133, 67, 0), brown}, current())
    End Sub

    <Fact>
    Sub StretchSegmentAndMirror()
        setpalette(A, B, C)
        colorsetting(clonecolors, 7)
        Assert.Equal({A, A, B, B, B, C, C}, current())
        setpalette(A, B, C, D)
        colorsetting(segment, 3, 2)
        ' Bounds 3 and 2 keep entries B and C, in either order, stretched back to four; a
        ' one-entry range such as 4 to 4 leaves the palette as it was.
        Assert.Equal({B, B, C, C}, current())
        colorsetting(segment, 4, 4)
        Assert.Equal({B, B, C, C}, current())
        setpalette(A, B, C)
        colorsetting(doublecolor)
        Assert.Equal({A, B, C, C, B, A}, current())
    End Sub

    <Fact>
    Sub RotationTurnsTheSnapshotAndIgnoresShiftsPastTheEnd()
        colorsetting(redimcolor8)
        Dim original() As Integer = current()
        colorsetting(beginrotation)
        ' Each shift is measured from the beginrotation snapshot: -3 puts original(5) first and
        ' wraps original(4) to the end, 2 then gives original(2) rather than adding to -3, and 8,
        ' equal to the count, is ignored.
        colorsetting(rotatecolorset, p5:=-3)
        Assert.Equal(original(5), colorsequence(0))
        Assert.Equal(original(4), colorsequence(7))
        colorsetting(rotatecolorset, p5:=2)
        Assert.Equal(original(2), colorsequence(0))
        colorsetting(rotatecolorset, p5:=8)
        Assert.Equal(original(2), colorsequence(0))
    End Sub

    <Fact>
    Sub SavedSetOverlaysTheOverlapAndAppends()
        setpalette(A, B, C)
        colorsetting(savecolorsset)
        setpalette(D, D)
        ' Overlay keeps the current length: the saved A, B, C over two D's gives A, B, and over
        ' four it keeps the last D, while append adds the whole saved set.
        colorsetting(addsavedcolorsset)
        Assert.Equal({A, B}, current())
        setpalette(D, D, D, D)
        colorsetting(addsavedcolorsset)
        Assert.Equal({A, B, C, D}, current())
        colorsetting(sumsavedcolorsset)
        Assert.Equal({A, B, C, D, A, B, C}, current())
    End Sub
End Class
