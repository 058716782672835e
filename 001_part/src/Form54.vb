''' <summary>
''' On Load it asks whether to go on. Yes reopens Form52 with its record blanked, and No closes
''' Form51. In both cases the form then closes itself, so it never stays open.
''' </summary>
Public Class Form54
    Private Sub Form54_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim button = MessageBox.Show("・続ける時は，「はい」を" & vbLf & "　ただし，記録は消去されます。" & vbLf & vbLf & "・終了するときは「いいえ」を" & vbLf & "　ただし，関係のフォームは全てクローズされます。", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If button = DialogResult.Yes Then
            Form52.Show()
            Dim bmp As Bitmap = New Bitmap(Form52.PictureBox1.Width, Form52.PictureBox1.Height)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.White, 0, 0, Form52.PictureBox1.Width, Form52.PictureBox1.Height)
            Form52.PictureBox1.Image = bmp
            g.Dispose()
            ' Setting monsu to 1 makes the next problem go into the first record cell.
            Form51.monsu = 1

        ElseIf button = DialogResult.No Then
            Form51.Close()
        End If

        Me.Close()
    End Sub
End Class
