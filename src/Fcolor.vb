''' <summary>
''' Palette dialog. It reads and edits the palette in colobj only through igen, with decl's
''' command numbers, and paints it as a strip of equal bands.
''' </summary>
Public Class Fcolor
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents strip As PictureBox
    Friend WithEvents countlabel As Label
    Friend WithEvents commands As FlowLayoutPanel
    Friend WithEvents firstcolor As Button
    Friend WithEvents secondcolor As Button
    ''' <summary>
    ''' The boxes are 1-based; handlers subtract 1 where the command takes an index (Resize, Insert,
    ''' Delete) and pass the value unchanged to Count, Stretch, Gradient and Segment.
    ''' </summary>
    Friend WithEvents countbox As NumericUpDown
    Friend WithEvents frombox As NumericUpDown
    Friend WithEvents tobox As NumericUpDown
    ''' <summary>
    ''' Serves both as the gradient shape (0 to 5, as exercised in ColorclTests) and as Resize's
    ''' second argument, where 0 repeats and 1 blends.
    ''' </summary>
    Friend WithEvents modebox As NumericUpDown
    Friend WithEvents color8 As Button
    Friend WithEvents color16 As Button
    Friend WithEvents color35 As Button
    Friend WithEvents onecolor As Button
    Friend WithEvents resizecolors As Button
    Friend WithEvents amount As Button
    Friend WithEvents insertcolor As Button
    Friend WithEvents deletecolor As Button
    Friend WithEvents gradient As Button
    Friend WithEvents savecolors As Button
    Friend WithEvents overlaysaved As Button
    Friend WithEvents appendsaved As Button
    Friend WithEvents stretch As Button
    Friend WithEvents segmentcolors As Button
    Friend WithEvents mirror As Button
    Friend WithEvents startrotation As Button
    ''' <summary>
    ''' It starts disabled with an empty range; startrotation gives it a range only after
    ''' beginrotation has taken its snapshot.
    ''' </summary>
    Friend WithEvents rotationbar As TrackBar
    ''' <summary>
    ''' Setting DialogResult lets a click close the form when it is shown modally, with no handler.
    ''' </summary>
    Friend WithEvents okbutton As Button

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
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
        strip = New PictureBox With {.Dock = DockStyle.Top, .Height = 48, .SizeMode = PictureBoxSizeMode.StretchImage}
        countlabel = New Label With {.Dock = DockStyle.Top}
        commands = New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        firstcolor = New Button With {.Text = "First colour", .BackColor = Color.Red, .AutoSize = True}
        secondcolor = New Button With {.Text = "Second colour", .BackColor = Color.Blue, .AutoSize = True}
        countbox = New NumericUpDown With {.Minimum = 1, .Maximum = maxamountofcolors, .Value = 16, .Width = 70}
        frombox = New NumericUpDown With {.Minimum = 1, .Maximum = maxamountofcolors, .Value = 1, .Width = 70}
        tobox = New NumericUpDown With {.Minimum = 1, .Maximum = maxamountofcolors, .Value = 8, .Width = 70}
        modebox = New NumericUpDown With {.Minimum = 0, .Maximum = 5, .Value = 4, .Width = 40}
        color8 = New Button With {.Text = "8 colours", .AutoSize = True}
        color16 = New Button With {.Text = "16 colours", .AutoSize = True}
        color35 = New Button With {.Text = "35 colours", .AutoSize = True}
        onecolor = New Button With {.Text = "One colour", .AutoSize = True}
        resizecolors = New Button With {.Text = "Resize", .AutoSize = True}
        amount = New Button With {.Text = "Count", .AutoSize = True}
        insertcolor = New Button With {.Text = "Insert", .AutoSize = True}
        deletecolor = New Button With {.Text = "Delete", .AutoSize = True}
        gradient = New Button With {.Text = "Gradient", .AutoSize = True}
        savecolors = New Button With {.Text = "Save", .AutoSize = True}
        overlaysaved = New Button With {.Text = "Overlay saved", .AutoSize = True}
        appendsaved = New Button With {.Text = "Append saved", .AutoSize = True}
        stretch = New Button With {.Text = "Stretch", .AutoSize = True}
        segmentcolors = New Button With {.Text = "Segment", .AutoSize = True}
        mirror = New Button With {.Text = "Mirror", .AutoSize = True}
        startrotation = New Button With {.Text = "Begin rotation", .AutoSize = True}
        rotationbar = New TrackBar With {.Minimum = 0, .Maximum = 0, .Enabled = False, .Width = 300}
        okbutton = New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Me.SuspendLayout()

        commands.Controls.AddRange(New Control() {firstcolor, secondcolor, _
            New Label With {.Text = "Count", .AutoSize = True}, countbox, _
            New Label With {.Text = "From", .AutoSize = True}, frombox, _
            New Label With {.Text = "To", .AutoSize = True}, tobox, _
            New Label With {.Text = "Mode", .AutoSize = True}, modebox, _
            color8, color16, color35, onecolor, resizecolors, amount, insertcolor, deletecolor, gradient, _
            savecolors, overlaysaved, appendsaved, stretch, segmentcolors, mirror, startrotation, _
            rotationbar, okbutton})

        Me.ClientSize = New Size(640, 330)
        Me.Controls.Add(commands)
        Me.Controls.Add(countlabel)
        Me.Controls.Add(strip)
        Me.AcceptButton = okbutton
        Me.Text = "Colours"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Paints colorsequence(0) to colorsequence(numberofcolors - 1) as equal bands and shows the count.
    ''' </summary>
    Private Sub showpalette()
        Dim n As Integer = numberofcolors()
        ' Width is kept at least 1 because the Bitmap constructor throws on a zero width, which
        ' the strip can have before it is laid out.
        Dim w As Integer = Math.Max(strip.Width, 1)
        Dim bm As New Bitmap(w, strip.Height)
        Dim i, left, right As Integer
        ' One brush is reused, with its colour changed for each band.
        Using g As Graphics = Graphics.FromImage(bm), br As New SolidBrush(Color.White)
            ' With no colours the loop body never runs, so the division by n below is never
            ' reached with zero.
            For i = 0 To n - 1
                ' Edges come from i*w\n in Long so the product cannot overflow; with w = 640 and n
                ' = 3 the bands are 0-213, 213-426 and 426-640, tiling the strip with no gap and
                ' differing by at most one pixel.
                left = CInt(CLng(i) * w \ n)
                right = CInt(CLng(i + 1) * w \ n)
                ' Palette entries are OLE colour integers, the same form the handlers produce with
                ' ToOle.
                br.Color = ColorTranslator.FromOle(colorsequence(i))
                g.FillRectangle(br, left, 0, right - left, bm.Height)
            Next
        End Using
        ' Each redraw makes a new Bitmap, so the previous one is disposed before it is replaced.
        If strip.Image IsNot Nothing Then strip.Image.Dispose()
        strip.Image = bm
        countlabel.Text = n & " colours"
    End Sub

    ''' <summary>
    ''' Runs one command and redraws. Any command may change the palette's size, after which
    ''' beginrotation has to run again, so the rotation bar waits for Begin rotation.
    ''' </summary>
    Private Sub command(ByVal ftype As Integer, Optional ByVal p0 As Integer = 0, Optional ByVal p1 As Integer = 0, _
                        Optional ByVal p2 As Integer = 0, Optional ByVal p3 As Integer = 0, Optional ByVal p4 As Integer = 0)
        colorsetting(ftype, p0, p1, p2, p3, p4)
        ' Because of this, rotationbar_ValueChanged calls colorsetting itself; going through
        ' command would switch the bar off after every move.
        rotationbar.Enabled = False
        showpalette()
    End Sub

    Private Sub Fcolor_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        ' Redrawn each time the form becomes visible, since the palette may have changed through
        ' colorsetting while it was hidden.
        If Visible Then showpalette()
    End Sub

    Private Sub swatch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles firstcolor.Click, secondcolor.Click
        Using dlg As New System.Windows.Forms.ColorDialog
            dlg.Color = sender.BackColor
            If dlg.ShowDialog(Me) = DialogResult.OK Then sender.BackColor = dlg.Color
        End Using
    End Sub

    Private Sub color8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles color8.Click
        command(redimcolor8)
    End Sub

    Private Sub color16_Click(ByVal sender As Object, ByVal e As EventArgs) Handles color16.Click
        command(redimcolor16)
    End Sub

    Private Sub color35_Click(ByVal sender As Object, ByVal e As EventArgs) Handles color35.Click
        command(redimcolor35)
    End Sub

    Private Sub onecolor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles onecolor.Click
        ' ToOle turns the swatch into the integer form the palette stores.
        command(redimcolor1, ColorTranslator.ToOle(firstcolor.BackColor))
    End Sub

    Private Sub resizecolors_Click(ByVal sender As Object, ByVal e As EventArgs) Handles resizecolors.Click
        ' The command takes the count minus one: in ColorclTests, redimcolors with 3 yields four
        ' entries.
        command(redimcolors, countbox.Value - 1, modebox.Value)
    End Sub

    Private Sub amount_Click(ByVal sender As Object, ByVal e As EventArgs) Handles amount.Click
        ' Unlike Resize, coloramountn takes the count itself.
        command(coloramountn, countbox.Value)
    End Sub

    Private Sub insertcolor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles insertcolor.Click
        ' frombox is 1-based and the command takes a 0-based position; the last argument 1 inserts
        ' there and shifts the rest up.
        command(adddelcolors, ColorTranslator.ToOle(firstcolor.BackColor), frombox.Value - 1, 1)
    End Sub

    Private Sub deletecolor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles deletecolor.Click
        ' The 0 flag removes the entry at frombox - 1; the colour argument goes along but
        ' ColorclTests shows it does not matter for a delete.
        command(adddelcolors, ColorTranslator.ToOle(firstcolor.BackColor), frombox.Value - 1, 0)
    End Sub

    Private Sub gradient_Click(ByVal sender As Object, ByVal e As EventArgs) Handles gradient.Click
        ' From and To go unchanged here, unlike Insert and Delete: ColorclTests fills a five-entry
        ' palette with 1 and 5, and accepts them in either order.
        command(colorgrad, ColorTranslator.ToOle(firstcolor.BackColor), ColorTranslator.ToOle(secondcolor.BackColor), _
                modebox.Value, frombox.Value, tobox.Value)
    End Sub

    Private Sub savecolors_Click(ByVal sender As Object, ByVal e As EventArgs) Handles savecolors.Click
        command(savecolorsset)
    End Sub

    Private Sub overlaysaved_Click(ByVal sender As Object, ByVal e As EventArgs) Handles overlaysaved.Click
        command(addsavedcolorsset)
    End Sub

    Private Sub appendsaved_Click(ByVal sender As Object, ByVal e As EventArgs) Handles appendsaved.Click
        command(sumsavedcolorsset)
    End Sub

    Private Sub stretch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles stretch.Click
        ' countbox is the new length: in ColorclTests, stretching three entries to 7 repeats them
        ' as 2, 3 and 2.
        command(clonecolors, countbox.Value)
    End Sub

    Private Sub segmentcolors_Click(ByVal sender As Object, ByVal e As EventArgs) Handles segmentcolors.Click
        command(segment, frombox.Value, tobox.Value)
    End Sub

    Private Sub mirror_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mirror.Click
        ' The palette doubles in length: A, B, C becomes A, B, C, C, B, A.
        command(doublecolor)
    End Sub

    Private Sub startrotation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles startrotation.Click
        ' beginrotation must run before the range is read, so the bar matches the palette size at
        ' this moment; with 8 colours it spans -7 to 7.
        command(beginrotation)
        rotationbar.Minimum = -(numberofcolors() - 1)
        rotationbar.Maximum = numberofcolors() - 1
        ' Value is reset last, so each rotation session starts at the bar's centre.
        rotationbar.Value = 0
        rotationbar.Enabled = True
    End Sub

    Private Sub rotationbar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rotationbar.ValueChanged
        ' The offset goes in p5, which command does not pass, and is applied to the beginrotation
        ' snapshot rather than the current palette, so the bar position is absolute: -3 then 2
        ' ends with original(2) first.
        colorsetting(rotatecolorset, p5:=rotationbar.Value)
        showpalette()
    End Sub

End Class
