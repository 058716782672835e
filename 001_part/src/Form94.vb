' Fades the image in PictureBox2 into PictureBox1 over about ten seconds, then asks whether to
' continue. Button1 runs the sequence, and the SizeChanged handler keeps PictureBox1 the same size
' as the form, which sets the bitmap sizes used at click time. Yes shows Form92 with a white
' picture and sets Form91.monsu to 1; No closes Form91.
Imports System.Drawing.Imaging
Public Class Form94
    Declare Function timeGetTime Lib "winmm.dll" () As UInteger
    ''' <summary>
    ''' Spins until waittime milliseconds pass, pumping messages so PictureBox1 repaints between
    ''' fade steps.
    ''' </summary>
    Private Sub Wait(ByVal waittime As Long)

        Dim StartTime As Long = timeGetTime()
        Do While timeGetTime() - StartTime < waittime
            System.Windows.Forms.Application.DoEvents()
        Loop

    End Sub
    Private Sub Form94_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        PictureBox1.Width = Me.Width
        PictureBox1.Height = Me.Height
    End Sub

    Sub jikou()

        Dim bmp As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        ' The source is scaled once into bm, so each step only recolors it.
        Dim bm As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.DrawImage(PictureBox2.Image, 0, 0, PictureBox1.Width, PictureBox1.Height)

        Dim cm As New ColorMatrix()
        Dim saX As Integer = 0
        Dim saY As Integer = 0
        Dim cut1 As New Rectangle(0, 0, bm.Width, bm.Height)
        Dim ia As New ImageAttributes()
        Dim i As Integer
        For i = 1 To 100

            ' Each color channel is scaled by i/100; at i = 50 a pixel (200, 100, 40) draws as
            ' (100, 50, 20).
            cm.Matrix00 = i / 100.0F
            cm.Matrix11 = i / 100.0F
            cm.Matrix22 = i / 100.0F
            ' Alpha stays at 1, so every draw fully covers the previous frame in bmp.
            cm.Matrix33 = 1
            cm.Matrix44 = 1
            ia.SetColorMatrix(cm)
            g.DrawImage(bm, cut1, saX, saY, bm.Width, bm.Height, GraphicsUnit.Pixel, ia)
            PictureBox1.Image = bmp

            Wait(100)

        Next

        bm.Dispose()
        gr.Dispose()
        g.Dispose()
        ia.Dispose()

        Dim result As DialogResult = MessageBox.Show("・続ける時は，「はい」を" & vbLf & "　ただし，記録は消去されます。" & vbLf & vbLf & "・終了するときは「いいえ」を" & vbLf & "　ただし，関係のフォームは全てクローズされます。", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            Form92.Show()
            Dim bmp2 As New Bitmap(Form92.PictureBox1.Width, Form92.PictureBox1.Height)
            Dim g2 As Graphics = Graphics.FromImage(bmp2)
            g2.FillRectangle(Brushes.White, 0, 0, Form92.PictureBox1.Width, Form92.PictureBox1.Height)
            Form92.PictureBox1.Image = bmp2
            g2.Dispose()
            Form91.monsu = 1
        ElseIf result = DialogResult.No Then
            Form91.Close()
        End If

    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        jikou()
    End Sub
End Class
