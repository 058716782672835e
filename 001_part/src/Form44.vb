''' <summary>
''' On load, asks whether to continue (records are erased) or quit (related forms close). Yes shows
''' Form42, whitens its PictureBox1 and sets Form41.monsu to 1, No closes Form41, and this form
''' always closes itself afterwards.
''' </summary>
Public Class Form44
    Private Sub Form44_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim button = MessageBox.Show("・続ける時は，「はい」を" & vbLf & "　ただし，記録は消去されます。" & vbLf + vbLf & "・終了するときは「いいえ」を" & vbLf & "　ただし，関係のフォームは全てクローズされます。", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If button = DialogResult.Yes Then
            Form42.Show()
            Dim bmp As Bitmap = New Bitmap(Form42.PictureBox1.Width, Form42.PictureBox1.Height)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.White, 0, 0, Form42.PictureBox1.Width, Form42.PictureBox1.Height)
            'PictureBox1をクリアする
            Form42.PictureBox1.Image = bmp
            ' Only the Graphics is disposed, because the bitmap remains in use as PictureBox1's
            ' image.
            g.Dispose()
            Form41.monsu = 1

        ElseIf button = DialogResult.No Then
            Form41.Close()
        End If

        Me.Close()
    End Sub
End Class
