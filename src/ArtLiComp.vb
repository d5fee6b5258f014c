' Turns a freehand stroke into a styled line: setpoints fills in the mouse points so neighbours
' are one pixel apart, then computes one color and one pen width per point, and drawline paints
' the result segment by segment onto a bitmap through its device context. Colors come either from
' a start-to-end gradient or, in the modes numbered 10 to 19, from the colorsequence palette
' field, which setcolors replaces and redimcolors stretches or averages to the line's length. The
' spraymodes value picks the shape of the width profile. setpoints must run before drawline so
' that drawline gets point, color and width arrays built from the same stroke.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging


Public Class ArtLiComp
    Inherits Component

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Default palette for the multicolor modes until setcolors replaces it. Entries use the
    ''' packing of the RGB function, red in the low byte and blue in the third, which redimcolors
    ''' relies on when it splits and averages channels.
    ''' </summary>
    Private colorsequence() As Integer = {RGB(255, 0, 0), RGB(0, 0, 255), RGB(0, 255, 0), RGB(255, 255, 0), RGB(255, 0, 0), RGB(255, 128, 0), RGB(255, 0, 255), _
                        RGB(0, 255, 255), 12615808}
    Const numbercolordisplay = 48


    ''' <summary>
    ''' Values 0 to 9 pick a width shape with a two-color gradient, and 10 to 19 the same shapes in
    ''' the same order with the palette colors, which is why setpoints can test widthandcolormode
    ''' Mod 10 to decide mirrored storage. The negative values get a constant width.
    ''' </summary>
    Private Enum spraymodes
        Custom = -2
        Spotsremoval = -1
        constwidmode = 0
        Arrow1mode = 1
        Arrow2mode = 2
        Arrow3mode = 3
        Leafmode = 4
        Bulgingendsmode = 5

        Bulb2mode = 6
        Bulb4mode = 7
        Bulb8mode = 8
        Bulb16mode = 9

        mconstwidmode = 10
        marrow1mode = 11
        marrow2mode = 12
        mArrow3mode = 13
        mLeafmode = 14
        mBulgingendsmode = 15

        mbulb2mode = 16
        mbulb4mode = 17
        mbulb8mode = 18
        mbulb16mode = 19
    End Enum

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Runs the parameterless constructor first, so the components container and colordialog
        ' exist before the instance joins the container that will dispose it.
        MyClass.New()
        If (Not (container) Is Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Owned components are released only on an explicit Dispose; the base call sits in
            ' Finally so it runs even if that release throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' colordialog is created once here and reused by every manuallyspecifycolors call.
        colordialog = New Fcolor

    End Sub
    Public Sub manuallyspecifycolors()
        ' The dialog's result is not read here; the palette field changes only through setcolors.
        colordialog.ShowDialog()

    End Sub
    ''' <summary>
    ''' Copies the values rather than keeping the caller's array, so later edits to inputcolors do
    ''' not alter the palette that setpoints uses in modes 10 to 19.
    ''' </summary>
    Public Sub setcolors(ByRef inputcolors() As Integer)
        Dim j As Integer
        Dim t As Integer
        t = UBound(inputcolors)
        ReDim colorsequence(0 To t)
        For j = 0 To t
            colorsequence(j) = inputcolors(j)
        Next

    End Sub

    ''' <summary>
    ''' Results come back through the ByRef arrays: shortlines gets the filled-in path,
    ''' colorsequenceafter one color per point and widthsequence one width per point. colorshift is
    ''' the percentage of the line length over which the colors run before repeating.
    ''' </summary>
    Public Sub setpoints(ByRef mousepoints() As Point, ByRef shortlines() As Point, _
            ByRef colorsequenceafter() As Integer, ByRef widthsequence() As Integer, _
            ByVal widthandcolormode As Integer, ByVal widthstart As Integer, ByVal widthend As Integer, _
            ByVal colorstart As Color, ByVal colorend As Color, ByVal colorshift As Integer)
        Dim colorsequence2(0) As Integer
        ' The path starts at the first mouse point, and each twopoints call appends up to and
        ' including the next one, so the last entry is always where the following call continues
        ' from.
        ReDim shortlines(0)
        shortlines(0) = mousepoints(0)
        Dim j As Integer
        Dim u As Integer
        For j = 0 To UBound(mousepoints) - 1
            ' Consecutive duplicates are skipped because twopoints would otherwise append a
            ' repeated point for them.
            If mousepoints(j) <> mousepoints(j + 1) Then
                twopoints(shortlines, mousepoints(j).X, mousepoints(j).Y, mousepoints(j + 1).X, mousepoints(j + 1).Y)
            End If
        Next

        u = UBound(shortlines)
        ' With fewer than four path points nothing else is computed, and colorsequenceafter and
        ' widthsequence keep whatever the caller passed in.
        If u < 3 Then

        Else

            ReDim colorsequenceafter(0 To u)
            ReDim widthsequence(0 To u)
            Dim rw As Double
            Dim incR As Double
            Dim incG As Double
            Dim incB As Double
            Dim curR As Integer
            Dim curG As Integer
            Dim curB As Integer

            Dim colmode As Integer
            Dim midpoint As Integer
            Dim shift As Integer
            Select Case widthandcolormode
                ' Custom and Spotsremoval fall into the gradient branch, but no case of the inner
                ' Select below matches them, so their colors stay 0 from the ReDim.
                Case spraymodes.constwidmode, spraymodes.Arrow1mode, spraymodes.Arrow2mode, spraymodes.Arrow3mode, spraymodes.Bulb16mode, spraymodes.Bulb2mode, spraymodes.Bulb4mode, spraymodes.Bulb8mode, spraymodes.Bulgingendsmode, spraymodes.Leafmode, spraymodes.Spotsremoval, spraymodes.Custom
                    colmode = 0
                Case spraymodes.mconstwidmode, spraymodes.marrow1mode, spraymodes.marrow2mode, spraymodes.mArrow3mode, spraymodes.mbulb16mode, spraymodes.mbulb2mode, spraymodes.mbulb4mode, spraymodes.mbulb8mode, spraymodes.mBulgingendsmode, spraymodes.mLeafmode
                    colmode = 1
            End Select

            ' Per-channel increments spread the change from colorstart to colorend over u steps,
            ' so entry u lands on colorend. For R going from 0 to 255 over u = 5, the step is 51.
            If colmode = 0 Then
                rw = colorstart.R
                incR = colorend.R - rw
                incR = incR / u

                rw = colorstart.G
                incG = colorend.G - rw
                incG = incG / u

                rw = colorstart.B
                incB = colorend.B - rw
                incB = incB / u

                Dim m As Integer
                Select Case widthandcolormode
                    Case spraymodes.constwidmode, spraymodes.Arrow1mode, spraymodes.Arrow2mode, spraymodes.Arrow3mode, spraymodes.Bulb16mode, spraymodes.Bulb2mode, spraymodes.Bulb8mode
                        For m = 0 To u
                            curR = colorstart.R + m * incR
                            curG = colorstart.G + m * incG
                            curB = colorstart.B + m * incB
                            colorsequenceafter(m) = RGB(curR, curG, curB)
                        Next
                    Case spraymodes.Leafmode, spraymodes.Bulgingendsmode, spraymodes.Bulb4mode
                        ' The symmetric modes reach colorend at the middle and come back, so the
                        ' step is doubled and each value is written at m and at its mirror u - m.
                        ' With u = 6 and R from 0 to 255, m = 3 gives 0 + 2*3*42.5 = 255 at index
                        ' 3. For odd u the midpoint is rounded up: u = 7 gives 4, where 8/7 of the
                        ' range overshoots and is clamped to 0..255, and that pass rewrites
                        ' indexes 3 and 4.
                        If u Mod 2 = 1 Then
                            midpoint = u \ 2 + 1
                        Else
                            midpoint = u \ 2
                        End If
                        For m = 0 To midpoint
                            curR = colorstart.R + 2 * m * incR
                            If curR < 0 Then curR = 0
                            If curR > 255 Then curR = 255

                            curG = colorstart.G + 2 * m * incG
                            If curG < 0 Then curG = 0
                            If curG > 255 Then curG = 255

                            curB = colorstart.B + 2 * m * incB
                            If curB < 0 Then curB = 0
                            If curB > 255 Then curB = 255

                            colorsequenceafter(m) = RGB(curR, curG, curB)
                            colorsequenceafter(u - m) = colorsequenceafter(m)
                        Next
                End Select

            Else
                ' Stretches or averages the palette into exactly u + 1 colors, one per path point.
                redimcolors(colorsequenceafter, u + 1, colorsequence)
                'replaces with specified colors
            End If

            ' Values of 100 or more leave the per-point colors as they are.
            If colorshift > 100 Then colorshift = 100
            If colorshift < 100 Then
                ' The line's colours are squeezed into shift entries and then repeated along the
                ' line. With 200 points and colorshift 25, a 50-colour cycle is repeated 4 times.
                ' A shift that rounds below 1 gets the one entry that redimcolors returns.
                shift = (u + 1) * colorshift / 100
                redimcolors(colorsequence2, shift, colorsequenceafter)
                Dim i As Integer
                Dim n As Integer
                For i = 0 To u
                    n = i Mod (UBound(colorsequence2) + 1)
                    colorsequenceafter(i) = colorsequence2(n)
                Next
            End If

            Dim widthinc As Double
            ' widthinc is how far the profile swings. The first branch handles a start at least as
            ' wide as the end, and the second a start narrower than the end, where widthinc is
            ' negative.
            widthinc = widthstart - widthend
            For j = 0 To u

                If widthstart >= widthend Then

                    ' Here Arrow1 runs from widthstart at j = 0 to widthend at j = u and Arrow3
                    ' the other way. Leaf has widthend at both ends and widthstart in the middle,
                    ' and Bulging is the reverse. The bulb modes oscillate around widthend and go
                    ' below it where the sine is negative. With widthstart 10, widthend 2 and u =
                    ' 100, Leaf at j = 50 gives 2 + 8 = 10.
                    Select Case widthandcolormode
                        Case spraymodes.Custom, spraymodes.Spotsremoval, spraymodes.constwidmode, spraymodes.mconstwidmode
                            rw = widthstart
                        Case spraymodes.Arrow1mode, spraymodes.marrow1mode
                            rw = widthend + CInt(widthinc * (1 - Math.Sin((Math.PI * j / (2 * u)))))
                        Case spraymodes.Arrow2mode, spraymodes.marrow2mode
                            rw = CInt(widthstart - (j * widthinc / u))
                        Case spraymodes.Arrow3mode, spraymodes.mArrow3mode
                            rw = widthend + CInt(widthinc * Math.Sin((Math.PI * j / (2 * u))))
                        Case spraymodes.Leafmode, spraymodes.mLeafmode
                            rw = widthend + CInt(widthinc * Math.Sin((Math.PI * j / u)))
                        Case spraymodes.Bulgingendsmode, spraymodes.mBulgingendsmode
                            rw = widthend + CInt(widthinc * (1 - Math.Sin((Math.PI * j / u))))
                        Case spraymodes.Bulb2mode, spraymodes.mbulb2mode
                            rw = widthend + CInt(widthinc * Math.Sin(2 * Math.PI * j / u))
                        Case spraymodes.Bulb4mode, spraymodes.mbulb4mode
                            rw = widthend + CInt(widthinc * Math.Sin(4 * Math.PI * j / u))
                        Case spraymodes.Bulb8mode, spraymodes.mbulb8mode
                            rw = widthend + CInt(widthinc * Math.Sin(8 * Math.PI * j / u))
                        Case spraymodes.Bulb16mode, spraymodes.mbulb16mode
                            rw = widthend + CInt(widthinc * Math.Sin(16 * Math.PI * j / u))
                    End Select

                    ' Only modes 2 and 12 are stored mirrored here.
                    If widthandcolormode Mod 10 = 2 Then
                        ' Arrow2 computes widthstart down to widthend, so after mirroring index 0
                        ' holds widthend. With 10, 2 and u = 4, the stored widths are 2, 4, 6, 8,
                        ' 10.
                        widthsequence(u - j) = rw
                    Else
                        widthsequence(j) = rw
                    End If

                Else

                    ' Here Arrow1 and Arrow2 rise from widthend at j = 0 to widthstart at j = u.
                    ' Leaf, Bulging and the bulb modes use widthend itself, not widthinc, as the
                    ' swing on top of widthstart. With widthstart 2 and widthend 10, Leaf peaks at
                    ' 2 + 10 = 12 and a bulb trough reaches 2 - 10 = -8.
                    Select Case widthandcolormode
                        Case spraymodes.Custom, spraymodes.Spotsremoval, spraymodes.constwidmode, spraymodes.mconstwidmode
                            rw = widthstart
                        Case spraymodes.Arrow1mode, spraymodes.marrow1mode
                            rw = widthend + CInt(widthinc * Math.Sin((Math.PI * j / (2 * u))))
                        Case spraymodes.Arrow2mode, spraymodes.marrow2mode
                            rw = CInt(widthend + (j * widthinc / u))
                        Case spraymodes.Arrow3mode, spraymodes.mArrow3mode
                            rw = widthend + CInt(widthinc * (1 - Math.Sin((Math.PI * j / (2 * u)))))
                        Case spraymodes.Leafmode, spraymodes.mLeafmode
                            rw = widthstart + CInt((widthend * Math.Sin(Math.PI * j / u)))
                        Case spraymodes.Bulgingendsmode, spraymodes.mBulgingendsmode
                            rw = widthstart + CInt((widthend * (1 - Math.Sin(Math.PI * j / u))))
                        Case spraymodes.Bulb2mode, spraymodes.mbulb2mode
                            rw = widthstart + CInt(widthend * (Math.Sin(2 * Math.PI * j / u)))
                        Case spraymodes.Bulb4mode, spraymodes.mbulb4mode
                            rw = widthstart + CInt((widthend * Math.Sin(4 * Math.PI * j / u)))
                        Case spraymodes.Bulb8mode, spraymodes.mbulb8mode
                            rw = widthstart + CInt((widthend * Math.Sin(8 * Math.PI * j / u)))
                        Case spraymodes.Bulb16mode, spraymodes.mbulb16mode
                            rw = widthstart + CInt((widthend * Math.Sin(16 * Math.PI * j / u)))
                    End Select

                    ' Modes 1, 2, 11 and 12 keep index order here; every other mode is written
                    ' mirrored at u - j.
                    If widthandcolormode Mod 10 = 1 Or widthandcolormode Mod 10 = 2 Then
                        widthsequence(j) = rw
                    Else
                        ' Arrow3 yields widthstart at j = 0 and widthend at j = u, so after
                        ' mirroring it also runs from widthend at index 0 up to widthstart.
                        widthsequence(u - j) = rw
                    End If

                End If

            Next

        End If
    End Sub
    ''' <summary>
    ''' Appends the points after (X1, Y1) up to and including (X2, Y2), and expects the last entry
    ''' of shortlines to be (X1, Y1) already. Points no more than one pixel apart on both axes are
    ''' appended directly, and longer jumps are filled in.
    ''' </summary>
    Private Sub twopoints(ByRef shortlines() As Point, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer)

        Dim u As Integer
        u = UBound(shortlines)
        If Math.Abs(X1 - X2) > 1 Or Math.Abs(Y1 - Y2) > 1 Then


            Dim steps As Integer
            If Math.Abs(X1 - X2) > Math.Abs(Y1 - Y2) Then
                steps = Math.Abs(X2 - X1)
            Else
                steps = Math.Abs(Y2 - Y1)
            End If

            Dim incX As Single
            Dim incY As Single

            ' Steps are measured along the longer axis, so consecutive points differ by at most
            ' one pixel on that axis. From (0,0) to (4,2), steps is 4 and the increments are 1 and
            ' 0.5, so four points are appended.
            incX = (X2 - X1) / steps
            incY = (Y2 - Y1) / steps

            Dim j As Integer
            Dim v As Integer

            ' The array grows by exactly steps entries: steps - 1 interpolated points plus the
            ' endpoint.
            ReDim Preserve shortlines(u + steps)

            For j = 1 To steps - 1
                v = u + j
                ' Assigning the Single results to Integer rounds to nearest with halves to even.
                ' In the (0,0) to (4,2) example the points are therefore (1,0), (2,1), (3,2) and
                ' (4,2).
                shortlines(v).X = X1 + j * incX
                shortlines(v).Y = Y1 + j * incY
            Next
            u = u + steps
            ' The endpoint is set exactly rather than from the increments, so rounding cannot
            ' drift away from X2, Y2, and the next call starts from the right place.
            shortlines(u).X = X2
            shortlines(u).Y = Y2

        Else
            u = u + 1
            ReDim Preserve shortlines(0 To u)
            shortlines(u).X = X2
            shortlines(u).Y = Y2

        End If


    End Sub

    ''' <summary>
    ''' Resamples colors into reco with amountbrpoints entries. Fewer source colors are stretched
    ''' into runs, more are averaged in groups, an equal count is copied, and a count below 1 yields
    ''' only the first color.
    ''' </summary>
    Private Sub redimcolors(ByRef reco() As Integer, ByVal amountbrpoints As Integer, ByRef colors() As Integer)

        If amountbrpoints < 1 Then
            ReDim reco(0)
            reco(0) = colors(0)
        Else
            Dim u As Integer
            u = UBound(colors) + 1
            If u < amountbrpoints Then
                Dim inc As Single

                ' Each source color gets a run ending at slot CInt(inc * j), and the last color
                ' fills from there to the end. Three colors into seven slots give inc 2.33 and
                ' runs of 2, 3 and 2 slots. With a single color the loop is skipped, a stays 0 and
                ' the final loop fills every slot.
                inc = amountbrpoints / u

                ReDim reco(0 To amountbrpoints - 1)
                Dim k As Integer
                Dim j As Integer
                Dim a As Integer
                k = 1
                For j = 1 To u - 1
                    a = (inc * j)
                    For k = k To a
                        reco(k - 1) = colors(j - 1)
                    Next
                    k = a + 1
                Next
                k = a + 1
                a = amountbrpoints
                For j = k To a
                    reco(j - 1) = colors(u - 1)
                Next
            ElseIf u > amountbrpoints Then
                'In case more gradient colors are specified than fit in the line length, only some color from the specified ones are taken
                'The colors whose number is lower than line length gets their color mean value
                Dim inc As Single
                Dim dif As Single
                Dim icol As Integer
                Dim col As Integer
                Dim R As Integer
                Dim G As Integer
                Dim B As Integer
                ' Slot j averages source colors k to CInt(inc * j), and the last slot takes
                ' everything left up to u. Five colors into two slots give inc 2.5, so slot 0
                ' averages colors 1 and 2 (2.5 rounds to 2) and slot 1 averages colors 3 to 5.
                inc = u / amountbrpoints

                ReDim reco(0 To amountbrpoints - 1)
                Dim k As Integer
                Dim j As Integer
                Dim a As Integer
                k = 1
                For j = 1 To amountbrpoints - 1
                    a = (inc * j)
                    dif = a - k + 1
                    R = 0
                    G = 0
                    B = 0
                    For icol = k To a
                        'fetching colors color and divinding on smanal components
                        col = colors(icol - 1)
                        ' Masks pull each channel out of the RGB packing, red from the low byte,
                        ' and RGB rebuilds the color after the sums are divided.
                        R = R + (col And &HFF)
                        G = G + (col And &HFF00) \ &H100
                        B = B + (col And &HFF0000) \ &H10000
                    Next
                    ' dif is at least 1 because inc is above 1, so every group holds at least one
                    ' color.
                    R = R / dif
                    G = G / dif
                    B = B / dif
                    reco(j - 1) = RGB(R, G, B)
                    k = a + 1
                Next

                k = a + 1
                a = u
                dif = a - k + 1
                'dif is the amount of colors from number k to u that gets their average color number
                R = 0
                G = 0
                B = 0
                For icol = k To a
                    col = colors(icol - 1)
                    R = R + (col And &HFF)
                    G = G + (col And &HFF00) \ &H100
                    B = B + (col And &HFF0000) \ &H10000
                Next
                'to find colors mean value the whole sum is divided by the whole amount
                'dif instead of amountbrpoints is used if the color amounts does not change
                'because then the first amountbrpoints - k colors would take wrong values
                R = R / dif
                G = G / dif
                B = B / dif
                reco(amountbrpoints - 1) = RGB(R, G, B)
            Else
                ' Equal counts copy colors unchanged into a new array.
                Dim j As Integer
                Dim u2 As Integer
                u2 = UBound(colors)
                ReDim reco(0 To u2)
                For j = 0 To u2
                    reco(j) = colors(j)
                Next

            End If
        End If

    End Sub

    ''' <summary>
    ''' Segment i runs from point i to point i + 1 with width widthsequence(i) and color
    ''' colorsequence(i). colorsequence therefore needs at least as many entries as there are
    ''' segments, because only widths are padded. This colorsequence parameter shadows the palette
    ''' field.
    ''' </summary>
    Public Sub drawline(ByRef bmcurrent As Bitmap, ByRef shortlines() As Point, ByRef colorsequence() As Integer, ByRef widthsequence() As Integer, ByVal transparentcolor As Integer)

        Dim oldobject As Integer
        Dim erg As Integer 'result variable general multi-purpose
        Dim graphicnew As Graphics
        Dim canvas As IntPtr
        Dim x As Integer
        Dim y As Integer
        Dim stifth As Integer
        Dim stiftdicke As Integer
        Dim stiftfarbe As Integer
        Dim penstyle As Integer
        Dim i As Integer
        penstyle = 0
        Dim upu As Integer

        upu = UBound(shortlines)
        Dim uw As Integer

        uw = UBound(widthsequence)

        stiftdicke = widthsequence(uw)
        'simply repeating the last width if the amount of widths is less the line basing count
        graphicnew = Graphics.FromImage(bmcurrent)
        ' Drawing goes through the bitmap's device context; the Finally block releases it and
        ' disposes the Graphics even if a draw call throws.
        canvas = graphicnew.GetHdc()
        Try
            If uw < upu Then
                ' Padding resizes the caller's array too, since it is passed ByRef.
                ReDim Preserve widthsequence(upu)
                For i = uw + 1 To upu
                    widthsequence(i) = stiftdicke
                Next
            End If

            ' Sets the current position to the first point, so each LineTo starts where the
            ' previous segment ended.
            erg = decl.MoveToEx(canvas, shortlines(0).X, shortlines(0).Y, 0)

            For i = 0 To upu - 1


                stiftdicke = widthsequence(i)
                x = shortlines(i + 1).X
                y = shortlines(i + 1).Y

                ' A negative transparentcolor turns skipping off. Otherwise a segment of exactly
                ' that color is not drawn and the position jumps to its end, leaving a gap.
                If transparentcolor < 0 Or transparentcolor <> colorsequence(i) Then
                    stiftfarbe = colorsequence(i)

                    ' A new pen is made for each segment because width and color can change at
                    ' every point. It is selected back out before DeleteObject, so the device
                    ' context never keeps a deleted pen selected.
                    stifth = decl.CreatePen(penstyle, stiftdicke, stiftfarbe)
                    oldobject = decl.SelectObject(canvas, stifth)
                    erg = decl.LineTo(canvas, x, y)
                    stifth = decl.SelectObject(canvas, oldobject)
                    erg = decl.DeleteObject(stifth)

                Else
                    erg = decl.MoveToEx(canvas, x, y, 0)
                End If
            Next
        Finally
            graphicnew.ReleaseHdc(canvas)
            graphicnew.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Copies colobj.numberofcolors entries of colobj.coli into a new outputcolors array; a count
    ''' of 0 gives an empty array.
    ''' </summary>
    Public Sub ColorsSequence(ByRef outputcolors() As Integer)
        Dim j As Integer
        Dim u As Integer
        u = colobj.numberofcolors - 1
        ReDim outputcolors(0 To u)
        For j = 0 To u
            outputcolors(j) = colobj.coli(j)

        Next

    End Sub


End Class
