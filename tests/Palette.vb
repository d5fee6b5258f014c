<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The palette lives in one shared colorcl (decl.colobj), so the tests run one at a time and set
''' and read it through igen as the dialog does.
''' </summary>
Module Palette
    Function current() As Integer()
        Dim p(numberofcolors() - 1) As Integer
        For i As Integer = 0 To p.Length - 1
            p(i) = colorsequence(i)
        Next
        Return p
    End Function

    Sub setpalette(ByVal ParamArray colours() As Integer)
        colorsetting(redimcolor1, colours(0))
        For i As Integer = 1 To colours.Length - 1
            colorsetting(adddelcolors, colours(i), i, 1)
        Next
    End Sub
End Module
