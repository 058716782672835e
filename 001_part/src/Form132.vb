''' <summary>
''' Acts only as a Yes/No prompt on load. Yes shows Form82, blanks its PictureBox1 with a white
''' bitmap of the same size, and sets Form81.monsu to 1. No closes Form81.
''' </summary>
Public Class Form132
    Private Sub Form132_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dResult As DialogResult

        dResult = MessageBox.Show("・続ける時は，「はい」を" & vbLf &
                                  "　ただし，記録は消去されます。" & vbLf & vbLf &
                                  "・終了するときは「いいえ」を" & vbLf &
                                  "　ただし，関係のフォームは全てクローズされます。",
                               "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If dResult = DialogResult.Yes Then
            Form82.Show()
            'Formが開かれていない時に読み込むとエラーとなる
            '描画用のペンやブラシを作成
            Dim b As New Bitmap(Form82.PictureBox1.Width, Form82.PictureBox1.Height)
            Dim dg As Graphics = Graphics.FromImage(b)

            dg.FillRectangle(Brushes.White, 0, 0, Form82.PictureBox1.Width, Form82.PictureBox1.Height)
            ' The bitmap is handed to the picture box and must stay alive while shown, so only the
            ' Graphics used to paint it is disposed.
            Form82.PictureBox1.Image = b
            dg.Dispose()
            Form81.monsu = 1
        ElseIf dResult = DialogResult.No Then
            Form81.Close()
        End If
        ' Runs after either answer, so this form closes as soon as the prompt is answered.
        Me.Close()
    End Sub
End Class
