''' <summary>
''' A host for ArtLiComp: drag on the white picture to draw a line with the chosen settings.
''' </summary>
Public Class ExampleForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed to artline's constructor and disposed with the form in Dispose.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents artline As ArtLiComp
    Friend WithEvents picture As PictureBox
    Friend WithEvents settings As FlowLayoutPanel
    Friend WithEvents modebox As NumericUpDown
    Friend WithEvents widthstartbox As NumericUpDown
    Friend WithEvents widthendbox As NumericUpDown
    Friend WithEvents colorstartbutton As Button
    Friend WithEvents colorendbutton As Button
    Friend WithEvents colorshiftbox As NumericUpDown
    Friend WithEvents coloursbutton As Button
    ''' <summary>
    ''' Points of the drag in progress, in picture coordinates, from MouseDown through MouseUp.
    ''' </summary>
    Private mousepoints As New List(Of Point)

    <STAThread()> _
    Shared Sub Main()
        Application.Run(New ExampleForm)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        artline = New ArtLiComp(components)
        picture = New PictureBox
        settings = New FlowLayoutPanel
        modebox = New NumericUpDown With {.Minimum = -2, .Maximum = 19, .Value = 4, .Width = 50}
        widthstartbox = New NumericUpDown With {.Minimum = 1, .Maximum = 100, .Value = 20, .Width = 50}
        widthendbox = New NumericUpDown With {.Minimum = 1, .Maximum = 100, .Value = 4, .Width = 50}
        colorstartbutton = New Button With {.Text = "Start colour", .BackColor = Color.Red, .AutoSize = True}
        colorendbutton = New Button With {.Text = "End colour", .BackColor = Color.Blue, .AutoSize = True}
        colorshiftbox = New NumericUpDown With {.Minimum = 1, .Maximum = 100, .Value = 100, .Width = 50}
        coloursbutton = New Button With {.Text = "Colours", .AutoSize = True}
        Me.SuspendLayout()

        settings.Dock = DockStyle.Top
        settings.Height = 34
        settings.Controls.AddRange(New Control() { _
            New Label With {.Text = "Mode", .AutoSize = True}, modebox, _
            New Label With {.Text = "Width start", .AutoSize = True}, widthstartbox, _
            New Label With {.Text = "end", .AutoSize = True}, widthendbox, _
            colorstartbutton, colorendbutton, _
            New Label With {.Text = "Shift", .AutoSize = True}, colorshiftbox, coloursbutton})
        picture.Dock = DockStyle.Fill
        picture.Image = New Bitmap(800, 500)
        Using g As Graphics = Graphics.FromImage(picture.Image)
            g.Clear(Color.White)
        End Using

        Me.ClientSize = New Size(800, 534)
        Me.Controls.Add(picture)
        Me.Controls.Add(settings)
        Me.Text = "ArtLinesComp example"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Clearing here makes each MouseUp see only the points of the current drag, never those of an
    ''' earlier one.
    ''' </summary>
    Private Sub picture_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picture.MouseDown
        mousepoints.Clear()
        mousepoints.Add(e.Location)
    End Sub

    Private Sub picture_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picture.MouseMove
        ' Moves with no left button held are hovering, so they are not recorded.
        If e.Button = MouseButtons.Left Then mousepoints.Add(e.Location)
    End Sub

    Private Sub picture_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picture.MouseUp
        ' The release point is added even when the last move already recorded it; the setpoints
        ' chain skips repeated points, as ChainFillsGapsAlongTheLongerAxisAndSkipsRepeats shows.
        mousepoints.Add(e.Location)
        Dim points() As Point = mousepoints.ToArray()
        ' The three outputs start as Nothing and setpoints fills them ByRef, which is what lets
        ' the check after the call tell a too-short stroke apart.
        Dim shortlines() As Point = Nothing
        Dim colorsequence() As Integer = Nothing
        Dim widthsequence() As Integer = Nothing
        artline.setpoints(points, shortlines, colorsequence, widthsequence, CInt(modebox.Value), _
            CInt(widthstartbox.Value), CInt(widthendbox.Value), colorstartbutton.BackColor, _
            colorendbutton.BackColor, CInt(colorshiftbox.Value))
        ' Fewer than four chain points leave the arrays as they were passed: nothing to draw.
        If colorsequence Is Nothing Then Exit Sub
        ' The stroke is drawn into the picture's own bitmap, so strokes pile up, and Invalidate is
        ' needed because PictureBox does not notice changes to its image's pixels.
        Dim bm As Bitmap = picture.Image
        artline.drawline(bm, shortlines, colorsequence, widthsequence, -1)
        picture.Invalidate()
    End Sub

    Private Sub colorbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles colorstartbutton.Click, colorendbutton.Click
        Using dlg As New ColorDialog
            ' sender is Object, so BackColor is late-bound; one handler serves both buttons
            ' because each keeps its colour in its own BackColor, which MouseUp reads.
            dlg.Color = sender.BackColor
            If dlg.ShowDialog(Me) = DialogResult.OK Then sender.BackColor = dlg.Color
        End Using
    End Sub

    Private Sub coloursbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles coloursbutton.Click
        Dim colours() As Integer = Nothing
        ' The palette edited in the dialog is read back and handed to setcolors, so later strokes
        ' in a mode that uses given colours (mode 10 in the tests) draw with it.
        artline.manuallyspecifycolors()
        artline.ColorsSequence(colours)
        artline.setcolors(colours)
    End Sub
End Class
