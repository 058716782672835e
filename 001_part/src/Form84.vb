''' <summary>
''' Asks on load whether to continue: "yes" shows Form82 with its picture cleared to white and sets
''' Form81.monsu to 1, "no" closes Form81, and either way this form then closes itself.
''' </summary>
Public Class Form84
    Private Sub Form84_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim dr As DialogResult
        dr = MessageBox.Show("・続ける時は，「はい」を" + vbLf + "　ただし，記録は消去されます。" + vbLf + vbLf + "・終了するときは「いいえ」を" + vbLf + "　ただし，関係のフォームは全てクローズされます。",
                             "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If dr = DialogResult.Yes Then
            Form82.Show()
            ' The bitmap matches the picture box size, so the white fill covers the whole visible
            ' area and replaces any earlier drawing.
            Dim bmp As New Bitmap(Form82.PictureBox1.Width, Form82.PictureBox1.Height)
            Dim g As Graphics
            g = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.White, 0, 0, Form82.PictureBox1.Width, Form82.PictureBox1.Height)
            Form82.PictureBox1.Image = bmp
            ' Only the drawing surface is released; the bitmap stays in use as the picture box
            ' image.
            g.Dispose()
            Form81.monsu = 1
        ElseIf dr = DialogResult.No Then
            Form81.Close()
        End If
        ' Runs after either answer, so this form serves only as a one-time prompt.
        Me.Close()
    End Sub
End Class
