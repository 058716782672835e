''' <summary>
''' On load, asks whether to continue, which erases the record, or to quit: Yes shows Form12 with a
''' blank white canvas and sets Form11.monsu to 1, No closes Form11, and this form then closes
''' itself either way.
''' </summary>
Public Class Form18

    ''' <summary>
    ''' Runs when Form11 shows this form, so showing it is what raises the prompt.
    ''' </summary>
    Private Sub Form18_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim result As DialogResult = MessageBox.Show("・続ける時は，「はい」を" & vbLf & "　ただし，記録は消去されます。" & vbLf & vbLf &
               "・終了するときは「いいえ」を" & vbLf & "　ただし，関係のフォームは全てクローズされます。", "",
               MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)


        If result = DialogResult.Yes Then
            Form12.Show()

            ' PictureBox1に塗りつぶされたBitmapを作成する
            Dim canvas As New Bitmap(Form12.PictureBox1.Width, Form12.PictureBox1.Height)
            Dim g As Graphics = Graphics.FromImage(canvas)

            '白く塗りつぶす
            g.FillRectangle(Brushes.White, 0, 0, Form12.PictureBox1.Width, Form12.PictureBox1.Height)
            ' Assigning a new bitmap replaces any drawing shown in PictureBox1; only the Graphics
            ' is disposed, since the bitmap stays in use as the Image.
            Form12.PictureBox1.Image = canvas

            ' リソースを解放する
            g.Dispose()

            Form11.monsu = 1

        ElseIf result = DialogResult.No Then
            Form11.Close()
        End If
        Me.Close()


    End Sub
End Class
