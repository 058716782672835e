''' <summary>
''' On Load it asks whether to go on. Yes shows Form32 with a blank record and sets Form31.monsu
''' back to 1, and No closes Form31. Either way, this form then closes itself.
''' </summary>
Public Class Form34
    Private Sub Form34_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim button = MessageBox.Show("・続ける時は，「はい」を" & vbLf & "　ただし，記録は消去されます。" & vbLf & vbLf & "・終了するときは「いいえ」を" & vbLf & "　ただし，関係のフォームは全てクローズされます。", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If button = DialogResult.Yes Then
            Form32.Show()
            ' A white bitmap the size of PictureBox1 replaces the old record.
            Dim bmp As Bitmap = New Bitmap(Form32.PictureBox1.Width, Form32.PictureBox1.Height)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.White, 0, 0, Form32.PictureBox1.Width, Form32.PictureBox1.Height)
            Form32.PictureBox1.Image = bmp
            g.Dispose()
            Form31.monsu = 1

        ElseIf button = DialogResult.No Then
            Form31.Close()
        End If

        Me.Close()
    End Sub
End Class
