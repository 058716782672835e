''' <summary>
''' Builds a lesson page on memorising squares: each row of text is drawn at full size on the
''' 1000x400 canvas bitmap, then scaled down onto a 450x500 page shown in PictureBox1. nijyou and
''' ruto render one expression on the 1000x80 strip bitmap, copy it onto the canvas at the given
''' position and return an estimated width, so the caller can place the next piece after it. The
''' canvas is shared by both event handlers and both helpers, so it is cleared before each new row
''' is drawn.
''' </summary>
Public Class Form16
    Dim rutovas As Bitmap = New Bitmap(1000, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    Dim mgaa As Bitmap = New Bitmap(1000, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    Dim mgbb As Bitmap = New Bitmap(1000, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)
    Dim fnbig As Font = New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim fnt3 As Font = New Font("ＭＳ Ｐゴシック", 18)
    Dim rutopen As Pen = New Pen(Color.Black, 4)
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' A new local page is made on every click and shadows the field of the same name; the
        ' Disposed handler never sees it.
        Dim mgbb As Bitmap = New Bitmap(450, 500)
        Dim gb As Graphics = Graphics.FromImage(mgbb)
        gb.FillRectangle(Brushes.White, 0, 0, PictureBox1.Width, PictureBox1.Height)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        nijyou(0, 0, "2", "=4,")
        nijyou(250, 0, "3", "=9,")
        nijyou(500, 0, "4", "=16,")
        nijyou(750, 0, "5", "=25,")
        ' The 1000x400 canvas is squeezed into 350x200, so text is shrunk to 0.35 of its width and
        ' half its height; rows are stacked 40 pixels apart.
        gb.DrawImage(rutovas, 30, 0, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        nijyou(0, 0, "6", "=36,")
        nijyou(250, 0, "7", "=49,")
        nijyou(500, 0, "8", "=64,")
        nijyou(750, 0, "9", "=81,")
        gb.DrawImage(rutovas, 30, 40, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        nijyou(0, 0, "10", "=100,")
        nijyou(250, 0, "11", "=121,")
        nijyou(500, 0, "12", "=144,")
        nijyou(750, 0, "13", "=169,")
        gb.DrawImage(rutovas, 20, 80, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        nijyou(0, 0, "14", "=196,")
        nijyou(250, 0, "15", "=225,")
        nijyou(500, 0, "16", "=256,")
        nijyou(750, 0, "17", "=289,")
        gb.DrawImage(rutovas, 20, 120, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        nijyou(0, 0, "18", "=324,")
        nijyou(250, 0, "19", "=361,")
        nijyou(500, 0, "20", "=400,")
        nijyou(750, 0, "21", "=441,")
        gb.DrawImage(rutovas, 20, 160, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        Dim i As Integer
        ' i still holds its default of zero here, so this text starts at the left edge.
        ggb.DrawString("上記を覚えると", fnbig, Brushes.Black, i, 0)
        gb.DrawImage(rutovas, 0, 200, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        ' For "289", ruto returns 38+27*3+10=129, so the following text begins just after the
        ' radical.
        i = ruto(0, 0, "289")
        ggb.DrawString("=17など，ルートをすぐにはずせる", fnbig, Brushes.Black, i, 0)
        gb.DrawImage(rutovas, 20, 240, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        ggb.DrawString("特に，素数の2乗は暗記しておくべき", fnbig, Brushes.Red, 0, 0)
        gb.DrawImage(rutovas, 0, 280, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        ggb.DrawString("また", fnbig, Brushes.Black, i, 0)
        gb.DrawImage(rutovas, 0, 320, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)

        i = nijyou(0, 0, "　(x+1)", "=")
        nijyou(i, 0, "x", "+2x+1")
        gb.DrawImage(rutovas, 20, 360, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        i = nijyou(0, 0, "　(x+1)", "=")
        nijyou(i, 0, "x", "+(x+1)+x より")
        gb.DrawImage(rutovas, 20, 400, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        i = nijyou(0, 0, "17", "=")
        nijyou(i, 0, "16", "+17+16=256+33=289  である")
        gb.DrawImage(rutovas, 10, 440, 350, 200)
        ' The Graphics is released before the page is handed to the PictureBox, and the image it
        ' held before is disposed, so repeated clicks do not pile up bitmaps.
        gb.Dispose()
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
        PictureBox1.Image = mgbb
    End Sub

    Function nijyou(itix As Integer, itiy As Integer, sn As String, sn2 As String) As Integer
        ' Empty input draws nothing and returns zero width.
        If sn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        g.DrawString(sn, fnbig, Brushes.Black, 0, 0)
        ' Width is estimated at 27 pixels per character, not measured, so the superscript "2"
        ' lands just after the base.
        Dim ix As Integer = 27 * sn.Length
        g.DrawString("2", fnsisu, Brushes.Black, ix + 5, 0)
        g.DrawString(sn2, fnbig, Brushes.Black, ix + 15, 0)
        ggb.DrawImage(mgaa, itix, itiy)
        Return 27 * sn.Length + sn2.Length * 27 + 15
    End Function

    Private Sub Form15_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim mgcc As Bitmap = New Bitmap(450, 500)
        Dim gc As Graphics = Graphics.FromImage(mgcc)
        ' The canvas is stretched to 400x300 for the title picture.
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ggb.DrawString("２乗で覚えたら役立つこと", fnbig, Brushes.Fuchsia, 0, 0)
        gc.DrawImage(rutovas, 0, 0, 400, 300)
        PictureBox2.Image = mgcc
    End Sub

    Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        If sn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        ' The number starts 38 pixels in, after the root sign; the bar at y=5 covers its estimated
        ' width plus 20.
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Return 38 + 27 * sn.Length + 10
    End Function

    Private Sub Form16_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Only the form's fields are released here.
        For Each d As IDisposable In New IDisposable() {ggb, rutovas, g, mgaa, gb, mgbb, fnbig, fnsisu, fnt3, rutopen}
            d.Dispose()
        Next
    End Sub
End Class
