Module igen
    Function numberofcolors() As Integer
        Return colobj.numberofcolors 'ntype syscol
    End Function
    ''' <summary>
    ''' Parameters are passed ByRef down to colorobadres, so any value written back there reaches
    ''' this caller. Omitted ones arrive as 0.
    ''' </summary>
    Sub colorsetting(ByVal ftype As Integer, Optional ByRef p0 As Integer = Nothing, Optional ByRef p1 As Integer = Nothing, Optional ByRef p2 As Integer = Nothing, Optional ByRef p3 As Integer = Nothing, Optional ByRef p4 As Integer = Nothing, Optional ByRef p5 As Single = Nothing)
        colorobadres(ftype, p0, p1, p2, p3, p4, p5)
    End Sub
    Function colorsequence(ByVal i As Integer) As Integer 'ntype syscol
        Return colobj.coli(i)
    End Function
    ''' <param name="p0">colors sequences amount: 1 -begin,2-plus,3-minus,4-gradient approach,5-delete</param>
    ''' <param name="p1">colors exist p0=1: 1 - all active, 2-all inactive, 3-1,2</param>
    ''' <param name="p2">colors exist p0=2: 1 - active by rect area, 2-inactive by rect area, 3-active by ellipse area, 4-inactive by ellipse area</param>
    ''' <param name="p5">img scale to fit</param>
    Sub colorobadres(ByVal ftype As Integer, Optional ByRef p0 As Integer = Nothing, Optional ByRef p1 As Integer = Nothing, Optional ByRef p2 As Integer = Nothing, Optional ByRef p3 As Integer = Nothing, Optional ByRef p4 As Integer = Nothing, Optional ByRef p5 As Single = Nothing)
        ' An ftype outside 0 to 14 and 16, including 15, matches no case and changes nothing.
        Select Case ftype
            Case 0 : colobj.redimcolor8() 'colorb8
            Case 1 : colobj.redimcolor16() 'colorb16
            Case 2 : colobj.redimcolor35() 'colorb35
            ' Cases 3 to 5 and 8 are the only ones that read p0 to p4; the fixed-size palettes and
            ' stored-set commands ignore them.
            Case 3 : colobj.redimcolors(p0, p1) : Exit Sub 'colorsetact
            Case 4 : colobj.adddelcolors(p0, p1, p2) : Exit Sub 'colorsequence
            Case 5 : colobj.colorgrad(p0, p1, p2, p3, p4) : Exit Sub 'colorgrad
            Case 6 : colobj.savecolorsset() 'savecurcolors
            Case 7 : colobj.addsavedcolorsset() 'colorsavedattop
            Case 8 : colobj.clonecolors(p0) : Exit Sub 'clonecolors 
            Case 9 : colobj.segment(p0, p1) 'segment
            Case 10 : colobj.beginrotation() 'beginrotation
            ' This is the only case that uses the Single p5.
            Case 11 : colobj.rotatecolorset(p5) 'rotatecolorset
            Case 12 : colobj.doublecolor() 'doublecolor
            Case 13 : colobj.redimcolor1(p0) 'coloramount from scale
            Case 14 : colobj.coloramountn(p0) 'coloramount 0- max
            Case 16 : colobj.sumsavedcolorsset() 'sumsavedcolorsset
        End Select
    End Sub
End Module
