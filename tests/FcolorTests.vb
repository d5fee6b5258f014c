''' <summary>
''' Drives the Fcolor returned by colordialog through its buttons and compares each result with the
''' same command run directly through colorsetting. Because the palette is global, each case resets
''' it with redimcolor8, records the direct result, resets again, clicks, and reads the palette back
''' through ColorsSequence. A timer closes the first, modal showing with OK; the form is then shown
''' modelessly, since PerformClick only acts on buttons that can be selected.
''' </summary>
Public Class FcolorTests
    ''' <summary>
    ''' Each button must do what its command does with the dialog's boxes and swatches, and the
    ''' strip must show the palette that ColorsSequence then hands back.
    ''' </summary>
    <Fact>
    Sub EachButtonRunsItsCommandAndTheStripShowsThePalette()
        Dim comp As New ArtLiComp
        Dim dlg As Fcolor = colordialog
        Dim first As Integer = RGB(10, 20, 30), second As Integer = RGB(200, 100, 50)
        ' A Forms Timer ticks on the UI thread, so it can fire inside the modal loop and click OK,
        ' letting manuallyspecifycolors return.
        Using okclick As New Timer With {.Interval = 100}
            AddHandler okclick.Tick, Sub() dlg.okbutton.PerformClick()
            okclick.Start()
            comp.manuallyspecifycolors()
        End Using
        Assert.Equal(DialogResult.OK, dlg.DialogResult)
        dlg.Show()
        dlg.firstcolor.BackColor = ColorTranslator.FromOle(first)
        dlg.secondcolor.BackColor = ColorTranslator.FromOle(second)
        ' These values make the boxes match the direct calls below: countbox 3 becomes redimcolors
        ' 2 and coloramountn 3, and frombox 2 becomes position 1.
        dlg.countbox.Value = 3
        dlg.frombox.Value = 2
        dlg.tobox.Value = 5
        dlg.modebox.Value = 1
        colorsetting(redimcolor16)
        ' The saved 16-colour set gives the overlay and append cases something longer than the
        ' 8-colour start to merge.
        colorsetting(savecolorsset)
        Dim cases As New List(Of Tuple(Of Button, Action)) From {
            Tuple.Create(dlg.color16, CType(Sub() colorsetting(redimcolor16), Action)),
            Tuple.Create(dlg.color35, CType(Sub() colorsetting(redimcolor35), Action)),
            Tuple.Create(dlg.onecolor, CType(Sub() colorsetting(redimcolor1, first), Action)),
            Tuple.Create(dlg.resizecolors, CType(Sub() colorsetting(redimcolors, 2, 1), Action)),
            Tuple.Create(dlg.amount, CType(Sub() colorsetting(coloramountn, 3), Action)),
            Tuple.Create(dlg.insertcolor, CType(Sub() colorsetting(adddelcolors, first, 1, 1), Action)),
            Tuple.Create(dlg.deletecolor, CType(Sub() colorsetting(adddelcolors, first, 1, 0), Action)),
            Tuple.Create(dlg.gradient, CType(Sub() colorsetting(colorgrad, first, second, 1, 2, 5), Action)),
            Tuple.Create(dlg.overlaysaved, CType(Sub() colorsetting(addsavedcolorsset), Action)),
            Tuple.Create(dlg.appendsaved, CType(Sub() colorsetting(sumsavedcolorsset), Action)),
            Tuple.Create(dlg.stretch, CType(Sub() colorsetting(clonecolors, 3), Action)),
            Tuple.Create(dlg.segmentcolors, CType(Sub() colorsetting(segment, 2, 5), Action)),
            Tuple.Create(dlg.mirror, CType(Sub() colorsetting(doublecolor), Action)),
            Tuple.Create(dlg.color8, CType(Sub() colorsetting(redimcolor8), Action))}
        For Each c In cases
            colorsetting(redimcolor8)
            c.Item2.Invoke()
            Dim expected() As Integer = current()
            ' Reset again so the click starts from the same eight colours as the direct call did.
            colorsetting(redimcolor8)
            c.Item1.PerformClick()
            Dim shown() As Integer = Nothing
            comp.ColorsSequence(shown)
            Assert.Equal(expected, shown)
            stripshows(dlg, shown)
        Next

        Dim eight() As Integer = current()
        dlg.savecolors.PerformClick()
        dlg.color35.PerformClick()
        dlg.overlaysaved.PerformClick()
        Assert.Equal(35, numberofcolors())
        ' Overlay keeps the 35-entry length and puts the saved eight at the front.
        Assert.Equal(eight, current().Take(8))

        dlg.color8.PerformClick()
        dlg.startrotation.PerformClick()
        Assert.Equal({-7, 7}, {dlg.rotationbar.Minimum, dlg.rotationbar.Maximum})
        ' Setting Value raises ValueChanged, which rotates by 2, so entry 2 of the eight-colour
        ' set, green, comes first.
        dlg.rotationbar.Value = 2
        Assert.Equal(RGB(0, 255, 0), colorsequence(0))
        stripshows(dlg, current())
    End Sub

    Private Sub stripshows(ByVal dlg As Fcolor, ByVal colours() As Integer)
        Dim bm As Bitmap = dlg.strip.Image
        Dim n As Integer = colours.Length
        Assert.Equal(n & " colours", dlg.countlabel.Text)
        For i As Integer = 0 To n - 1
            ' Sampling each band's centre, midway between the edges showpalette computes, keeps
            ' edge rounding from picking a neighbouring band.
            Dim x As Integer = (i * bm.Width \ n + (i + 1) * bm.Width \ n) \ 2
            Assert.Equal(ColorTranslator.FromOle(colours(i)).ToArgb(), bm.GetPixel(x, bm.Height \ 2).ToArgb())
        Next
    End Sub
End Class
