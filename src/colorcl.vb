''' <summary>
''' Holds a palette of packed colours in colors, with red in the low byte, green in the middle byte
''' and blue in the high byte as VB's RGB builds them, and reshapes it: preset sets, gradients
''' between two colours, resampling to a new count, mirroring, reversing, range stretching and
''' rotation. savecolors keeps a saved set for the add and sum methods. rotation keeps a triple-copy
''' snapshot that rotatecolorset reads, so beginrotation must run after a palette change and before
''' rotating. Gradients pass channels through shared fields: NumberStrCol fills r, G and b, and
''' RGBToHLS fills h, s and l, which colorgrad reads right after each call.
''' </summary>
Friend Class colorcl
    ''' <summary>
    ''' Channel masks for packed colours. Dividing a masked value by the mask \ 255 (256 for green,
    ''' 65536 for blue) moves that byte down to the range 0 to 255.
    ''' </summary>
    Const RMask As Integer = 255
    Const GMask As Integer = 65280
    Const BMask As Integer = 16711680
    ''' <summary>
    ''' In colorgrad mode 3, RGBToHLS writes these through its ByRef parameters, first for one
    ''' colour and then for the other.
    ''' </summary>
    Dim s, h, l As Single
    ''' <summary>
    ''' r, G and b hold the channels from the last NumberStrCol call, which in colorgrad is the
    ''' second colour. R1, G1 and B1 hold the first colour, and R2, G2 and B2 hold each step's
    ''' result.
    ''' </summary>
    Dim B2, R2, G1, b, r, G, R1, B1, G2 As Integer
    ''' <summary>
    ''' colors is the working palette that every method reads. savecolors is the set stored by
    ''' savecolorsset.
    ''' </summary>
    Dim colors(), savecolors() As Integer
    ''' <summary>
    ''' Three back-to-back copies of the palette, filled by beginrotation and read only by
    ''' rotatecolorset.
    ''' </summary>
    Dim rotation() As Integer
    ''' <summary>
    ''' Every use treats this as the highest allowed index, not as a count, so a palette built
    ''' through those paths can reach 90001 entries.
    ''' </summary>
    Const maxamountofcolors As Integer = 90000
    'Возвращает paleta
    Public Sub redimcolors(ByVal N As Long, _
                           ByVal direct As Long)
        ' Resamples the palette to N + 1 entries, with N capped at 90000. A direct value below 1
        ' repeats and averages colours through coloramountn1; any other value blends between
        ' colours when growing, through coloramountm. N below 0, or below 1 on the blending path,
        ' leaves only the first colour.
        Dim reco(0) As Integer
        If N > maxamountofcolors Then N = maxamountofcolors
        ReDim reco(0)
        If direct < 1 Then
            coloramountn1(reco, N + 1)
        Else
            coloramountm(reco, N + 1)
        End If
        colors = reco
    End Sub
    ''' <summary>
    ''' Replaces the whole palette with the single given colour.
    ''' </summary>
    Public Sub redimcolor1(ByVal coll As Integer)
        ReDim colors(0)
        colors(0) = coll
    End Sub
    ''' <summary>
    ''' Eight fixed colours. The constructor starts from this set.
    ''' </summary>
    Public Sub redimcolor8()
        ReDim colors(7)
        colors(4) = 33023
        colors(1) = 16711680
        colors(2) = 65280
        colors(6) = 16776960
        colors(0) = 255
        colors(5) = 16711935
        colors(3) = 65535
        colors(7) = 12615808
    End Sub
    ''' <summary>
    ''' Sixteen fixed packed colours. The marked entries place red, green and blue at indices 0, 5
    ''' and 10.
    ''' </summary>
    Public Sub redimcolor160()
        ReDim colors(15)
        colors(0) = 255 'Red
        colors(1) = 13260
        colors(2) = 26265
        colors(3) = 39270
        colors(4) = 52275
        colors(5) = 65280 ' Green
        colors(6) = 3394560
        colors(7) = 6723840
        colors(8) = 10053120
        colors(9) = 13382400
        colors(10) = 16711680 ' Blue 
        colors(11) = 13829939
        colors(12) = 10948198
        colors(13) = 8000665
        colors(14) = 5118924
        colors(15) = 2237183
    End Sub
    'Цвета для раскраски штриховки.
    Public Sub redimcolor16()
        ' RGB packs each entry in the same byte layout that NumberStrCol and the masks take apart.
        ReDim colors(15)
        colors(0) = RGB(255, 0, 0) 'красный
        colors(1) = RGB(128, 0, 0) 'темно-красный
        colors(2) = RGB(64, 0, 0) 'темно-красный 1
        colors(3) = RGB(255, 255, 0) 'желтый
        colors(4) = RGB(255, 128, 0) 'оранжевый
        colors(5) = RGB(128, 128, 0) 'оливковый
        colors(6) = RGB(0, 255, 0) 'зеленый
        colors(7) = RGB(0, 128, 128) 'сине-зеленый
        colors(8) = RGB(0, 128, 64) 'морской волны
        colors(9) = RGB(0, 255, 255) 'гол.
        colors(10) = RGB(0, 0, 255) 'синий
        colors(11) = RGB(0, 128, 255) 'сиренев.
        colors(12) = RGB(128, 128, 255) 'П/синий/ сиреневый
        colors(13) = RGB(128, 0, 128) 'фиолетовый
        colors(14) = RGB(255, 0, 255) 'сиренев.
        colors(15) = RGB(255, 0, 128) 'малиновый
    End Sub
    Public Sub redimcolor35()
        ' Thirty-five fixed colours with marked anchors at indices 0, 10, 15, 20 and 25. Each
        ' addend in entries 1 to 9 is a multiple of 256 below 65536, so it changes only the green
        ' byte of the red anchor.
        ReDim colors(34)
        colors(0) = 255  'красный
        colors(1) = 255 + 6656
        colors(2) = 255 + 13056
        colors(3) = 255 + 19712
        colors(4) = 255 + 26112
        colors(5) = 255 + 32768
        colors(6) = 255 + 39168
        colors(7) = 255 + 45824
        colors(8) = 255 + 52224
        colors(9) = 255 + 58880
        colors(10) = 65535  'желтый
        colors(11) = 65484
        colors(12) = 65433
        colors(13) = 65382
        colors(14) = 65331
        colors(15) = 65280 'Зеленый
        colors(16) = 3407642
        colors(17) = 6750003
        colors(18) = 10092365
        colors(19) = 13434726
        colors(20) = 16777088 ' Голубой
        colors(21) = 16764006
        colors(22) = 16750925
        colors(23) = 16737843
        colors(24) = 16724762
        colors(25) = 16711680  'Синий
        colors(26) = 16711706
        colors(27) = 16711731
        colors(28) = 16711757
        colors(29) = 16711782
        colors(30) = 16711808
        colors(31) = 13369344 + 153
        colors(32) = 10027008 + 179
        colors(33) = 6684672 + 204
        colors(34) = 3342336 + 230
    End Sub
    'Добавляется цвет в заданном месте
    Public Sub adddelcolors(ByVal rab As Integer, _
                            ByVal Index As Integer, _
                            ByVal addel As Integer)
        ' addel = 0 deletes the entry at the 0-based Index by shifting later entries one place
        ' left and shrinking the array. Any other addel inserts rab at Index by growing the array
        ' one slot and carrying each displaced entry one place right. For [A, B, C], inserting X
        ' at Index 1 gives [A, X, B, C]. Inserting at the old count appends.
        Dim i, cchange As Integer
        If addel = 0 Then
            For i = Index To UBound(colors) - 1
                colors(i) = colors(i + 1)
            Next i
            ReDim Preserve colors(UBound(colors) - 1)
        Else
            ' Insertion is skipped without notice once the highest index has reached the cap.
            If UBound(colors) >= maxamountofcolors Then Exit Sub
            ReDim Preserve colors(UBound(colors) + 1)
            For i = Index To UBound(colors) - 1
                cchange = colors(i)
                colors(i) = rab
                rab = cchange
            Next i
            ' The colour carried out of the last shifted slot lands in the new last slot. When
            ' Index is past the old end, the loop is skipped and this line stores rab itself.
            colors(UBound(colors)) = rab
        End If
    End Sub
    ''' <summary>
    ''' Splits a packed colour into the shared fields r, G and b, each 0 to 255. These fields always
    ''' hold whichever colour was split last.
    ''' </summary>
    Private Sub NumberStrCol(ByVal diacol As Integer)
        r = diacol And 255
        G = (diacol And 65280) \ 256
        b = (diacol And 16711680) \ 65536
    End Sub
    'диапазон цветов
    Public Sub colorgrad(ByVal firstcolor As Integer, _
                         ByVal secondcolor As Integer, _
                         ByVal mode As Integer, _
                         ByVal fpoint As Integer, _
                         ByVal spoint As Integer)
        ' Writes a run from firstcolor toward secondcolor over the 1-based positions fpoint to
        ' spoint, given in either order, and grows the palette when the upper end lies past it.
        ' mode picks the curve: 0 is a sine, 1 and 2 are mirrored linear and logarithmic halves, 3
        ' is linear in HLS, 4 is linear in RGB and 5 is logarithmic over the whole run. Other mode
        ' values write nothing, although the array may already have grown. Either point below 1
        ' makes the call do nothing.
        Dim rab As Integer
        Dim h2 As Single
        Dim j As Integer
        Dim ttt1 As Integer
        Dim s2 As Single
        Dim h1, s1 As Single
        Dim Q As Integer
        Dim i As Integer
        Dim D As Double
        D = 3.1416
        Dim l2, l1 As Single
        If fpoint < 1 Or _
               spoint < 1 Then Exit Sub

        ' fpoint and spoint are 1-based and may come in either order. j and i become the 0-based
        ' lower and upper ends.
        If fpoint <= spoint Then
            j = fpoint - 1
            i = spoint - 1
        Else
            i = fpoint - 1
            j = spoint - 1
        End If
        
            ' A lower end past the array is pulled back to the first new slot, so the run starts
            ' right after the old end. For 8 colours with fpoint 12 and spoint 15, j becomes 8,
            ' the array grows to index 14 and Q is 6.
            If j > UBound(colors) Then
                j = UBound(colors) + 1
            End If
            ' The upper end is capped at index 90000 before the array grows.
            If i > maxamountofcolors Then
                i = maxamountofcolors
            End If
            If i > UBound(colors) Then
                ReDim Preserve colors(i)
            End If
            ' firstcolor is copied into R1, G1 and B1. secondcolor stays in the shared r, G and b
            ' fields, so the second NumberStrCol call must come last.
            NumberStrCol(firstcolor)
            R1 = r
            G1 = G
            B1 = b
            NumberStrCol(secondcolor)
            Q = i - j
            ' Q is the number of steps, and each mode writes the entries j to i inclusive. Equal
            ' points give Q = 0, which leaves the colours as they are apart from any growth above.
            If Q <= 0 Then Exit Sub
            Select Case mode
                 Case 0 'По синусу
                     ' The sine goes from 0 to pi, so the run starts and ends at firstcolor and
                     ' reaches secondcolor only in the middle.
                     For ttt1 = 0 To Q
                         ' Each product is a Double, and assigning it to an Integer field rounds
                         ' it to the nearest whole number, with halves going to even.
                         R2 = R1 + (r - R1) * Math.Sin(D * ttt1 / Q)
                         G2 = G1 + (G - G1) * Math.Sin(D * ttt1 / Q)
                         B2 = B1 + (b - B1) * Math.Sin(D * ttt1 / Q)
                         rab = RGB(R2, G2, B2)
                         colors(ttt1 + j) = rab
                     Next ttt1
                Case 1
                     Dim ot As Integer
                     ' ot is Q/2 rounded up. Filling from both ends makes the run start and end on
                     ' firstcolor with secondcolor in the middle. For Q = 5, ot = 3 and the writes
                     ' overlap at j+2 and j+3; the later write wins.
                     ot = (Q \ 2) + (Q Mod 2)
                     For ttt1 = 0 To ot
                         R2 = (r - R1) * ttt1 / ot + R1
                         G2 = (G - G1) * ttt1 / ot + G1
                         B2 = (b - B1) * ttt1 / ot + B1
                         rab = RGB(R2, G2, B2)
                         colors(ttt1 + j) = rab
                         colors(i - ttt1) = rab
                     Next ttt1
                 Case 2 ' По логарифмической прогресси
                     ' Same mirrored layout as mode 1, but each channel steps evenly on the
                     ' logarithmic scale of colorshaglogarifm. The halfway value therefore sits
                     ' below the arithmetic mean of the two channels.
                     Dim jj As Integer
                     jj = (Q \ 2) + (Q Mod 2)
                     For ttt1 = 0 To jj
                         ' The second colour's channel is passed first and the first colour's
                         ' second. That order makes the result start at firstcolor when ttt1 is 0
                         ' and reach secondcolor when ttt1 equals jj.
                         R2 = colorshaglogarifm(r, R1, jj, ttt1)
                         G2 = colorshaglogarifm(G, G1, jj, ttt1)
                         B2 = colorshaglogarifm(b, B1, jj, ttt1)
                         rab = RGB(R2, G2, B2)
                         colors(ttt1 + j) = rab
                         colors(i - ttt1) = rab
                     Next ttt1
                Case 3 ' по HLS
                    ' The first colour's h, s and l are copied before the second call overwrites
                    ' the shared fields. Hue is interpolated on RGBToHLS's -1 to 5 scale without
                    ' wrapping, so a run from red (hue 0) to blue (hue 4) passes through green
                    ' (hue 2) rather than magenta (hue -1).
                    RGBToHLS(R1, G1, B1, h, s, l)
                    h1 = h
                    s1 = s
                    l1 = l
                    RGBToHLS(r, G, b, h, s, l)
                     For ttt1 = 0 To Q
                         h2 = (h - h1) * ttt1 / Q + h1
                         s2 = (s - s1) * ttt1 / Q + s1
                         l2 = (l - l1) * ttt1 / Q + l1
                         HLSToRGB(h2, s2, l2, R2, G2, B2)
                         rab = RGB(R2, G2, B2)
                         colors(ttt1 + j) = rab
                     Next ttt1
                'По прямой
                Case 4
                     ' Plain linear steps per channel. A red channel going from 0 to 200 with Q =
                     ' 4 gives 0, 50, 100, 150 and 200.
                     For ttt1 = 0 To Q
                         R2 = (r - R1) * ttt1 / Q + R1
                         G2 = (G - G1) * ttt1 / Q + G1
                         B2 = (b - B1) * ttt1 / Q + B1
                         
                         rab = RGB(R2, G2, B2)
                         colors(ttt1 + j) = rab
                     Next ttt1
                Case 5
                    ' Unlike mode 2, the logarithmic steps run once over all Q steps without
                    ' mirroring, so the run ends on secondcolor.
                    For ttt1 = 0 To Q
                        R2 = colorshaglogarifm(r, R1, Q, ttt1)
                        G2 = colorshaglogarifm(G, G1, Q, ttt1)
                        B2 = colorshaglogarifm(b, B1, Q, ttt1)
                        rab = RGB(R2, G2, B2)
                        colors(ttt1 + j) = rab
                    Next ttt1
            End Select
    End Sub
    ''' <summary>
    ''' Maps each channel value v to ln(v·e/255 + 1), interpolates linearly between the two mapped
    ''' values, then maps back with 255/e·(exp − 1), which exactly inverts the first map. So i = 0
    ''' returns rgb2 and i = numbcolors returns rgb1. Between 0 and 255 the midpoint is
    ''' 255/e·(√(e+1) − 1), about 87. numbcolors must be non-zero; colorgrad always passes at least
    ''' 1.
    ''' </summary>
    Private Function colorshaglogarifm(ByVal rgb1 As Integer, _
                                       ByVal rgb2 As Integer, _
                                       ByVal numbcolors As Integer, _
                                       ByVal i As Integer) As Double
        Dim e As Double 'Число эйлера
        e = 2.718282
        Dim curlog As Double
        Dim scale As Double
        scale = 255 / e
        Dim log1 As Double
        Dim log2 As Double
        log1 = Math.Log(rgb1 * e / 255 + 1)
        log2 = Math.Log(rgb2 * e / 255 + 1)
        curlog = log2 + (log1 - log2) / numbcolors * i
        Return scale * (Math.Exp(curlog) - 1)
    End Function
    'Возвращает циглический массив в коллекции
    Public Function coli(ByVal i As Integer) As Integer
        ' Indices past the end wrap around and negative indices clamp to the first entry. With 8
        ' colours, coli(10) returns colors(2) and coli(-3) returns colors(0).
        If i > UBound(colors) Then
            Return colors(i Mod (UBound(colors) + 1))
        ElseIf i < 0 Then
            Return colors(0)
        Else
            Return colors(i)
        End If
    End Function
    Public ReadOnly Property numberofcolors() As Integer
        Get
            Return UBound(colors) + 1
        End Get
    End Property
    'Создание первого пустого массива
    'Стандартное присвоение цветов на вкладке 1
    Public Sub New()
        ' The palette must be filled first, because the saved set and the rotation snapshot are
        ' both taken from colors.
        redimcolor8()
        savecolorsset()
        beginrotation()
    End Sub
    'Добавлением цветов
    Public Sub clonecolors(ByVal Index As Integer)
        ' Stretches or shrinks the palette to Index entries by repeating each old colour over a
        ' block of about Index / old count slots, without blending. For A, B, C and Index 7,
        ' colinx is 2.33 and the block ends round to 1 and 4, giving A A B B B C C. When Index is
        ' smaller than the old count, some blocks come out empty and those colours are dropped.
        Dim massiv() As Integer
        Dim koltvi As Integer
        Dim colinx As Single
        ' massiv keeps a reference to the old array. The ReDim below makes colors a new array, so
        ' massiv still reads the old colours.
        massiv = colors
        koltvi = UBound(colors) + 1
        colinx = Index / koltvi
        ReDim colors(Index - 1)
        Dim bu, bu2, cou1, cou2, cou3 As Integer
        bu = 0
        For cou1 = 0 To koltvi - 2
            bu2 = (cou1 + 1) * colinx - 1
            For cou2 = bu To bu2
                colors(cou2) = massiv(cou1)
            Next cou2
            bu = bu2 + 1
        Next cou1
        ' After the loop cou1 equals koltvi - 1, so the remaining slots take the last old colour.
        ' With a single old colour the loop never runs and cou1 stays 0.
        bu2 = Index - 1
        For cou3 = bu To bu2
            colors(cou3) = massiv(cou1)
        Next cou3
    End Sub
    'Сделать интронинг (равноудаленные цвета)
    Public Sub segment(ByVal fpoint As Integer, _
                       ByVal spoint As Integer)
        ' Spreads the 1-based range fpoint to spoint, given in either order, over the whole
        ' palette while keeping its length. Each chosen colour fills an equal block, and the last
        ' one fills the tail. With 8 colours, segment(3, 4) gives four copies of the third colour
        ' followed by four of the fourth. fpoint is raised to 1 and spoint is cut to the count. A
        ' start at or past the last position leaves the palette unchanged.
        Dim zindex As Integer
        If fpoint > spoint Then
            zindex = spoint
            spoint = fpoint
            fpoint = zindex
        End If
        If fpoint < 1 Then fpoint = 1
        If fpoint >= UBound(colors) + 1 Then
            Exit Sub
        End If
        If spoint > UBound(colors) + 1 Then
            spoint = UBound(colors) + 1
        End If
        zindex = spoint - fpoint
        Dim zmassiv() As Integer
        ReDim zmassiv(zindex)
        Dim cou As Integer
        ' The range is copied out first because the fill below overwrites colors from index 0
        ' onward, which would clobber entries not yet read.
        For cou = 0 To zindex
            zmassiv(cou) = colors(fpoint + cou - 1)
        Next cou
        Dim rbval As Integer
        Dim cou2 As Integer
        Dim colinx As Single = (UBound(colors) + 1) / (zindex + 1)
        Dim bu, cou1 As Integer
        rbval = 0
        For cou2 = 0 To zindex - 1
            bu = (cou2 + 1) * colinx - 1
            For cou1 = rbval To bu
                colors(cou1) = zmassiv(cou2)
            Next cou1
            rbval = bu + 1
        Next cou2
        ' cou2 has left its loop at zindex, so the tail takes the last colour of the range. A
        ' range of one colour turns the whole palette into that colour.
        bu = UBound(colors)
        For cou1 = rbval To bu
            colors(cou1) = zmassiv(cou2)
        Next cou1
    End Sub
    'Удвоение 1.6, 1
    Public Sub doublecolor()
        ' Appends a mirror image, so [A, B, C] becomes [A, B, C, C, B, A]. A count above 45000 is
        ' treated as 45000: the array becomes exactly 90000 entries, and the mirror of the first
        ' 45000 overwrites whatever lay beyond them.
        Dim amlev As Integer
        amlev = UBound(colors) + 1
        If amlev > 45000 Then amlev = 45000
        Dim bolam As Integer
        bolam = 2 * amlev - 1
        ReDim Preserve colors(bolam)
        Dim bu, bu1, cou As Integer
        bu = 0
        bu1 = amlev - 1
        For cou = bu To bu1
            colors(bolam - cou) = colors(cou)
        Next cou
    End Sub
    'Начать вращение
    Public Sub beginrotation()
        ' Snapshots the palette as three back-to-back copies. rotatecolorset reads only this
        ' snapshot but sizes its loop from the current count, so this must run again after any
        ' change to the palette's length or contents.
        ReDim rotation(3 * numberofcolors - 1)
        Dim i As Integer
        For i = 0 To numberofcolors - 1
            rotation(i) = colors(i)
            rotation(i + numberofcolors) = colors(i)
            rotation(2 * numberofcolors + i) = colors(i)
        Next i
    End Sub
    'Поворачивает ruckey с1
    Public Sub rotatecolorset(ByVal si1 As Single)
        ' Shifts relative to the snapshot, not to the current colors, so repeated calls with the
        ' same si1 give the same result instead of accumulating. A shift whose size exceeds D - 1
        ' is ignored.
        Dim offset, D As Integer
        D = numberofcolors
        If Math.Abs(si1) > D - 1 Then
            Exit Sub
        End If
        Dim Q As Single
        Dim i As Integer
        Q = si1 + D
        ' Assigning the Single to an Integer rounds halves to even, so with D = 8 an si1 of 2.5
        ' gives offset 10, the same as an si1 of 2.
        offset = Q
        For i = 0 To D - 1
            ' rotation holds three copies of the palette, so i + offset stays inside it for any
            ' shift within ±(D-1). colors(i) takes original colour (i + shift) mod D. For example,
            ' D = 8 and si1 = -3 give offset = 5, so colors(0) becomes the original colors(5).
            colors(i) = rotation(i + offset)
        Next i
    End Sub
    ' Сохранение последнего рукея
    Public Sub savecolorsset()
        ' The assignment makes savecolors refer to the same array as colors rather than to a copy.
        ' In-place edits such as invert, rotatecolorset or a colorgrad run that needs no growth
        ' also change savecolors, until a ReDim or a resize gives colors a new array.
        savecolors = colors
    End Sub
    'Добавление
    Public Sub addsavedcolorsset()
        ' Overwrites the start of the palette with saved colours, as many as the shorter array
        ' holds. The palette's length does not change.
        Dim omax As Integer
        omax = IIf(UBound(colors) > UBound(savecolors), UBound(savecolors), UBound(colors))
        Dim cou As Integer
        For cou = 0 To omax
            colors(cou) = savecolors(cou)
        Next cou
    End Sub
    'Меняется использовать с методом coloaramountn1
    Public Sub coloramountn(ByVal amountbrpoints As Integer)
        ' Resizes through coloramountn1 and skips the work when the count already matches. massiv
        ' starts with one element because coloramountn1 writes reco(0) without resizing when
        ' amountbrpoints is below 1.
        Dim massiv(0) As Integer
        If amountbrpoints - 1 = UBound(colors) Then
        Else
            coloramountn1(massiv, amountbrpoints)
            colors = massiv
        End If
    End Sub
    'Меняет количество точек
    Public Sub coloramountn1(ByRef reco() As Integer, _
                             ByVal amountbrpoints As Integer)
        ' Fills reco with amountbrpoints colours resampled from colors, leaving colors untouched.
        ' Growing repeats each colour over a block, shrinking averages blocks of neighbouring
        ' colours channel by channel, and an equal count makes reco refer to the colors array
        ' itself. Below 1 only reco(0) is set, so reco must already hold an element.
        If amountbrpoints < 1 Then
            reco(0) = colors(0)
            Exit Sub
        End If
        Dim teki As Integer
        Dim razn As Integer
        Dim pnt As Integer
        Dim razn1 As Single
        pnt = UBound(colors) + 1
        Dim Q As Single
        Dim qr, qg, qb, qrgb As Integer
        Dim rcou, gcou, bcou As Integer
        Dim cou1, cou2 As Integer
        If pnt < amountbrpoints Then
            'cостовляет новую палету
            Q = amountbrpoints / pnt
            ' Block ends are Q·cou2, rounded and 1-based. For 3 colours grown to 7, Q = 2.33 and
            ' the ends 2 and 5 give A A B B B C C.
            ReDim reco(0 To amountbrpoints - 1)
            teki = 1
            For cou2 = 1 To pnt - 1
                razn = Q * cou2
                For cou1 = teki To razn
                    reco(cou1 - 1) = colors(cou2 - 1)
                Next cou1
                teki = razn + 1
            Next cou2
            ' When pnt is 1 the loop never runs and razn is still 0, so teki is 1 and the whole
            ' result takes the single colour.
            teki = razn + 1
            razn = amountbrpoints
            For cou1 = teki To razn
                reco(cou1 - 1) = colors(pnt - 1)
            Next cou1
        ElseIf pnt > amountbrpoints Then
            ' Each output averages the 1-based inputs teki to razn, where razn is Q·cou2 rounded
            ' with halves going to even. For 5 colours shrunk to 2, Q = 2.5 rounds to 2, so the
            ' first output averages inputs 1 and 2 and the last averages inputs 3 to 5. Because Q
            ' is above 1, every block holds at least one input.
            Q = pnt / amountbrpoints
            ReDim reco(0 To amountbrpoints - 1)
            teki = 1
            For cou2 = 1 To amountbrpoints - 1
                razn = Q * cou2
                razn1 = razn - teki + 1
                qr = 0
                qg = 0
                qb = 0
                For cou1 = teki To razn
                    qrgb = colors(cou1 - 1)
                    qr = qr + (qrgb And RMask)
                    qg = qg + ((qrgb And GMask) \ (GMask \ 255))
                    qb = qb + ((qrgb And BMask) \ (BMask \ 255))
                Next cou1
                ' Integer sums divided by the Single count give Single averages, which round on
                ' assignment.
                rcou = qr / razn1
                gcou = qg / razn1
                bcou = qb / razn1
                reco(cou2 - 1) = RGB(rcou, gcou, bcou)
                teki = razn + 1
            Next cou2
            ' The last output takes every remaining input up to pnt, so rounding leaves no input
            ' unused.
            teki = razn + 1
            razn = pnt
            razn1 = razn - teki + 1
            qr = 0
            qg = 0
            qb = 0
            For cou1 = teki To razn
                qrgb = colors(cou1 - 1)
                qr = qr + (qrgb And RMask)
                qg = qg + ((qrgb And GMask) \ (GMask \ 255))
                qb = qb + ((qrgb And BMask) \ (BMask \ 255))
            Next cou1
            rcou = qr / razn1
            gcou = qg / razn1
            bcou = qb / razn1
            reco(amountbrpoints - 1) = RGB(rcou, gcou, bcou)
        Else
            reco = colors
        End If
    End Sub
    'Обращение
    Public Sub invert()
        ' Reverses in place. With an odd count the loop ends by swapping the middle entry with
        ' itself. With an even count the last swap exchanges the two middle entries.
        Dim bufstr As Integer
        'Количество
        Dim kolstr As Integer
        kolstr = UBound(colors)
        'середина
        Dim half As Integer
        half = kolstr \ 2
        Dim cou As Integer
        For cou = 0 To half
            bufstr = colors(cou)
            colors(cou) = colors(kolstr - cou)
            colors(kolstr - cou) = bufstr
        Next cou
    End Sub
    '-------------------------------------------------------------------------------------
    'Большой цвет на большом. Меняет количество точек
    Public Sub coloramountm(ByRef reco() As Integer, _
                            ByVal amountbrpoints As Integer)
        ' Resamples into reco like coloramountn1, but growing blends between neighbouring colours
        ' through twopoints instead of repeating them. Shrinking averages blocks the same way, and
        ' an equal count copies element by element into a new array. Below 2 only reco(0) is set,
        ' so reco must already have an element.
        If amountbrpoints < 2 Then
            reco(0) = colors(0)
            Exit Sub
        End If
        ReDim reco(0 To amountbrpoints - 1)
        Dim teki, pnt, razn As Integer
        Dim razn1 As Single
        Dim cou1, cou2 As Integer
        pnt = UBound(colors) + 1
        Dim Q As Single
        If pnt < amountbrpoints Then
            ' Each segment starts at Q·cou2 rounded and runs from colour cou2 up to, but not
            ' including, the next start. For 2 colours grown to 5, Q = 2.5 gives one segment
            ' covering 0 and 1; with red channels 0 and 200 the result reads 0, 100, 200, 200,
            ' 200, because the last colour fills the tail.
            Q = amountbrpoints / pnt
            teki = 0
            For cou2 = 0 To pnt - 2
                razn = Q * (cou2 + 1)
                twopoints(reco, teki, razn, cou2)
                teki = razn
            Next cou2
            For cou1 = teki To amountbrpoints - 1
                reco(cou1) = colors(pnt - 1)
            Next cou1
        ElseIf pnt > amountbrpoints Then
            Q = pnt / amountbrpoints
            teki = 1
            For cou2 = 1 To amountbrpoints - 1
                razn = Q * cou2
                razn1 = razn - teki + 1
                Dim qr, qg, qb, qrgb As Integer
                qr = 0
                qg = 0
                qb = 0
                For cou1 = teki To razn
                    qrgb = colors(cou1 - 1)
                    qr = qr + (qrgb And RMask)
                    qg = qg + ((qrgb And GMask) \ (GMask \ 255))
                    qb = qb + ((qrgb And BMask) \ (BMask \ 255))
                Next cou1
                Dim rcou, gcou, bcou As Integer
                rcou = qr / razn1
                gcou = qg / razn1
                bcou = qb / razn1
                reco(cou2 - 1) = RGB(rcou, gcou, bcou)
                teki = razn + 1
            Next cou2
            teki = razn + 1
            razn = pnt
            razn1 = razn - teki + 1
            Dim qr1, qg1, qb1, qrgb1 As Integer
            qr1 = 0
            qg1 = 0
            qb1 = 0
            For cou1 = teki To razn
                qrgb1 = colors(cou1 - 1)
                qr1 = qr1 + (qrgb1 And RMask)
                qg1 = qg1 + ((qrgb1 And GMask) \ (GMask \ 255))
                qb1 = qb1 + ((qrgb1 And BMask) \ (BMask \ 255))
            Next cou1
            Dim rcou1, gcou1, bcou1 As Integer
            rcou1 = qr1 / razn1
            gcou1 = qg1 / razn1
            bcou1 = qb1 / razn1
            reco(amountbrpoints - 1) = RGB(rcou1, gcou1, bcou1)
        Else
            For cou2 = 0 To amountbrpoints - 1
                reco(cou2) = colors(cou2)
            Next cou2
        End If
    End Sub
    ''' <summary>
    ''' Writes colors(i) at ai1 and writes linear steps toward colors(i + 1) in the slots strictly
    ''' between ai1 and ai2, leaving ai2 for the next segment. A gap under 2 has no slots between,
    ''' so only the start is written. Each step is the channel difference divided by the gap,
    ''' rounded when stored.
    ''' </summary>
    Private Sub twopoints(ByRef reco() As Integer, _
                          ByVal ai1 As Integer, _
                          ByVal ai2 As Integer, _
                          ByVal i As Integer)
        reco(ai1) = colors(i)
        If ai2 - ai1 < 2 Then Exit Sub
        Dim qRGB1, qRGB2 As Integer
        qRGB1 = colors(i)
        Dim qR1, qg1, qb1 As Integer
        qR1 = qRGB1 And RMask
        qg1 = (qRGB1 And GMask) \ (GMask \ 255)
        qb1 = (qRGB1 And BMask) \ (BMask \ 255)
        qRGB2 = colors(i + 1)
        Dim qR2, qg2, qb2, qcou1, qcou2, qcou3, qcou4 As Integer
        qR2 = qRGB2 And RMask
        qg2 = (qRGB2 And GMask) \ (GMask \ 255)
        qb2 = (qRGB2 And BMask) \ (BMask \ 255)
        Dim qr, qg, qb As Single
        qr = (qR2 - qR1) / (ai2 - ai1)
        qg = (qg2 - qg1) / (ai2 - ai1)
        qb = (qb2 - qb1) / (ai2 - ai1)
        For qcou1 = 1 To ai2 - ai1 - 1
            qcou2 = qR1 + qcou1 * qr
            qcou3 = qg1 + qcou1 * qg
            qcou4 = qb1 + qcou1 * qb
            reco(ai1 + qcou1) = RGB(qcou2, qcou3, qcou4)
        Next qcou1
        
    End Sub
    'Цвета также как и цвета в первом массиве но новые цвета добавляются к концу
    Public Sub sumsavedcolorsset()
        ' Appends the saved colours after the current ones and cuts the total at index 90000. For
        ' 3 current and 2 saved colours, the array grows to index 4 and entries 3 and 4 take
        ' saved(0) and saved(1). cou2 starts at 0 as an unassigned Integer. ReDim Preserve gives
        ' colors a new array, so savecolors still reads the saved colours even when the two shared
        ' one array.
        Dim omax, imax, cou1, cou2 As Integer
        imax = UBound(colors)
        omax = imax + UBound(savecolors) + 1
        If omax > maxamountofcolors Then omax = maxamountofcolors
        ReDim Preserve colors(omax)
        For cou1 = imax + 1 To omax
            colors(cou1) = savecolors(cou2)
            cou2 = cou2 + 1
        Next cou1
    End Sub
    'Перевод rgb в hls
    'rgb
    Public Sub RGBToHLS(ByVal r As Integer, _
                        ByVal G As Integer, ByVal b As Integer, _
                        ByRef h As Single, _
                        ByRef s As Single, _
                        ByRef l As Single)
        ' Converts channels from 0 to 255 into lightness and saturation from 0 to 1. Hue is in
        ' sextant units rather than degrees: red is 0, green 2 and blue 4, and the red branch
        ' spans -1 to 1, so hue runs from -1 to 5. A grey gives s = 0 and h = 0. Pure red (255, 0,
        ' 0) gives l = 0.5, s = 1 and h = 0.
        Dim c As Single
        'convert RGB to HLS
        Dim muf As Single = r / 255
        Dim Maxim As Single
        Dim Min As Single
        Dim MuG As Single = G / 255
        Dim mub As Single = b / 255
        'max color
        Maxim = Maximum(muf, MuG, mub)
        'min color
        Min = Minimum(muf, MuG, mub)
        l = (Maxim + Min) / 2
        If Maxim = Min Then
            s = 0
            h = 0
        Else
            If l <= 0.5 Then s = (Maxim - Min) / (Maxim + Min) _
            Else s = (Maxim - Min) / (2 - Maxim - Min)
            c = Maxim - Min
            ' When two channels tie for the maximum, red is checked before green, so yellow (255,
            ' 255, 0) takes the red branch and gets h = 1.
            If muf = Maxim Then
                h = (MuG - mub) / c
            ElseIf MuG = Maxim Then
                h = 2 + (mub - muf) / c
            ElseIf mub = Maxim Then
                h = 4 + (muf - MuG) / c
            End If
        End If
    End Sub
    'Перевод hls в rgb
    Public Sub HLSToRGB(ByVal h As Single, _
                        ByVal s As Single, _
                        ByVal l As Single, _
                        ByRef r As Integer, _
                        ByRef G As Integer, _
                        ByRef b As Integer)
        ' Inverts RGBToHLS on the same -1 to 5 hue scale. p2 becomes the largest channel and p1
        ' the smallest. The hue picks which channel is largest (red below 1, green below 3, blue
        ' otherwise), and its offset from that channel's centre at 0, 2 or 4 sets the middle
        ' channel. For h = 0, s = 1 and l = 0.5, p1 = 0 and p2 = 1, which gives red 255 with green
        ' and blue 0.
        Dim p1, p2, p2_r, p2_g, p2_b As Single
        If s = 0 Then
            p2_r = l
            p2_g = l
            p2_b = l
        Else
            If l <= 0.5 Then
                p1 = l * (1 - s)
            Else
                p1 = l - s * (1 - l)
            End If
            p2 = 2 * l - p1
            If h < 1 Then
                p2_r = p2
                If h < 0 Then
                    p2_g = p1
                    p2_b = p2_g - h * (p2 - p1)
                Else
                    p2_b = p1
                    p2_g = h * (p2 - p1) + p2_b
                End If
            ElseIf h < 3 Then
                p2_g = p2
                If h < 2 Then
                    p2_b = p1
                    p2_r = p2_b - (h - 2) * (p2 - p1)
                Else
                    p2_r = p1
                    p2_b = (h - 2) * (p2 - p1) + p2_r
                End If
            Else
                p2_b = p2
                If h < 4 Then
                    p2_r = p1
                    p2_g = p2_r - (h - 4) * (p2 - p1)
                Else
                    p2_g = p1
                    p2_r = (h - 4) * (p2 - p1) + p2_g
                End If
            End If
        End If
        ' Channels are scaled back to the range 0 to 255 and rounded on assignment to the ByRef
        ' Integers.
        r = p2_r * 255
        G = p2_g * 255
        b = p2_b * 255
    End Sub
    'return maximum (RGB)
    Private Function Maximum(ByRef rr As Single, ByRef rG As Single, ByRef rB As Single) As Single
        ' The ByRef parameters are only read. On ties the later comparison returns an equal value.
        If rr > rG Then
            If rr > rB Then
                Return rr
            Else
                Return rB
            End If
        Else
            If rB > rG Then Return rB _
            Else Return rG
        End If
    End Function
    'return minimum (RGB)
    Private Function Minimum(ByRef rr As Single, ByRef rG As Single, ByRef rB As Single) As Single
        If rr < rG Then
            If rr < rB Then Return rr _
            Else Return rB
        Else
            If rB < rG Then _
            Return rB Else Return rG
        End If
    End Function
    'RGBtoHLS (обычный цвет)
    Public Sub RGBtoHLS1(ByVal pix As Integer, _
                         ByRef h As Single, _
                         ByRef s As Single, _
                         ByRef l As Single)
        ' Unpacks a packed colour with the masks and hands the channels to RGBToHLS. The local r,
        ' G and b hide the shared fields, so this leaves the values from NumberStrCol untouched.
        Dim r, G, b As Integer
        r = pix And RMask
        G = (pix And GMask) \ (GMask \ 255)
        b = (pix And BMask) \ (BMask \ 255)
        RGBToHLS(r, G, b, h, s, l)
    End Sub
End Class
