''' <summary>
''' On load, asks a yes/no question; yes shows Form72, blanks its PictureBox1 with a new white
''' bitmap and sets Form71.monsu to 1, no closes Form71, and either way this form then closes
''' itself.
''' </summary>
Public Class Form74
    Private Sub Form74_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim result As DialogResult = MessageBox.Show("・続ける時は，「はい」を" & vbLf & "　ただし，記録は消去されます。" & vbLf & vbLf & _
                                                     "・終了するときは「いいえ」を" & vbLf & "　ただし，関係のフォームは全てクローズされます。", "", _
                                                     MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            Form72.Show()
            ' The bitmap is sized to the picture box, so the white fill covers its whole area.
            Dim b As New Bitmap(Form72.PictureBox1.Width, Form72.PictureBox1.Height)
            Dim g As Graphics = Graphics.FromImage(b)
            g.FillRectangle(Brushes.White, 0, 0, Form72.PictureBox1.Width, Form72.PictureBox1.Height)
            Form72.PictureBox1.Image = b
            g.Dispose()
            Form71.monsu = 1

        ElseIf result = DialogResult.No Then
            Form71.Close()
        End If
        Me.Close()
    End Sub
End Class
