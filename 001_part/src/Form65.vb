''' <summary>
''' On load, asks with a Yes/No box whether to continue. Yes shows Form62, gives its PictureBox1 a
''' blank white bitmap of the box's size, and sets Form61.monsu to 1. No closes Form61. Either way
''' this form then closes itself.
''' </summary>
Public Class Form65

    Private Sub Form65_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Const Msg As String = "・続ける時は，「はい」を" & vbLf & _
            "　ただし，記録は消去されます。" & vbLf & _
            vbLf & "・終了するときは「いいえ」を" & vbLf & _
            "　ただし，関係のフォームは全てクローズされます。"

        Dim Response As DialogResult = MessageBox.Show(Msg, "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)

        If Response = DialogResult.Yes Then '「はい」がクリックされた場合

            My.Forms.Form62.Show() 'Form62を表示(Show())
            Dim bmo As Bitmap = New Bitmap(My.Forms.Form62.PictureBox1.Width, My.Forms.Form62.PictureBox1.Height)
            Dim gbb As Graphics = Graphics.FromImage(bmo)
            gbb.FillRectangle(Brushes.White, 0, 0, My.Forms.Form62.PictureBox1.Width, My.Forms.Form62.PictureBox1.Height)

            My.Forms.Form62.PictureBox1.Image = bmo
            gbb.Dispose()
            My.Forms.Form61.monsu = 1
        ElseIf Response = DialogResult.No Then '「いいえ」がクリックされた場合

            My.Forms.Form61.Close()  'Form61を閉じる

        End If
        Me.Close()
    End Sub

End Class
