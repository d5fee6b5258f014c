' Module-wide shared state: integer codes for color operations, a color-count limit, a shared
' Fcolor reference and colorcl instance, and GDI imports for drawing lines straight onto a device
' context.
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic


Module decl

    ''' <summary>
    ''' The codes run 0 to 14, then 16, and each value is distinct.
    ''' </summary>
    Public Const redimcolor8 As Integer = 0
    Public Const redimcolor16 As Integer = 1
    Public Const redimcolor35 As Integer = 2
    Public Const redimcolors As Integer = 3
    Public Const adddelcolors As Integer = 4
    Public Const colorgrad As Integer = 5
    Public Const savecolorsset As Integer = 6
    Public Const addsavedcolorsset As Integer = 7
    Public Const clonecolors As Integer = 8
    Public Const segment As Integer = 9
    Public Const beginrotation As Integer = 10
    Public Const rotatecolorset As Integer = 11
    Public Const doublecolor As Integer = 12
    Public Const redimcolor1 As Integer = 13
    Public Const coloramountn As Integer = 14
    Public Const sumsavedcolorsset As Integer = 16
    Public Const maxamountofcolors As Integer = 90000
    Public colordialog As Fcolor

    ''' <summary>
    ''' Pen handles are Integers, so CreatePen's result goes into SelectObject, then MoveToEx and
    ''' LineTo draw, and DeleteObject frees the pen.
    ''' </summary>
    Public Declare Function CreatePen Lib "gdi32" Alias "CreatePen" (ByVal nPenStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As Integer
    Public Declare Function SelectObject Lib "gdi32" Alias "SelectObject" (ByVal hDC As IntPtr, ByVal hObject As Integer) As Integer
    Public Declare Function LineTo Lib "gdi32" Alias "LineTo" (ByVal hDC As IntPtr, ByVal x2 As Integer, ByVal y2 As Integer) As Integer
    Public Declare Function DeleteObject Lib "gdi32" Alias "DeleteObject" (ByVal hObject As Integer) As Integer

    ''' <summary>
    ''' The last argument is MoveToEx's pointer for the previous position, so passing 0 discards
    ''' that point.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="MoveToEx")>
    Public Function MoveToEx(ByVal hdc As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal mypoint As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Created once, when the module first initializes.
    ''' </summary>
    Public colobj As New colorcl
End Module
